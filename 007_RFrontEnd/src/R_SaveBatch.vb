' A Telerik button that starts a batch save on a grid conductor, and whose enabled state follows
' the status of that grid. Assigning R_ConductorGrid registers the button with the conductor, and
' NotifyStatus together with R_SetHasAccess decides when the button is enabled. A click raises
' R_BeforeSaveBatch, and only if no handler cancels does it call the conductor's batch save and
' then raise R_AfterSaveBatch. At initialization the caption comes from the R_Text enum name
' unless R_OverrideText is set, and it is then localized.
Imports System.ComponentModel

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))> _
Public Class R_SaveBatch
    Inherits Telerik.WinControls.UI.RadButton
    Implements R_IResourceLanguageMenu

    Private _ConductorGrid As R_ConductorGrid
    Private _ResourceIdMenu As String
    Private _eText As R_eText.R_TextSaveBatch = R_eText.R_TextSaveBatch.SaveAll
    Private _OverrideText As Boolean = False
    ''' <summary>
    ''' Only used to build the last case value in NotifyStatus.
    ''' </summary>
    Private _HasAccess As Boolean = False

#Region "Component member"

    <Bindable(False), Browsable(True), DefaultValue(2)> _
    <Category("Sollania FrontEnd Library")> _
    <Description("Text enumeration for this button")> _
    Public Property R_Text() As R_eText.R_TextSaveBatch
        Get
            Return _eText
        End Get
        Set(ByVal value As R_eText.R_TextSaveBatch)
            _eText = value
            ' With override on, whatever caption was typed in is kept; otherwise the enum member's
            ' name becomes the text.
            If R_OverrideText Then
            Else
                Me.Text = value.ToString
            End If
        End Set
    End Property

    <DefaultValue(False), Browsable(True)> _
    <Category("Sollania FrontEnd Library")> _
    <Description("if false default text is Edit")> _
    Public Property R_OverrideText() As Boolean
        Get
            Return _OverrideText
        End Get
        Set(ByVal value As Boolean)
            _OverrideText = value
        End Set
    End Property

#End Region

#Region "ResourceLanguage"
    <Category("Sollania Resource Language"), Description("Resource Id that will be used to get the related language in resource file.")> _
    Public Property R_ResourceIdMenu As String Implements R_IResourceLanguageMenu.R_ResourceIdMenu
        Get
            Return _ResourceIdMenu
        End Get
        Set(ByVal value As String)
            _ResourceIdMenu = value
        End Set
    End Property
#End Region

#Region "Conductor"
    <Category("Sollania Conductor Source")> _
    Public Property R_ConductorGrid() As R_ConductorGrid
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal value As R_ConductorGrid)
            _ConductorGrid = value

            ' Assigning Nothing just clears the reference, with no registration.
            If _ConductorGrid IsNot Nothing Then
                _ConductorGrid.CollectUPDSAV(Me)
            End If
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub NotifyStatus(peStatus As R_eGridStatus)
        ' Init, Add and Edit disable the button, while Cancel and Delete enable it; Select Case
        ' stops at the first match.
        Select Case peStatus
            Case R_eGridStatus.Init
                Me.Enabled = False
            Case R_eGridStatus.Add
                Me.Enabled = False
            Case R_eGridStatus.Edit
                Me.Enabled = False
            Case R_eGridStatus.Cancel
                Me.Enabled = True
            Case R_eGridStatus.Delete
                Me.Enabled = True
            ' CInt(True) is -1, so with access the case value is 6 And -1 = 6; without access
            ' CInt(False) is 0 and the value is 0.
            Case 6 And CInt(_HasAccess)
                Me.Enabled = True
        End Select
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub R_SetHasAccess(plHasAccess As Boolean)
        _HasAccess = plHasAccess
    End Sub

#End Region

#Region "Override"
    Public Event R_BeforeSaveBatch(ByRef plCancel As Boolean)
    Public Event R_AfterSaveBatch()

    Private Sub R_SaveBatch_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim lcancel As Boolean = False

        ' lcancel is passed by reference; a handler sets it True to stop the save and the after
        ' event.
        RaiseEvent R_BeforeSaveBatch(lcancel)

        If Not lcancel Then
            ' Precondition: R_ConductorGrid must be assigned before the button is clicked.
            _ConductorGrid.R_SaveBatchClickConductor()

            RaiseEvent R_AfterSaveBatch()
        End If
        
    End Sub

    Protected Overrides Function CreateButtonElement() As Telerik.WinControls.UI.RadButtonElement
        ' Supplies the library's own button element instead of Telerik's default.
        Return New R_RadButtonElement(Me)
    End Function

    Private Sub R_SaveBatch_Initialized(sender As System.Object, e As System.EventArgs) Handles Me.Initialized
        ' Skipped in the designer and when Text is empty, so the caption set there is left alone.
        If Not Me.DesignMode AndAlso Not String.IsNullOrEmpty(Me.Text) Then
            If Me.R_OverrideText = False Then
                Me.Text = _eText.ToString
                ' The resource id is overwritten with the enum name, so the menu-based lookup
                ' translates that name.
                _ResourceIdMenu = _eText.ToString
                Call R_FrontEnd.R_RadControlExt.setTextLanguageBasedMenu(Me, Me)
            Else
                Call R_FrontEnd.R_RadControlExt.setTextLanguageBased(Me, Me)
            End If
        End If
        ' The bold Calibri 9 font is applied on every initialization, whichever caption branch
        ' ran.
        Me.Font = New Font("Calibri", 9.0!, FontStyle.Bold)
    End Sub
#End Region

End Class
