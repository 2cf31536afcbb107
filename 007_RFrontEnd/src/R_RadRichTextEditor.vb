' Rich text editor that plugs into the conductor framework and moves documents in and out as byte
' arrays. A form binds it to either a conductor or a conductor grid, not both, and then sets the
' Enable flags, each of which registers the control with that source when turned on; ADD and EDIT
' exclude OTHER. Documents load from and save to DOCX or HTML bytes, with failures gathered in an
' R_Exception and shown by the hosting R_FormBase. Mail merge runs on the loaded document, a short
' one-shot timer repaints after deletions, and wheel scrolling is pushed into the active
' presenter.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.RichTextEditor.UI
Imports Telerik.WinControls.UI
Imports Telerik.WinForms.Documents.FormatProviders
Imports Telerik.WinForms.Documents.FormatProviders.Html
Imports Telerik.WinForms.Documents.Model
Imports Telerik.WinForms.Documents.FormatProviders.OpenXml.Docx
Imports Telerik.WinForms.Documents.UI.Extensibility
Imports Telerik.WinForms.Documents.RichTextBoxCommands
Imports System.IO

<ToolboxBitmap(GetType(RadRichTextEditor))>
Public Class R_RadRichTextEditor
    Inherits RadRichTextEditor
    Implements R_IEnableConductor

    ''' <summary>
    ''' The source properties let only one of these be set; the Enable setters use _Conductor first
    ''' and fall back to _ConductorGrid.
    ''' </summary>
    Public _Conductor As R_FrontEnd.R_Conductor
    Public _ConductorGrid As R_FrontEnd.R_ConductorGrid
    ''' <summary>
    ''' Backing flags for the four Enable properties; they change only through those setters'
    ''' checks.
    ''' </summary>
    Dim _ADD As Boolean = False
    Dim _EDIT As Boolean = False
    Dim _OTHER As Boolean = False
    Dim _HASDATA As Boolean = False
    ''' <summary>
    ''' Created in the Initialized handler; WithEvents wires _Timer_Tick to it once assigned.
    ''' </summary>
    Dim WithEvents _Timer As System.Windows.Forms.Timer = Nothing

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            ' Accepted only while no grid source is set; otherwise a non-null value warns and
            ' Nothing is silently ignored, so the grid source must be cleared first.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", vbExclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(value As R_ConductorGrid)
            ' Mirror of the rule above: blocked while a conductor source is set.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", vbExclamation, "Warning")
                End If
            End If

        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableADD As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            ' Declared As Object so the Collect call is bound at run time to whichever source type
            ' was picked.
            Dim loInstance As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loInstance = _Conductor
                Else
                    loInstance = _ConductorGrid
                End If

                If loInstance IsNot Nothing Then
                    ' ADD and OTHER are exclusive, and the check ignores value: with OTHER on,
                    ' even setting ADD to False only warns and leaves _ADD as it was.
                    If R_EnableOTHER = False Then
                        _ADD = value
                        ' Only turning the flag on calls the source; turning it off makes no call
                        ' on it.
                        If _ADD = True Then
                            loInstance.CollectADD(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", vbExclamation, "Warning")
                    End If
                End If
            Else
                ' With no source the value is dropped, so a source must be assigned before any
                ' Enable flag.
                MsgBox("Conductor Cannot Empty", vbExclamation, "Warning")
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableEDIT As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)
            Dim loInstance As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loInstance = _Conductor
                Else
                    loInstance = _ConductorGrid
                End If

                If loInstance IsNot Nothing Then
                    ' Same exclusivity with OTHER as in R_EnableADD.
                    If R_EnableOTHER = False Then
                        _EDIT = value
                        If _EDIT = True Then
                            loInstance.CollectEDIT(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", vbExclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", vbExclamation, "Warning")
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableOTHER As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(value As Boolean)
            Dim loInstance As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loInstance = _Conductor
                Else
                    loInstance = _ConductorGrid
                End If

                If loInstance IsNot Nothing Then
                    ' OTHER needs both ADD and EDIT off; for example ADD True with EDIT False
                    ' blocks it with the warning.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER = True Then
                            loInstance.CollectOTHER(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", vbExclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", vbExclamation, "Warning")
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableHASDATA As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(value As Boolean)
            Dim loInstance As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loInstance = _Conductor
                Else
                    loInstance = _ConductorGrid
                End If

                If loInstance IsNot Nothing Then
                    ' HASDATA has no exclusivity rule and only needs a source.
                    _HASDATA = value
                    If _HASDATA = True Then
                        loInstance.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", vbExclamation, "Warning")
            End If
        End Set
    End Property

#Region "BaseProperty"
    <Category("Sollania FrontEnd Library")>
    <Browsable(True)>
    <DefaultValue(False)>
    Public Property R_ReadOnly As Boolean
        Get
            ' Exposes the editor's IsReadOnly under the library's property category.
            Return Me.IsReadOnly
        End Get
        Set(value As Boolean)
            Me.IsReadOnly = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Imports the bytes as DOCX and hands the RadDocument to the overload below, which installs it
    ''' and resets the zoom.
    ''' </summary>
    Public Sub R_SetDocument(poByte As Byte())
        Dim lcRtn As New R_Common.R_Exception
        Try
            Dim loFormatProvider As IDocumentFormatProvider = New DocxFormatProvider
            R_SetDocument(loFormatProvider.Import(poByte))
        Catch ex As Exception
            ' The original exception is discarded and replaced by class error EFC055.
            lcRtn.Add(R_ExternalException.R_GetClassError("EFC055", "", "", ""))
        End Try

        If lcRtn.Haserror Then
            ' Error display goes through the containing form, which must be an R_FormBase for the
            ' cast to succeed.
            CType(Me.FindForm(), R_FormBase).R_DisplayException(lcRtn)
        End If
    End Sub

    Friend Sub R_SetDocument(poDocument As RadDocument)
        Dim lcRtn As New R_Common.R_Exception
        Try
            Me.Document = poDocument
            ' Each newly installed document is shown at 1:1 scale.
            Me.ScaleFactor = New Telerik.WinForms.Documents.Model.SizeF(1, 1)

        Catch ex As Exception
            lcRtn.Add(R_ExternalException.R_GetClassError("EFC055", "", "", ""))
        End Try

        If lcRtn.Haserror Then
            CType(Me.FindForm(), R_FormBase).R_DisplayException(lcRtn)
        End If
    End Sub

    Public Sub R_SetDocument(ByVal poByte As Byte(), ByVal peFormatProvider As R_eFormatProvider)
        Dim lcRtn As New R_Common.R_Exception

        Try
            ' Docx goes through the DOCX overload; every other enum value is read as HTML.
            If peFormatProvider = R_eFormatProvider.Docx Then
                R_SetDocument(poByte)
            Else
                ' The HTML provider is looked up by extension among the registered providers, and
                ' this branch assigns Document directly, leaving ScaleFactor as it was.
                Dim loFormatProvider As HtmlFormatProvider = TryCast(DocumentFormatProvidersManager.GetProviderByExtension("html"), HtmlFormatProvider)
                Me.Document = loFormatProvider.Import(New MemoryStream(poByte))
            End If
        Catch ex As Exception
            lcRtn.Add(R_ExternalException.R_GetClassError("EFC055", "", "", ""))
        End Try

        If lcRtn.Haserror Then
            CType(Me.FindForm(), R_FormBase).R_DisplayException(lcRtn)
        End If
    End Sub

    Public Sub R_ClearDocument()
        ' The fresh document has the library's defaults, not the flow layout, A4 size and margins
        ' set in the constructor.
        Me.Document = New RadDocument
    End Sub

    Public Sub R_SetMailMergeDataSource(ByVal poData As Object)
        ' Records the data that R_DoMailMerge will merge into the document's merge fields.
        Me.Document.MailMergeDataSource.ItemsSource = poData
    End Sub

    ''' <summary>
    ''' Exports the current document as DOCX bytes; on failure the real exception is shown and
    ''' Nothing is returned.
    ''' </summary>
    Public Function R_GetByte() As Byte()
        Dim lcRtn As New R_Common.R_Exception
        Dim goHasil As Byte() = Nothing

        Try
            Dim loFormatProvider As IDocumentFormatProvider = New DocxFormatProvider

            Dim memstream As MemoryStream = New MemoryStream()
            loFormatProvider.Export(Me.Document, memstream)

            goHasil = memstream.ToArray
        Catch ex As Exception
            lcRtn.Add(ex)
        End Try

        If lcRtn.Haserror Then
            CType(Me.FindForm(), R_FormBase).R_DisplayException(lcRtn)
        End If

        Return goHasil

    End Function

    Public Function R_GetByte(ByVal peFormatProvider As R_eFormatProvider) As Byte()
        Dim lcRtn As New R_Common.R_Exception
        Dim goHasil As Byte() = Nothing

        Try

            If peFormatProvider = R_eFormatProvider.Docx Then
                ' The DOCX overload reports its own errors, so a failure there is shown once and
                ' goHasil stays Nothing.
                goHasil = R_GetByte()
            Else
                Dim memstream As MemoryStream = New MemoryStream()
                Dim loExportSetting As New HtmlExportSettings

                Dim loFormatProvider As HtmlFormatProvider = TryCast(DocumentFormatProvidersManager.GetProviderByExtension("html"), HtmlFormatProvider)
                ' Produces an HTML fragment with styles written inline rather than in a
                ' stylesheet, and font styles written as tags.
                With loExportSetting
                    .StylesExportMode = StylesExportMode.Inline
                    .DocumentExportLevel = DocumentExportLevel.Fragment
                    .ExportFontStylesAsTags = True
                End With
                loFormatProvider.ExportSettings = loExportSetting
                loFormatProvider.Export(Me.Document, memstream)

                goHasil = memstream.ToArray
            End If

        Catch ex As Exception
            lcRtn.Add(ex)
        End Try

        If lcRtn.Haserror Then
            CType(Me.FindForm(), R_FormBase).R_DisplayException(lcRtn)
        End If

        Return goHasil

    End Function

    Public Function R_DoMailMerge(Optional ByVal plSplitFile As Boolean = False) As RadDocument
        Dim loResult As RadDocument = Nothing

        If Me.Document IsNot Nothing Then
            ' The default merges all records into one document; plSplitFile True merges only the
            ' current record. Returns Nothing when no document is loaded.
            If plSplitFile = False Then
                loResult = Me.Document.MailMerge(True)
            Else
                loResult = Me.Document.MailMergeCurrentRecord
            End If
        End If
        Return loResult
    End Function

    Public Function R_GetDocument() As Telerik.WinForms.Documents.Model.RadDocument
        Return Me.Document
    End Function

    ''' <summary>
    ''' Page defaults for new sections: A4 size and a 50-unit margin on every side, in flow layout
    ''' at 1:1 scale.
    ''' </summary>
    Public Sub New()
        Me.Document.LayoutMode = DocumentLayoutMode.Flow
        Me.ScaleFactor = New Telerik.WinForms.Documents.Model.SizeF(1, 1)
        Me.Document.SectionDefaultPageSize = PaperTypeConverter.ToSize(PaperTypes.A4)
        Me.Document.SectionDefaultPageMargin = New Telerik.WinForms.Documents.Layout.Padding(50)
    End Sub


    Private Sub R_RadRichTextEditor_CommandExecuted(sender As Object, e As CommandExecutedEventArgs) Handles Me.CommandExecuted
        ' After a delete, the repaint is deferred to the timer's next tick rather than done inside
        ' the command event.
        If TypeOf e.Command Is DeleteCommand Then
            ' Guarded because the tick handler calls Refresh on this same control reference.
            If Me.RichTextBoxElement.ElementTree IsNot Nothing _
                AndAlso Me.RichTextBoxElement.ElementTree.Control IsNot Nothing Then
                _Timer.Start()
            End If
        End If
    End Sub

    Private Sub R_RadRichTextEditor_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        _Timer = New System.Windows.Forms.Timer
        ' 20 ms, so the refresh follows almost at once after the command returns.
        _Timer.Interval = 20

        ' The custom selection toolbar is set only at run time; the designer keeps the default.
        If Not Me.DesignMode Then
            Me.RichTextBoxElement.SelectionMiniToolBar = New R_SelectionMiniToolBar
        End If
    End Sub

    Private Sub _Timer_Tick(sender As Object, e As EventArgs) Handles _Timer.Tick
        ' Stopping after one refresh makes each Start a single deferred repaint.
        Me.RichTextBoxElement.ElementTree.Control.Refresh()
        _Timer.Stop()
    End Sub

    Private Sub R_RadRichTextEditor_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        ' Presenters of other types are skipped by TryCast.
        Dim loDocPrt As DocumentPresenterBase = TryCast(Me.RichTextBoxElement.ActiveEditorPresenter, DocumentPresenterBase)
        If loDocPrt IsNot Nothing Then
            ' Sets the presenter's non-public VerticalScrollOffset by reflection to the scroll
            ' bar's value, keeping the painted offset in step with the bar after a wheel scroll.
            loDocPrt.GetType().GetProperty("VerticalScrollOffset", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(loDocPrt, Me.RichTextBoxElement.VerticalScrollBar.Value, Nothing)
        End If
    End Sub
End Class
