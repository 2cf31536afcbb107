Imports System.Collections.Generic
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

''' <summary>
''' Drop-down editor whose value is a set of selected items rather than a single item.
''' </summary>
Public Class R_GridViewCheckedComboBoxEditor
    Inherits RadDropDownListEditor
    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Function CreateEditorElement() As RadElement
        Return New R_GridViewCheckedComboBoxEditorElement()
    End Function

    ''' <summary>
    ''' The setter clears every item, then selects each item whose value equals an element of an
    ''' Object() converted with CInt; the getter returns the values of the selected items.
    ''' </summary>
    Public Overrides Property Value() As Object
        Set(newValue As Object)
            Try
                Dim element As R_GridViewCheckedComboBoxEditorElement = TryCast(EditorElement, R_GridViewCheckedComboBoxEditorElement)
                If element IsNot Nothing Then
                    ' All selections are cleared first, so a Nothing or non-array value leaves
                    ' nothing selected.
                    For Each i As RadListDataItem In element.Items
                        i.Selected = False
                    Next
                    Dim values As Object() = TryCast(newValue, Object())
                    If values IsNot Nothing Then
                        For Each o As Object In values
                            ' A non-numeric element throws here; the catch shows the message,
                            ' keeps the selections already made and skips CallTextChanged, so {1,
                            ' "x", 3} ends with only item 1 selected.
                            Dim intValue As Integer = CInt(o)
                            Dim item As RadListDataItem = FindByValue(intValue)
                            If item IsNot Nothing Then
                                item.Selected = True
                            End If
                        Next
                    End If

                    ' Called once, after all selection changes for this value.
                    element.CallTextChanged()
                End If

            Catch ex As Exception
                R_RadMessageBox.Show(ex.Message)
            End Try
        End Set
        Get
            Try
                Dim element As R_GridViewCheckedComboBoxEditorElement = TryCast(EditorElement, R_GridViewCheckedComboBoxEditorElement)
                If element IsNot Nothing Then
                    ' Returns the Object() of keys the setter accepts.
                    Dim keys As New List(Of Object)()
                    ' Reads SelectedItems from ListElement, so the array follows that collection's
                    ' order.
                    For Each i As RadListDataItem In element.ListElement.SelectedItems
                        keys.Add(i.Value)
                    Next
                    Return keys.ToArray()
                End If

                ' Reached only when the editor element is not the checked combo element that
                ' CreateEditorElement builds.
                Return MyBase.Value

            Catch ex As Exception
                R_RadMessageBox.Show(ex.Message)
                ' After an error the caller receives Nothing, not an empty array.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Linear search that returns the first matching item, or Nothing when none matches.
    ''' </summary>
    Private Function FindByValue(ByVal searchValue As Object) As RadListDataItem
        Dim element As R_GridViewCheckedComboBoxEditorElement = TryCast(EditorElement, R_GridViewCheckedComboBoxEditorElement)

        For Each i As RadListDataItem In element.Items
            ' Equals on a boxed Integer matches only Integer values, so an item value of Long 5
            ' does not match 5.
            If searchValue.Equals(i.Value) Then
                Return i
            End If
        Next

        Return Nothing
    End Function
End Class
