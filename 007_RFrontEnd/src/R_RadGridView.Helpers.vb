' Adds helper routines to the grid for lookup and pop-up editor forms, list reload, batch save,
' edit rollback, entity comparison and resource string lookup. The lookup and pop-up routines work
' in pairs: the before-open routine disables the host form and shows the raised form, and the
' matching return routine must run to re-enable the host and resume cell editing. Both halves pass
' the same stored editor sender and arguments to their events. _RefreshGrid rebinds the
' BindingSource from whatever R_ServiceGetListRecord supplies, then updates the paging panel and
' any conductors. Option Compare Text makes the string comparisons with = and <> below
' case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.Drawing.Design
Imports ALRATEC_Deployment
Imports System.Globalization
Imports System.Threading
Imports System.Reflection
Imports System.Resources
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports R_Common

Partial Public Class R_RadGridView
    Inherits Telerik.WinControls.UI.RadGridView

#Region "Event"

#Region "Event For LookUp Column"
    ''' <summary>
    ''' A handler of R_Before_Open_LookUpForm supplies the form and its master data through ByRef
    ''' arguments; if it leaves the form as Nothing, nothing opens.
    ''' </summary>
    Friend Sub R_OnBeforeOpenLookUpForm()
        Dim loForm As R_FormBase = Nothing
        Dim loMasterData As Object = Nothing

        RaiseEvent R_Before_Open_LookUpForm(_oEditorRequiredSender, _oEditorRequiredEventArguments, loForm, loMasterData)

        Dim loService As GridViewEditManager = TryCast(_oEditorRequiredSender, GridViewEditManager)

        ' The host form stays disabled until R_OnReturn_LookUp runs, so the lookup form must call
        ' back on every exit path.
        If loForm IsNot Nothing Then
            loForm.Owner = Me.FindForm
            loForm.StartPosition = FormStartPosition.CenterScreen

            'tampilkan judul sesuai dengan column
            If (loService.GridViewElement.CurrentColumn).GetType.Equals(GetType(R_FrontEnd.R_GridViewLookUpColumn)) Then
                If Not String.IsNullOrEmpty(CType(loService.GridViewElement.CurrentColumn, R_GridViewLookUpColumn).R_Title) Then
                    loForm.Text = CType(loService.GridViewElement.CurrentColumn, R_GridViewLookUpColumn).R_Title
                End If
            End If

            ' Passes this grid as the last argument and uses the LookUpGrid model.
            CType(loForm, R_IFormBase)._InitFromMaster(loMasterData, R_eFormModel.LookUpGrid, Nothing, Me)
            Me.FindForm().Enabled = False
            loForm.Show()
        End If
    End Sub
    ''' <summary>
    ''' Re-enables the host before raising the event, then reopens the editor on the current cell so
    ''' the returned value can be committed.
    ''' </summary>
    Friend Sub R_OnReturn_LookUp(ByVal poReturnObject As Object)
        Me.FindForm().Enabled = True
        RaiseEvent R_Return_LookUp(_oEditorRequiredSender, _oEditorRequiredEventArguments, poReturnObject)
        _BeginEdit()
    End Sub
