' Runs a document mail merge for a hosting form and reports every failure through that form
' instead of throwing to the caller. R_GetMailMerge first lets R_Prepare handlers cancel the run.
' It then picks the output mode, where an attached option control overrides the property. Template
' bytes come from the template dropdown or the R_GetByteParameter event, and records come from
' R_GetData. View shows a preview dialog and merges only after OK, Generate writes DOCX files
' directly, and Print sends the merged document to the printer. With R_SplitFile,
' _GenerateMailMerge writes one file per record, named through R_OverwriteFileName.
Imports System.ComponentModel
Imports R_FrontEnd.R_RadRichTextEditor
Imports Telerik.WinControls.RichTextEditor.UI
Imports Telerik.WinControls.RichTextEditor
Imports Telerik.WinForms.Documents.Model
Imports System.IO
Imports Telerik.WinForms.Documents.FormatProviders.OpenXml.Docx
Imports System.Windows.Forms
Imports Telerik.WinForms.Documents.MailMerge
Imports R_Common

Friend Class R_MailMergeClass
#Region "Variable"

    ''' <summary>
    ''' Fallback mode, used only when _MailMergeOption is Nothing, because R_GetMailMerge copies it
    ''' into a local that the option control then overrides.
    ''' </summary>
    Private _MailMergeOutput As R_eMailMergeOutputOption = R_eMailMergeOutputOption.View
    ''' <summary>
    ''' When set, its R_OutputOption decides the mode afresh on every R_GetMailMerge call.
    ''' </summary>
    Private _MailMergeOption As R_MailMergeOutputOption
    ''' <summary>
    ''' When set, supplies the template bytes through R_GetByteFromCurrentData, so
    ''' R_GetByteParameter is never raised.
    ''' </summary>
    Private _MailMergeTemplate As R_MailMergeTemplateDropDownListUC
    ''' <summary>
    ''' Becomes the exception text when the data has zero records; View trims it first, while
    ''' Generate and Print use it as is.
    ''' </summary>
    Private _cNodataMessage As String = ""
    ''' <summary>
    ''' Required by all three modes; in split mode only its directory is used, and its file name
    ''' without extension seeds each record's name.
    ''' </summary>
    Private _ExportFilePath As String = ""
    Const C_ServiceName As String = "Helper/R_MailMergeService.svc"
    ''' <summary>
    ''' When True, _GenerateMailMerge writes one DOCX per record instead of one combined document;
    ''' printing ignores it.
    ''' </summary>
    Private _SplitFile As Boolean

#End Region


    ''' <summary>
    ''' Owns the preview dialog and displays every error collected by R_GetMailMerge and _Prepare.
    ''' </summary>
    Friend _oParentForm As R_FormBase = New R_FormBase()
    ''' <summary>
    ''' Handed to the preview form's _InitFromMaster in View mode.
    ''' </summary>
    Friend _oButton As Telerik.WinControls.UI.RadButton = New Telerik.WinControls.UI.RadButton()
#Region "property"
    <Bindable(False), _
    Browsable(True), _
    DefaultValue(R_eMailMergeOutputOption.View), _
    Category("Sollania Mail Merge"), _
    Description("Mail Merge Output")> _
    Friend Property R_MailMergeOutput() As R_eMailMergeOutputOption
        Get
            Return _MailMergeOutput
        End Get
        Set(ByVal value As R_eMailMergeOutputOption)
            _MailMergeOutput = value
        End Set
    End Property

    <Bindable(False), _
    Browsable(True), _
    Category("Sollania Mail Merge"), _
    Description("Choose template to generate mail merge, if choose generate option on mail merge button")> _
    Friend Property R_MailMergeTemplate() As R_MailMergeTemplateDropDownListUC
        Get
            Return _MailMergeTemplate
        End Get
        Set(ByVal value As R_MailMergeTemplateDropDownListUC)
            _MailMergeTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' R_GetMailMerge enforces this: a non-Nothing option replaces R_MailMergeOutput for that run.
    ''' </summary>
    <Bindable(False), _
    Browsable(True), _
    Category("Sollania Mail Merge"), _
    Description("If you choose R_MailMergeOutputOption, R_MailMergeOutput will be overriden by value of R_MailMergeOutputOption")> _
    Friend Property R_MailMergeOption() As R_MailMergeOutputOption
        Get
            Return _MailMergeOption
        End Get
        Set(ByVal value As R_MailMergeOutputOption)
            _MailMergeOption = value
        End Set
    End Property

    <Browsable(False), _
    Category("Sollania Mail Merge"), _
    Description("Set export file path")> _
    Friend Property R_ExportFilePath() As String
        Get
            Return _ExportFilePath
        End Get
        Set(ByVal value As String)
            _ExportFilePath = value
        End Set
    End Property

    <Browsable(True), _
    DefaultValue("No data to display"), _
    Category("Sollania Mail Merge"), _
    Description("This message will appear if data not found")> _
    Friend Property R_NoDataMessage() As String
        Get
            Return _cNodataMessage
        End Get
        Set(ByVal value As String)
            _cNodataMessage = value
        End Set
    End Property

    <Browsable(True), _
     DefaultValue(False), _
     Category("Sollania Mail Merge"), _
     Description("Set 'true' if want start new document each record")> _
    Friend Property R_SplitFile() As Boolean
        Get
            Return _SplitFile
        End Get
        Set(ByVal value As Boolean)
            _SplitFile = value
        End Set
    End Property

