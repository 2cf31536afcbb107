' Checks access codes before a button click goes through. The form is taken from the owning
' RadButton through FindForm, or from R_FormOwner when there is no owner. A wait cursor is shown
' while the check runs. For an R_RadButton with R_Access set, the click is passed on only if the
' button's list and the form's list share a code. Any error is shown in a message box instead of
' propagating, and the cursor is reset in Finally.
Imports Telerik.WinControls.UI

Public Class R_RadButtonElement
    Inherits RadButtonElement

    ''' <summary>
    ''' Set only by the constructor that takes a RadButton; while it is Nothing, R_FormOwner
    ''' supplies the form.
    ''' </summary>
    Private _Owner As RadButton = Nothing
    Private _FormOwner As R_FormBase = Nothing

    Friend Property R_FormOwner() As R_FormBase
        Get
            Return _FormOwner
        End Get
        Set(ByVal value As R_FormBase)
            _FormOwner = value
        End Set
    End Property

    Protected Overrides ReadOnly Property ThemeEffectiveType() As Type
        Get
            ' Theme lookups treat this element as a plain RadButtonElement, so it gets the same
            ' styling.
            Return GetType(RadButtonElement)
        End Get
    End Property

    Public Sub New(ByVal poOwner As RadButton)
        MyBase.New()
        _Owner = poOwner
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        Dim loForm As R_FormBase = Nothing
        Try
            'Get R_FormBase from FindForm of R_RadButton
            If _Owner IsNot Nothing Then
                loForm = _Owner.FindForm()
            Else
                loForm = R_FormOwner
            End If
            loForm.Cursor = Cursors.WaitCursor

            If _Owner IsNot Nothing Then
                If TypeOf _Owner Is R_RadButton Then
                    Dim loButton As R_RadButton = DirectCast(_Owner, R_RadButton)

                    If loButton.HasError Then
                        ' HasError on the button aborts the click before any access comparison.
                        Throw New Exception("R_RadButton - Error on R_Access property")
                    Else
                        If String.IsNullOrWhiteSpace(loButton.R_Access) = False Then
                            ' Example: form "A,U,V" and button "D,V" share V, so the click
                            ' proceeds; button "D" alone shares nothing and throws. Split does no
                            ' trimming, so "A, U" yields " U".
                            Dim laFormAccess As String() = loForm.R_Access.Split(",")
                            Dim laButtonAccess As String() = loButton.R_Access.Split(",")

                            Dim lcAcessAllowed As String = laFormAccess.Where(Function(x) laButtonAccess.Contains(x)).FirstOrDefault
                            If String.IsNullOrWhiteSpace(lcAcessAllowed) Then
                                Throw New Exception("You don't have access to click this button")
                            End If
                        End If
                    End If
                End If
            End If

            ' Base OnClick runs only when no check above threw.
            MyBase.OnClick(e)
        Catch ex As Exception
            If TypeOf ex Is R_Common.R_Exception Then
                ' For an R_Exception, only the first entry's description is shown.
                R_RadMessageBox.Show(DirectCast(ex, R_Common.R_Exception).ErrorList(0).ErrDescp)
            Else
                R_RadMessageBox.Show(ex.Message)
            End If
        Finally
            If loForm IsNot Nothing Then
                ' Runs whether the click succeeded or failed, so the wait cursor never stays on
                ' the form.
                loForm.Cursor = Cursors.Default
            End If
        End Try
    End Sub

End Class
