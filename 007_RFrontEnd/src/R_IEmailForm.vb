''' <summary>
''' Email form contract: flags for which of reply-to, to, additional recipients and subject are
''' enabled, their text values, and the dialog and engine results.
''' </summary>
Public Interface R_IEmailForm

    Property R_Enable_ReplyTo As Boolean
    Property R_Enable_To As Boolean
    Property R_Additional_To As Boolean
    Property R_Enable_Subject As Boolean

    Property R_Reply_To As String
    Property R_To As String
    Property R_Subject As String

    Property R_DialogResult As DialogResult
    Property R_EmailEngineResult() As R_Common.R_EmailEngineFrontPar

End Interface