#End Region

    ''' <summary>
    ''' Every column must implement R_IResourceLanguage; the interface name is matched
    ''' case-insensitively. The first column that does not shows a message and ends the loop, so
    ''' later columns are not translated. Columns with an empty header are skipped.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True)>
    Private Sub _SetTextLanguageBaseGrid(ByVal poGridView As R_RadGridView)
        Dim loType As Type

        For Each loCol As GridViewDataColumn In poGridView.Columns
            loType = loCol.GetType
            If loType.GetInterface("R_IResourceLanguage", True) IsNot Nothing Then
                Dim lcHeaderText As String = CStr(CType(loCol, GridViewColumn).HeaderText)
                If Not String.IsNullOrEmpty(lcHeaderText) Then
                    loCol.setTextLanguageBased(CType(loCol, R_IResourceLanguage), Nothing)
                End If
            Else
                R_RadMessageBox.Show("Developer Error - You have to use R_DataColumn for R_RadGridView")
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any error, including the missing-conductor case, is collected and shown on the form rather
    ''' than thrown to the caller.
    ''' </summary>
    Private Sub _RefreshGrid(ByVal poParameter As Object)
        Dim loException As New R_Exception
        Dim loResult As Object = Nothing

        Try
            ' Adding new rows stays off while the source is replaced. If an exception occurs
            ' before the last step, it stays off.
            AllowAddNewRow = False

            RaiseEvent R_ServiceGetListRecord(poParameter, loResult)
            ' The parameter is stored even when the service returns Nothing.
            _OldParameter = poParameter
            CType(DataSource, BindingSource).Clear()
            If loResult IsNot Nothing Then

                CType(DataSource, BindingSource).DataSource = loResult

                ' A width of 114 hides the paging panel and 115 shows it, subject to the
                ' status-bar and refresh-button flags.
                If Width >= 115 Then
                    _RefreshPagingElement(True)
                Else
                    _RefreshPagingElement(False)
                End If

                ' Count is late-bound, so the result must expose a Count member.
                If loResult.count = 0 Then
                    If _ConductorGrid IsNot Nothing Then
                        _ConductorGrid.R_NotifyAll(R_eGridStatus.Normal)
                    End If
                End If

            End If

            ' A navigator grid requires a conductor. An empty or missing result empties its
            ' entity, and having no current row clears the entity.
            If R_GridType = R_eGridType.Navigator Then
                If _Conductor IsNot Nothing Then
                    If loResult Is Nothing OrElse loResult.count <= 0 Then
                        _Conductor.R_EmptyEntity()
                    End If
                    If CurrentRow Is Nothing Then
                        _Conductor._SetEntity(Nothing)
                    End If
                Else
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC022", "", "", "").ErrDescp)
                End If
            End If


            ' All three flags must be True; for example, True, True and False leaves add-new off.
            AllowAddNewRow = _lOriginalAllowGridAdd And _lAccessAllowAddNewRow And _lAllowGridAdd
        Catch ex As Exception
            loException.Add(ex)
        End Try
        If loException.Haserror Then
            _oForm.R_DisplayException(loException)
        End If
    End Sub

    Private Sub _SaveBatchClick()
        If DataSource IsNot Nothing Then
            Dim loListObject As Object
            ' The service handler receives a clone, not the bound list itself.
            loListObject = R_Common.R_Utility.Clone(CType(DataSource, BindingSource).DataSource)
            RaiseEvent R_ServiceSaveBatch(loListObject)
            ' A fresh clone of the bound list is taken after the save event, separate from the
            ' copy given to the service.
            loListObject = R_Common.R_Utility.Clone(CType(DataSource, BindingSource).DataSource)
            RaiseEvent R_AfterSaveBatch(loListObject, Rows)
        End If
    End Sub
    ''' <summary>
    ''' Returns the grid to normal mode and re-arms the first-add and first-edit flags.
    ''' </summary>
    Private Sub _CleanUp()
        _eGridMode = R_eGridMode.Normal
        _lFirstAdd = True
        _lFirstEdit = True
        If _ConductorGrid IsNot Nothing Then
            _ConductorGrid.R_NotifyAll(R_eGridStatus.Normal)
        End If
    End Sub

    ''' <summary>
    ''' Restores the current row in place by copying each public property, matched by name, from the
    ''' snapshot taken before editing. The snapshot type must expose every property of the row type.
    ''' </summary>
    Private Sub _RollBackEdit()
        Dim loType As Type = _oBSOriginalBeforeEdit.GetType
        Dim lcPropertiesName As String = ""
        Dim loValue As Object

        'ambil data dari grid
        Dim loRowObject As Object
        loRowObject = (DataSource.Current)
        Dim loCurrentType As Type = loRowObject.GetType
        Dim loProperties As PropertyInfo() = loCurrentType.GetProperties

        For Each loProp As PropertyInfo In loProperties
            lcPropertiesName = loProp.Name.Trim

            loValue = loType.GetProperty(lcPropertiesName).GetValue(_oBSOriginalBeforeEdit, Nothing)
            loProp.SetValue(loRowObject, loValue, Nothing)

        Next

    End Sub

    Private Sub _SetAddGUID()
        _cAutoIncrementKeyGUID = ""
        If _lAutoIncrement Then
            ' Format "N" gives 32 hex digits without hyphens; the key stays empty when
            ' auto-increment is off.
            _cAutoIncrementKeyGUID = System.Guid.NewGuid().ToString("N")
        End If
    End Sub

    ''' <summary>
    ''' Starts editing the cell in the current row that belongs to the current column.
    ''' </summary>
    Friend Sub _BeginEdit()
        CurrentRow.Cells.Item(CType(CurrentCell, GridCellElement).ColumnInfo.Name).BeginEdit()
    End Sub

    ''' <summary>
    ''' Exceptions are swallowed, so a failure leaves the panel as it was.
    ''' </summary>
    Friend Sub _RefreshPagingElement(ByVal plVisible As Boolean)
        Try
            If _PanelElement IsNot Nothing Then
                _PanelElement.Label.Visibility = CInt(IIf(_ShowStatusBar, ElementVisibility.Visible, ElementVisibility.Collapsed))
                _PanelElement.ProgressBar.Visibility = CInt(IIf(_ShowProgressBar, ElementVisibility.Visible, ElementVisibility.Collapsed))
                _PanelElement.Button.Visibility = CInt(IIf(_ShowRefreshButton, ElementVisibility.Visible, ElementVisibility.Collapsed))
            End If
            ' For example, with the status bar off, the refresh button on and plVisible True, the
            ' status bar is set and the panel shown.
            If _ShowStatusBar Or _ShowRefreshButton Then
                SetStatusBar()
                GridViewElement.PagingPanelElement.Visibility = CInt(IIf(plVisible, ElementVisibility.Visible, ElementVisibility.Collapsed))
            Else
                GridViewElement.PagingPanelElement.Visibility = ElementVisibility.Collapsed
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "Event Pop Up Grid"
    ''' <summary>
    ''' Mirrors the lookup routine but raises R_Before_Open_PopUpForm and uses the PopUpGrid model.
    ''' </summary>
    Friend Sub R_OnBeforeOpenPopUpForm()
        Dim loForm As R_FormBase = Nothing
        Dim loMasterData As Object = Nothing

        RaiseEvent R_Before_Open_PopUpForm(_oEditorRequiredSender, _oEditorRequiredEventArguments, loForm, loMasterData)

        Dim loService As GridViewEditManager = TryCast(_oEditorRequiredSender, GridViewEditManager)

        If loForm IsNot Nothing Then
            loForm.Owner = Me.FindForm
            loForm.StartPosition = FormStartPosition.CenterScreen

            'tampilkan judul sesuai dengan column
            If (loService.GridViewElement.CurrentColumn).GetType.Equals(GetType(R_FrontEnd.R_GridViewPopUpColumn)) Then
                If Not String.IsNullOrEmpty(CType(loService.GridViewElement.CurrentColumn, R_GridViewPopUpColumn).R_Title) Then
                    loForm.Text = CType(loService.GridViewElement.CurrentColumn, R_GridViewPopUpColumn).R_Title
                End If
            End If

            CType(loForm, R_IFormBase)._InitFromMaster(loMasterData, R_eFormModel.PopUpGrid, Nothing, Me)

            Me.FindForm().Enabled = False
            loForm.Show()
        End If
    End Sub

    ''' <summary>
    ''' Passes the pop-up's DialogResult on to handlers, re-enables the host and reopens the cell
    ''' editor.
    ''' </summary>
    Friend Sub R_OnReturn_PopUp(ByVal poPopUpResult As System.Windows.Forms.DialogResult, ByVal poReturnObject As Object)
        Me.FindForm().Enabled = True
        RaiseEvent R_Return_PopUp(_oEditorRequiredSender, _oEditorRequiredEventArguments, poPopUpResult, poReturnObject)
        _BeginEdit()
    End Sub

