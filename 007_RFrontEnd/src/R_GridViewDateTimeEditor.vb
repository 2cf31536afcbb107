' Lets the Right arrow leave a grid date cell. When Right is pressed with the caret at the end of
' the text, OnKeyDown sets a flag, and the matching OnKeyUp clears it and ends the grid's edit.
Imports R_Common
Imports Telerik.WinControls.UI

Public Class R_GridViewDateTimeEditor
    Inherits RadDateTimeEditor

    Private _IsRightmostMaskItemSelected As Boolean

    Public Sub New()
    End Sub

    Public Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
        ' Errors while reading the provider are collected and rethrown through R_Exception after
        ' the Try block.
        Dim loEx As New R_Exception()

        Try
            If (e.KeyCode = Keys.Right) Then
                Dim textBoxProvider As FreeFormDateTimeProvider
                textBoxProvider = CType(TryCast(EditorElement, RadDateTimeEditorElement).TextBoxElement.Provider, FreeFormDateTimeProvider)

                If (textBoxProvider IsNot Nothing) Then
                    If (DirectCast(textBoxProvider, MaskDateTimeProvider).TextBoxItem.SelectionStart = DirectCast(textBoxProvider, MaskDateTimeProvider).TextBoxItem.Text.Length) Then
                        _IsRightmostMaskItemSelected = True

                    End If

                End If

            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

    End Sub

    Protected Overrides Sub OnKeyUp(e As System.Windows.Forms.KeyEventArgs)
        If (e.KeyCode = Keys.Right) Then
            ' A Right release without the flag does nothing here, since the base OnKeyUp runs only
            ' for other keys.
            If (_IsRightmostMaskItemSelected) Then
                _IsRightmostMaskItemSelected = False

                Dim cellElement As GridDateTimeCellElement
                cellElement = TryCast(OwnerElement, GridDateTimeCellElement)

                If (cellElement IsNot Nothing) Then
                    cellElement.GridControl.EndEdit()

                End If

            End If

        Else
            MyBase.OnKeyUp(e)

        End If

    End Sub

End Class
