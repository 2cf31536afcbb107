''' <summary>
''' A program's read-only screen, opened by name ("InquiryProgram.InquiryForm") from another program's R_Inquiry
''' button; it keeps the parameter it was opened with.
''' </summary>
Public Class InquiryForm
    Inherits R_FrontEnd.R_FormBase

    Public Property R_Received As Object

    Private Sub InquiryForm_R_Init_From_Master(poParameter As Object) Handles Me.R_Init_From_Master
        R_Received = poParameter
    End Sub
End Class
