' Puts mail merge generation behind a button by delegating all the work to one R_MailMergeClass
' instance. Each property setter stores its value locally and then pushes it to that helper, so
' the helper sees only values that have been assigned. A click hands the helper the button and its
' parent form, then calls R_GetMailMerge. The helper's events are re-raised unchanged on the
' button, so form code subscribes to the button. Because the ByRef arguments flow back through
' both RaiseEvent calls, values set by subscribers reach the helper.
Imports R_Common
''' <summary>
''' R_MailMergeButton have function for create mail merge from data on current screen
''' </summary>
Public Class R_MailMergeButton
    Inherits R_RadButton

    ''' <summary>
    ''' Defaults to View here, but this value reaches the helper only once the setter runs.
    ''' </summary>
    Private _MailMergeOutput As R_eMailMergeOutputOption = R_eMailMergeOutputOption.View
    Private _MailMergeOption As R_MailMergeOutputOption
    Private _MailMergeTemplate As R_MailMergeTemplateDropDownListUC
    ''' <summary>
    ''' Matches the DefaultValue attribute. The constructor copies it to the helper because no
    ''' setter runs for this initial value.
    ''' </summary>
    Private _cNodataMessage As String = "No data to display"
    ''' <summary>
    ''' Empty until assigned; the setter forwards each new path to the helper.
    ''' </summary>
    Private _ExportFilePath As String = ""

    Const C_ServiceName As String = "Helper/R_MailMergeService.svc"

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to the helper's events. Each button owns
    ''' one helper for its whole lifetime.
    ''' </summary>
    Private WithEvents _MailMergeCls As New R_MailMergeClass

    ''' <summary>
    ''' You can choose 2 output for this Mail Merge
    ''' </summary>
    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Sollania Mail Merge"), _
    System.ComponentModel.DefaultValue(R_eMailMergeOutputOption.View), _
    System.ComponentModel.Description("Mail Merge Output")> _
    Public Property R_MailMergeOutput As R_eMailMergeOutputOption
        Get
            Return _MailMergeOutput
        End Get
        Set(ByVal value As R_eMailMergeOutputOption)
            _MailMergeOutput = value
            ' Assigning the property is the only way the helper learns the new output choice.
            _MailMergeCls.R_MailMergeOutput = _MailMergeOutput
        End Set
    End Property

    ''' <summary>
    ''' choose template from any template is avaiable on dropdownlist
    ''' </summary>
    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Sollania Mail Merge"), _
    System.ComponentModel.Description("Choose template to generate mail merge, if choose generate option on mail merge button")> _
    Public Property R_MailMergeTemplate As R_MailMergeTemplateDropDownListUC
        Get
            Return _MailMergeTemplate
        End Get
        Set(ByVal value As R_MailMergeTemplateDropDownListUC)
            _MailMergeTemplate = value
            _MailMergeCls.R_MailMergeTemplate = _MailMergeTemplate
        End Set
    End Property

    ''' <summary>
    ''' The main purpose of this button for generate mail merge
    ''' </summary>
    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Sollania Mail Merge"), _
    System.ComponentModel.Description("If you choose R_MailMergeOutputOption, R_MailMergeOutput will be overriden by value of R_MailMergeOutputOption")> _
    Public Property R_MailMergeOption As R_MailMergeOutputOption
        Get
            Return _MailMergeOption
        End Get
        Set(ByVal value As R_MailMergeOutputOption)
            _MailMergeOption = value
            _MailMergeCls.R_MailMergeOption = _MailMergeOption
        End Set
    End Property

    ''' <summary>
    '''  you can choose where is the file will be stored. if can't choose anywhere the file will be stored on application folder
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.Category("Sollania Mail Merge"), _
    System.ComponentModel.Description("Set export file path")> _
    Public Property R_ExportFilePath As String
        Get
            Return _ExportFilePath
        End Get
        Set(ByVal value As String)
            _ExportFilePath = value
            ' The property is hidden from the designer, so the path can only be set in code.
            _MailMergeCls.R_ExportFilePath = _ExportFilePath
        End Set
    End Property

    ''' <summary>
    ''' if data not found, the popup message will appear and write the error message
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Sollania Mail Merge"), _
    System.ComponentModel.DefaultValue("No data to display"), _
    System.ComponentModel.Description("This message will appear if data not found")> _
    Public Property R_NoDataMessage As String
        Get
            Return _cNodataMessage
        End Get
        Set(ByVal value As String)
            _cNodataMessage = value
            ' Keeps the local copy and the helper's copy in step.
            _MailMergeCls.R_NoDataMessage = _cNodataMessage
        End Set
    End Property

    ''' <summary>
    ''' you can choose true if mail merge have page break for each record
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Sollania Mail Merge"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Set 'true' if want start new document each record")> _
    Public Property R_SplitFile As Boolean
        Get
            Return _SplitFile
        End Get
        Set(ByVal value As Boolean)
            _SplitFile = value
            _MailMergeCls.R_SplitFile = _SplitFile
        End Set
    End Property
    ''' <summary>
    ''' Backing field for R_SplitFile; its default False agrees with the DefaultValue attribute.
    ''' </summary>
    Private _SplitFile As Boolean
    Public Event R_GetData(ByRef poData As Object)
    Public Event R_After_Open_Form()
    Public Event R_GetByteParameter(ByRef poParameter() As Byte)
    Public Event R_Prepare(ByRef plCancel As Boolean, ByVal poErrorList As R_Common.R_Exception)
    Public Event R_OverwriteFileName(ByVal poData As Object, ByRef pcFileName As String)

    Public Sub New()
        MyBase.New()
        ' Pushes the default message so the helper has it even if R_NoDataMessage is never
        ' assigned.
        _MailMergeCls.R_NoDataMessage = _cNodataMessage
    End Sub

    Private Sub R_MailMergeButton_Click(sender As Object, e As EventArgs) Handles Me.Click
        ' Refreshed on every click so the helper always uses the form the button is currently on.
        _MailMergeCls._oButton = Me
        _MailMergeCls._oParentForm = Me.FindForm

        ' Runs the whole merge; the events below fire from inside this call.
        _MailMergeCls.R_GetMailMerge()
    End Sub

    Private Sub _MailMergeCls_R_After_Open_Form() Handles _MailMergeCls.R_After_Open_Form
        RaiseEvent R_After_Open_Form()
    End Sub

    Private Sub _MailMergeCls_R_GetByteParameter(ByRef poParameter() As Byte) Handles _MailMergeCls.R_GetByteParameter
        ' A byte array that a subscriber assigns to poParameter returns to the helper through the
        ' ByRef chain.
        RaiseEvent R_GetByteParameter(poParameter)
    End Sub

    Private Sub _MailMergeCls_R_GetData(ByRef poData As Object) Handles _MailMergeCls.R_GetData
        ' A subscriber supplies the merge data by assigning poData, which flows back to the
        ' helper.
        RaiseEvent R_GetData(poData)
    End Sub

    Private Sub _MailMergeCls_R_OverwriteFileName(ByVal poData As Object, ByRef pcFileName As String) Handles _MailMergeCls.R_OverwriteFileName
        ' Subscribers can replace pcFileName for the given poData record.
        RaiseEvent R_OverwriteFileName(poData, pcFileName)
    End Sub

    Private Sub _MailMergeCls_R_Prepare(ByRef plCancel As Boolean, ByVal poErrorList As R_Common.R_Exception) Handles _MailMergeCls.R_Prepare
        ' A subscriber can set plCancel to True or add entries to poErrorList. Both are visible to
        ' the helper afterwards.
        RaiseEvent R_Prepare(plCancel, poErrorList)
    End Sub


End Class
