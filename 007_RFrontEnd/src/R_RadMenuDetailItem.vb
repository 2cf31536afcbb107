' A menu button item that, when clicked, opens a detail form as a tabbed document inside the
' RadDock that hosts the parent form. The click handler delegates to _DetailClick, which asks
' event handlers for the target form and its parameter. It may then lock the parent's sub-detail
' and pass the access mode on, and it calls _CreateDocumentWindow to embed the form before
' disabling the parent. Errors are collected into an R_Exception and shown through the parent form
' instead of escaping the click.
Option Compare Text
Option Explicit On
Option Infer Off

Imports System
Imports System.Windows.Forms
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Docking
Imports Telerik.WinControls
Imports R_Common

Public Class R_RadMenuDetailItem
    Inherits R_RadMenuButtonItem

#Region "Variable"

    ''' <summary>
    ''' Optional caption for the document window; when it is blank or whitespace, the target form's
    ''' own Text is used.
    ''' </summary>
    Private _cTitle As String
    ''' <summary>
    ''' Kept here and also pushed to the base class on every set, so both copies match once assigned
    ''' through this property.
    ''' </summary>
    Private _EnableOnInquiry As Boolean = True

#End Region

#Region "Property"

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Sollania FrontEnd Library")>
    <System.ComponentModel.Description("Set title form")>
    Public Property R_Title As String
        Get
            Return _cTitle
        End Get
        Set(value As String)
            _cTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Overloads hides the base property by name; the setter writes both the local field and
    ''' MyBase, while the getter reads only the local field.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.Category("Sollania FrontEnd Library")>
    Public Overloads Property R_EnableOnInquiry As Boolean
        Get
            Return _EnableOnInquiry
        End Get
        Set(value As Boolean)
            _EnableOnInquiry = value
            MyBase.R_EnableOnInquiry = value
        End Set
    End Property

#End Region

#Region "Event"
    ''' <summary>
    ''' Event Before Open Form
    ''' </summary>
    Public Event R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    ''' <summary>
    ''' Event Access Detail Form
    ''' </summary>
    Public Event R_Access_Detail_Form(ByRef pcAccessDetail As String)
#End Region

#Region "Constructor"

    Sub New()
    End Sub

#End Region

#Region "Subs"

    ''' <summary>
    ''' Top-level click entry: _DetailClick rethrows whatever it collected, and this handler catches
    ''' it so the error is shown through the parent form rather than reaching the WinForms event
    ''' loop.
    ''' </summary>
    Private Sub R_RadMenuDetailItem_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        Dim loEx As New R_Exception

        Try
            _DetailClick()
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            R_FormParent.R_DisplayException(loEx)
        End If

    End Sub

    Friend Sub _DetailClick()
        Dim loForm As R_FormBase = Nothing
        Dim loParam As Object = Nothing
        Dim lcAccessType As String

        Dim loEx As New R_Exception
        Try
            _ClosePopupDropDownButton()

            ' Layout stays suspended while the document window is built; the Finally block resumes
            ' it even when a step throws.
            R_FormParent.SuspendLayout()

            ' The parent form must implement R_IFormAccess, otherwise this cast throws and nothing
            ' opens.
            lcAccessType = CType(R_FormParent, R_IFormAccess).R_AccessDetail

            ' Handlers supply the target form and its parameter ByRef. If none sets loForm, no
            ' window opens and the parent is not locked.
            RaiseEvent R_Before_Open_Form(loForm, loParam)
            ' Handlers may replace the access string ByRef, and the replaced value drives the lock
            ' and access decisions below.
            RaiseEvent R_Access_Detail_Form(lcAccessType)

            ' Any access other than "V" locks the parent's sub-detail when a detail form opens.
            If lcAccessType <> "V" AndAlso loForm IsNot Nothing Then
                ' Option Compare Text makes the "V" comparison case-insensitive, so "v" also skips
                ' the lock.
                R_FormParent.R_LockUnlockSubDetail(R_eLockUnlock.Lock)
            End If

            If loForm IsNot Nothing Then
                Dim loAccess As R_IFormAccess = loForm

                ' The access mode reaches the detail form only when the parent reports it is
                ' locked; otherwise the form keeps whatever access it already had.
                If R_FormParent.R_AlreadyLocked Then
                    loAccess._SetAccess(lcAccessType)
                End If

                loAccess = Nothing

                ' Expects the RadDock exactly four Parent levels above the parent form; with
                ' Option Strict off, this conversion is checked at run time and throws if that
                ' ancestor is not a RadDock.
                Dim loWindows As RadDock = R_FormParent.Parent.Parent.Parent.Parent

                _CreateDocumentWindow(loForm, loWindows, loParam)

                R_FormParent.Enabled = False
            End If

        Catch ex As Exception
            loEx.Add(ex)
        Finally
            R_FormParent.ResumeLayout(True)
        End Try
        ' Rethrows the errors collected above so the click handler can display them.
        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Reuses or creates the dock document for the target form, keyed by the form's Name; for
    ''' example, Name "frmItem" gives "DockWindowfrmItemDetail", so a second form with the same Name
    ''' brings back the existing tab.
    ''' </summary>
    Friend Sub _CreateDocumentWindow(poTargetForm As R_FormBase, poDock As Object, poParameter As Object)
        Dim loDocument As R_DocumentWindow = Nothing
        Dim lcformName As String = poTargetForm.Name.ToString().Trim()
        Dim lcformTitle As String = poTargetForm.Text.ToString().Trim()
        Dim loWindows As RadDock = CType(poDock, RadDock)

        Try
            ' A missing key raises KeyNotFoundException, which triggers building a new document;
            ' when the key exists, the passed form is not embedded or initialised again.
            loDocument = CType(loWindows.DockWindows.Item("DockWindow" & lcformName & "Detail"), R_DocumentWindow)
        Catch ex As System.Collections.Generic.KeyNotFoundException
            loDocument = New R_DocumentWindow()
            loDocument.Name = "DockWindow" & lcformName & "Detail"
            loDocument.Text = lcformTitle
            loDocument.R_Form = poTargetForm
            ' The index equals the number of windows before this one is added, so two existing
            ' windows give index 2.
            loDocument.R_DocumentIndex = loWindows.DockWindows.Count
            loDocument.AutoScroll = True

            poTargetForm.Owner = R_FormParent
            poTargetForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            poTargetForm.TopLevel = False
            poTargetForm.Dock = DockStyle.Fill
            loDocument.Controls.Add(poTargetForm)

            If Not String.IsNullOrWhiteSpace(_cTitle) Then
                loDocument.Text = _cTitle
            End If

            ' The form is shown and docked before _InitFromMasterItem, which receives the
            ' parameter from R_Before_Open_Form and this item as its master.
            poTargetForm.Show()
            loWindows.AddDocument(loDocument)

            poTargetForm._InitFromMasterItem(poParameter, R_eFormModel.Detail, Me, Nothing)
            loDocument.TabStrip.TabIndex = 0
        Finally
            If loDocument IsNot Nothing Then
                loWindows.ActiveWindow = loDocument
            End If

            ' Every other document's form is disabled so only the active detail stays usable; the
            ' loop casts each dock window to R_DocumentWindow.
            For Each landDocument As R_DocumentWindow In loWindows.DockWindows
                If landDocument IsNot loDocument Then
                    landDocument.R_Form.Enabled = False
                End If
            Next
        End Try
        loWindows = Nothing
    End Sub

#End Region

End Class