#End Region

#Region "Event Delegate"

    ''' <summary>
    ''' The handler fills poData by reference; the object is used late-bound, being read through
    ''' count and enumerated with For Each, and Nothing produces the EFC006 error.
    ''' </summary>
    Friend Event R_GetData(ByRef poData As Object)
    Friend Event R_After_Open_Form()
    ''' <summary>
    ''' The handler fills the template bytes; it is raised only when no template control is
    ''' attached.
    ''' </summary>
    Friend Event R_GetByteParameter(ByRef poParameter As Byte())
    ''' <summary>
    ''' Setting plCancel or adding anything to poErrorList stops the merge.
    ''' </summary>
    Friend Event R_Prepare(ByRef plCancel As Boolean, ByVal poErrorList As R_Common.R_Exception)

    ''' <summary>
    ''' Raised once per record in split mode; pcFileName arrives as the export name without
    ''' extension, and any replacement must also omit the extension because .docx is appended.
    ''' </summary>
    Friend Event R_OverwriteFileName(ByVal poData As Object, ByRef pcFileName As String)

#End Region

    ''' <summary>
    ''' Entry point; every exception raised inside, including those rethrown by _GenerateMailMerge
    ''' and _PrintMailMerge, is caught and shown on _oParentForm, so nothing reaches the caller.
    ''' </summary>
    Friend Sub R_GetMailMerge()
        Dim loEx As R_Exception = New R_Exception()
        Dim loData As Object = Nothing
        Dim loByte As Byte() = Nothing
        Dim llError As Boolean
        Dim leMailMergeOutput As R_eMailMergeOutputOption = _MailMergeOutput

        Try
            ' A False result means _Prepare has already displayed its own errors, so returning
            ' here avoids showing them twice.
            If Not _Prepare() Then
                Return
            End If

            If _MailMergeOption IsNot Nothing Then
                leMailMergeOutput = _MailMergeOption.R_OutputOption
            End If

            ' A mode other than View, Generate or Print matches no branch and nothing happens.
            If leMailMergeOutput = R_eMailMergeOutputOption.View Then
                ' With a template control, only R_GetData is raised; without one, the helper
                ' raises the byte event and then the data event.
                If _MailMergeTemplate IsNot Nothing Then
                    RaiseEvent R_GetData(loData)
                    loByte = _MailMergeTemplate.R_GetByteFromCurrentData
                Else
                    _GetDataAndParameterFoMailMerge(loByte, loData)
                End If

                ' The checks run in order (bytes, export path, data), and the first failure throws
                ' and skips the rest.
                If loByte Is Nothing Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC015", "", "", "").ErrDescp)
                End If

                If String.IsNullOrWhiteSpace(_ExportFilePath) Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC016", "", "", "").ErrDescp)
                End If

                If loData IsNot Nothing Then
                    ' count is resolved late-bound on Object, so the data source must expose a
                    ' member of that name at run time.
                    If loData.count > 0 Then
                        ' The dialog gets the same data, bytes and path; the file is written only
                        ' after it closes with OK.
                        Using loMailMerge As R_MailMergeForm = New R_MailMergeForm()
                        If loMailMerge IsNot Nothing Then
                            loMailMerge.Owner = _oParentForm
                            loMailMerge.StartPosition = FormStartPosition.CenterScreen
                            loMailMerge.Text = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_MailMergeForm", Nothing, "R_FrontEnd_msgrsc")
                            loMailMerge.fSetDataMailMerge(loData, loByte, _ExportFilePath)
                            CType(loMailMerge, R_IFormBase)._InitFromMaster(loData, R_eFormModel.MailMerge, _oButton, Nothing)
                            loMailMerge.ShowDialog()

                            ' Any other result skips generation, but R_After_Open_Form is still
                            ' raised.
                            If loMailMerge.DialogResult = DialogResult.OK Then
                                _GenerateMailMerge(loByte, loData)
                                R_RadMessageBox.Show(R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_MergedSuccess", Nothing, "R_FrontEnd_msgrsc"), R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Info", Nothing, "R_FrontEnd_msgrsc"), MessageBoxButtons.OK)
                            End If

                            RaiseEvent R_After_Open_Form()
                        End If
                        End Using
                    Else
                        Throw New Exception(_cNodataMessage.Trim)
                    End If
                Else
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC006", "", "", "").ErrDescp)
                End If
            ElseIf leMailMergeOutput = R_eMailMergeOutputOption.Generate Then
                Dim lbByte As Byte() = Nothing
                Dim loData2 As Object = Nothing

                If _MailMergeTemplate IsNot Nothing Then
                    lbByte = _MailMergeTemplate.R_GetByteFromCurrentData
                Else
                    RaiseEvent R_GetByteParameter(lbByte)
                End If

                If lbByte Is Nothing Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC014", "", "", "").ErrDescp)
                End If

                RaiseEvent R_GetData(loData2)

                If String.IsNullOrWhiteSpace(_ExportFilePath) Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC016", "", "", "").ErrDescp)
                End If

                If loData2 Is Nothing Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC006", "", "", "").ErrDescp)
                End If

                ' For example, two records with split off give one DOCX holding both; with split
                ' on, two files are written.
                If loData2.count > 0 Then
                    _GenerateMailMerge(lbByte, loData2)
                    R_RadMessageBox.Show(R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_MergedSuccess", Nothing, "R_FrontEnd_msgrsc"), R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Info", Nothing, "R_FrontEnd_msgrsc"), MessageBoxButtons.OK)

                Else
                    Throw New Exception(_cNodataMessage)
                End If
            ElseIf leMailMergeOutput = R_eMailMergeOutputOption.Print Then
                Dim lbByte As Byte() = Nothing
                Dim loData2 As Object = Nothing

                If _MailMergeTemplate IsNot Nothing Then
                    lbByte = _MailMergeTemplate.R_GetByteFromCurrentData
                Else
                    RaiseEvent R_GetByteParameter(lbByte)
                End If

                If lbByte Is Nothing Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC014", "", "", "").ErrDescp)
                End If

                RaiseEvent R_GetData(loData2)

                If String.IsNullOrWhiteSpace(_ExportFilePath) Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC016", "", "", "").ErrDescp)
                End If

                If loData2 Is Nothing Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC006", "", "", "").ErrDescp)
                End If

                If loData2.count > 0 Then
                    _PrintMailMerge(lbByte, loData2)
                Else
                    Throw New Exception(_cNodataMessage)
                End If
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Holds at most one exception, because the first throw ends the Try.
        If loEx.Haserror Then
            _oParentForm.R_DisplayException(loEx)
        End If

    End Sub

    ''' <summary>
    ''' Returns False when a handler cancels, adds errors or throws, and displays those errors
    ''' itself.
    ''' </summary>
    Private Function _Prepare() As Boolean
        _Prepare = True
        Dim loEx As R_Exception = New R_Exception
        Dim llCancel As Boolean = False

        Try
            RaiseEvent R_Prepare(llCancel, loEx)

            ' Errors added by a handler count as a cancel even when llCancel stays False.
            If llCancel OrElse loEx.ErrorList.Count > 0 Then
                _Prepare = False
            End If
        Catch ex As Exception
            _Prepare = False
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oParentForm.R_DisplayException(loEx)
        End If
    End Function

    ''' <summary>
    ''' Raises the template event, then the data event; both fill the caller's variables by
    ''' reference.
    ''' </summary>
    Private Sub _GetDataAndParameterFoMailMerge(ByRef paByteFormData As Byte(),
                                             ByRef paData As Object)

        RaiseEvent R_GetByteParameter(paByteFormData)
        RaiseEvent R_GetData(paData)
    End Sub

    ''' <summary>
    ''' Merges all records into one document and prints it; the exception is held until the editor
    ''' is disposed, then rethrown.
    ''' </summary>
    Private Sub _PrintMailMerge(ByVal poDocByte As Byte(), ByVal poData As Object)
        Dim loRichEditor As R_RadRichTextEditor = New R_RadRichTextEditor
        Dim loDoc As RadDocument
        Dim loEx As R_Exception = New R_Exception

        Try
            loRichEditor.R_SetDocument(poDocByte)
            loRichEditor.R_SetMailMergeDataSource(poData)
            ' Print ignores the split-file option: every record already starts on a new page.
            loDoc = loRichEditor.R_DoMailMerge(False)

            ' The merged document replaces the template in the editor, and its element tree is
            ' loaded with pending window messages processed before Print is called.
            loRichEditor.Document = loDoc
            loRichEditor.LoadElementTree()
            Application.DoEvents()

            loRichEditor.Print(True)

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Runs on both success and failure, because the Catch holds the exception until
        ' ThrowExceptionIfErrors.
        loRichEditor.Dispose()

        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Writes the merged result to disk as DOCX, disposing the editor before any collected
    ''' exception is rethrown.
    ''' </summary>
    Private Sub _GenerateMailMerge(ByVal poDocByte As Byte(), ByVal poData As Object)
        Dim loRichEditor As R_RadRichTextEditor = New R_RadRichTextEditor
        Dim loDoc As RadDocument
        Dim loFileName As String
        Dim loFilePath As String = ""
        Dim loProvider As DocxFormatProvider
        Dim loEx As R_Exception = New R_Exception

        Try
            loRichEditor.R_SetDocument(poDocByte)
            loRichEditor.R_SetMailMergeDataSource(poData)
            ' A single R_DoMailMerge(False) call merges every record into one document, and
            ' FileMode.Create replaces any existing file at _ExportFilePath.
            If Not _SplitFile Then
                loDoc = loRichEditor.R_DoMailMerge(False)

                loProvider = New DocxFormatProvider
                Using loFileStream As Stream = File.Open(_ExportFilePath, FileMode.Create)
                    loProvider.Export(loDoc, loFileStream)
                    loFileStream.Close()
                End Using
            Else
                ' Each pass merges the data source's current record with R_DoMailMerge(True) and
                ' later advances it; sss is used only for the file-name event.
                If poData.count > 0 Then
                    For Each sss As Object In poData
                        loDoc = loRichEditor.R_DoMailMerge(True)
                        'create new filename from splited file if exist

                        loFileName = ""
                        loFileName = IO.Path.GetFileNameWithoutExtension(_ExportFilePath)
                        RaiseEvent R_OverwriteFileName(sss, loFileName)

                        ' If the handler leaves the name blank, loFilePath stays empty and the
                        ' export of that record fails.
                        loFilePath = ""
                        If Not String.IsNullOrWhiteSpace(loFileName) Then
                            ' For example, an export path C:\out\Letter.docx with a handler
                            ' returning Letter_1 gives C:\out\Letter_1.docx; the original
                            ' extension is dropped.
                            loFilePath = IO.Path.GetDirectoryName(_ExportFilePath) & "\" & loFileName & ".docx"
                        End If

                        loProvider = New DocxFormatProvider
                        'Export docx file
                        Using loFileStream As Stream = File.Open(loFilePath, FileMode.Create)
                            loProvider.Export(loDoc, loFileStream)
                            loFileStream.Close()
                        End Using
                        ' Keeps the merged record in step with sss, so poData and the editor's
                        ' data source must enumerate the same records in the same order.
                        loRichEditor.Document.MailMergeDataSource.MoveToNext()
                    Next
                End If
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Runs whether or not the export failed; any collected error is rethrown afterwards.
        loRichEditor.Dispose()

        loEx.ThrowExceptionIfErrors()
    End Sub


End Class