#End Region
    ''' <summary>
    ''' The row type is taken from the first property descriptor's component type; it is Nothing
    ''' when the list exposes no properties.
    ''' </summary>
    Private Function _getBindingSourceType(ByVal poBindingSource As BindingSource) As Type
        Dim loITypedList As ITypedList = CType(poBindingSource, ITypedList)
        Dim loPDC As PropertyDescriptorCollection = loITypedList.GetItemProperties(CType(Nothing, PropertyDescriptor()))
        If loPDC Is Nothing OrElse loPDC.Count = 0 Then
            Return Nothing
        Else
            Return loPDC(0).ComponentType.UnderlyingSystemType
        End If
    End Function

    ''' <summary>
    ''' Returns True when the two objects have different type names or any property other than
    ''' ExtensionData differs. It returns False if either argument is Nothing. Errors are collected
    ''' and rethrown.
    ''' </summary>
    Private Function _CheckOldAndNewEntity(ByVal poOldData As Object, ByVal poNewData As Object) As Boolean
        Dim loEx As New R_Exception
        Dim llRtn As Boolean = False
        Try
            If poOldData IsNot Nothing Then
                If poNewData IsNot Nothing Then

                    ' 1. cek apakah type sama, kalau tidak berarti langsung update true
                    Dim lcOldClassName As String = poOldData.GetType.ToString
                    Dim loNewClassName As String = poNewData.GetType.ToString
                    If lcOldClassName.Equals(loNewClassName) Then
                        Dim loProperties As PropertyInfo() = poOldData.GetType().GetProperties()
                        For Each loProperty As PropertyInfo In loProperties
                            If loProperty.Name <> "ExtensionData" Then
                                Dim loOldValue As Object = Nothing
                                Dim loNewValue As Object = Nothing
                                loOldValue = loProperty.GetValue(poOldData, Nothing)
                                loNewValue = loProperty.GetValue(poNewData, Nothing)
                                ' A late-bound comparison; under Option Compare Text, strings that
                                ' differ only in case count as equal.
                                If loOldValue <> loNewValue Then
                                    '2 cek value
                                    llRtn = True
                                    Exit For
                                End If
                            End If
                        Next
                    Else
                        llRtn = True
                    End If
                End If
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
        Return llRtn
    End Function

    ''' <summary>
    ''' For a form assembly named Sales, it loads type "SalesResources.Resources_Dummy_Class,
    ''' SalesResources" and base name "SalesResources.SalesResources_msgrsc".
    ''' </summary>
    Private Function _GetResources(ByVal pcResourceId As String) As String
        Dim loException As New R_Exception
        Dim lcResult As String = Nothing

        Dim lcResourceName As String
        Dim loResourceDummy As Type
        Dim lcResourceKey As String
        Dim loCultureInfo As CultureInfo = Nothing
        Dim loResourceManager As ResourceManager = Nothing

        Try
            lcResourceName = FindForm.GetType.Assembly.GetName.Name.Trim() & "Resources"

            loResourceDummy = Type.GetType(lcResourceName & ".Resources_Dummy_Class, " & lcResourceName)
            ' Without the resource assembly, the id itself is returned as the text.
            If loResourceDummy Is Nothing Then Return pcResourceId

            lcResourceKey = lcResourceName & "_msgrsc"

            loCultureInfo = Threading.Thread.CurrentThread.CurrentUICulture

            loResourceManager = New ResourceManager(lcResourceName & "." & lcResourceKey, loResourceDummy.Assembly)

            loResourceManager.IgnoreCase = True
            ' The lookup uses the trimmed id, ignores case and uses the current UI culture; an
            ' absent key gives Nothing.
            lcResult = loResourceManager.GetString(pcResourceId.Trim(), loCultureInfo)
        Catch ex As System.Resources.MissingManifestResourceException
            ' A missing resource file returns Nothing without showing an error.
            Exit Try
        Catch ex As Exception
            loException.Add(ex)
        End Try

        If loException.Haserror Then
            _oForm.R_DisplayException(loException)
        End If
        Return lcResult
    End Function

#End Region

End Class
