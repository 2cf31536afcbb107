''' <summary>
''' The mail-merge counterpart of R_PivotTemplateDropDownListUC: a drop-down of mail-merge templates whose
''' items carry the template document as their Value; R_MailMergeClass reads the chosen one.
''' </summary>
Public Class R_MailMergeTemplateDropDownListUC
    Inherits UserControl

    Friend WithEvents R_RadDropDownList1 As New R_RadDropDownList With {.Dock = DockStyle.Fill}

    Public Sub New()
        Me.Controls.Add(R_RadDropDownList1)
    End Sub

    ''' <summary>
    ''' The template document of the selected item, or Nothing when none is selected.
    ''' </summary>
    Public Function R_GetByteFromCurrentData() As Byte()
        Return TryCast(R_RadDropDownList1.SelectedValue, Byte())
    End Function
End Class
