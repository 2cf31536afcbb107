' A button that, when clicked, asks handlers for approval, raises events to collect pivot
' parameters and a generic list of data, and turns that list into a DataTable. The table's column
' captions come from a resource assembly when one is found. The table is then shown in a modal,
' maximized pivot form owned by the button's form. Errors from any step are gathered in an
' R_Exception and displayed through the owning R_FormBase. Text comparison mode makes string tests
' here, such as the "ExtensionData" checks, case-insensitive.
Option Compare Text
Imports R_Common
Imports System.ComponentModel
Imports System.Linq
Imports System.Resources
Imports System.Windows.Forms
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports System.Threading
Public Class R_PivotButton
    Inherits R_RadButton

    ''' <summary>
    ''' Defaults to True, so an empty data list still opens the pivot form with column headers only.
    ''' </summary>
    Private _lShowReportWithNoData As Boolean = True
    ''' <summary>
    ''' Used as the exception text when the data is empty and R_ShowPivotWithNoData is False; a
    ''' blank value falls back to the EFC006 class error.
    ''' </summary>
    Private _cNodataMessage As String = "No data to display"

    Sub New()
        MyBase.New()

        'This call is required by the Winform Component Designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Properties Area"
    <Bindable(False), Browsable(True), DefaultValue(True), Category("Sollania FrontEnd Library"), Description("Set this to True if you want to see the report even when data count is 0")>
    Public Property R_ShowPivotWithNoData As Boolean
        Get
            Return _lShowReportWithNoData
        End Get
        Set(value As Boolean)
            _lShowReportWithNoData = value
        End Set
    End Property

    <Bindable(False), Browsable(True), DefaultValue("No data to display"), Category("Sollania FrontEnd Library"), Description("This message will appear if R_ShowReportWithNoData = false and report data count = 0")>
    Public Property R_NoDataMessage As String
        Get
            Return _cNodataMessage
        End Get
        Set(value As String)
            _cNodataMessage = value
        End Set
    End Property

#End Region

#Region "Events Area"
    ''' <summary>
    ''' A handler stops the click by setting plCancel to True or by adding errors to poErrorList;
    ''' both happen before parameters or data are requested.
    ''' </summary>
    Public Event R_Prepare(ByRef plCancel As Boolean, ByVal poErrorList As R_Exception)

    ''' <summary>
    ''' Method to connect onvalue method to the event
    ''' </summary>
    Public Event R_GetParameter(ByRef poParameter As R_PivotFormPar)

    ''' <summary>
    ''' Method to connect ondata method to the event
    ''' </summary>
    Public Event R_GetData(ByRef poData As Object)

    ''' <summary>
    ''' Event that will be fired after open form
    ''' </summary>
    Public Event R_After_Open_Form()

    ''' <summary>
    ''' Event before preparaing Excel Pivot export and requeir additional formatting like MERGE or doing some cell selcting and freezing
    ''' </summary>
    Public Event R_PivotExcelCellFormatting(sender As Object, ByRef e As R_ExcelPivotCellExportingArgs)

#End Region

#Region "Method Area"
    ''' <summary>
    ''' The steps run in order: approval through _Prepare, then parameters and data, then table
    ''' conversion, then the dialog. Any exception is collected and shown after the form is
    ''' disposed.
    ''' </summary>
    Private Sub R_PivotButton_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim loEx As New R_Exception()
        Dim loParPivot As R_PivotFormPar = Nothing
        Dim loData As Object = Nothing
        Dim loDatatable As New DataTable()
        Dim loPivotForm As R_PivotForm = Nothing

        Try
            If Not _Prepare() Then
                Exit Sub
            End If


            ' loData is used late-bound: it must expose Count and be enumerable, and its type must
            ' have a generic argument, because R_Createtable reads its element type from
            ' GetGenericArguments()(0).
            _GetDataAndParameterForPivot(loParPivot, loData)

            ' For example, Count 0 with R_ShowPivotWithNoData True still opens the form, while
            ' Count 0 with False goes to the no-data exception branch.
            If (loData.Count > 0 OrElse _lShowReportWithNoData) Then
                'change to datatable
                loDatatable = R_Createtable(loData)

                loPivotForm = New R_PivotForm
                If (loPivotForm IsNot Nothing) Then
                    CType(loPivotForm, Form).Owner = Me.FindForm()
                    CType(loPivotForm, Form).StartPosition = FormStartPosition.CenterScreen
                    loPivotForm.fSetDataToPivot(loDatatable)
                    loPivotForm.R_OwnerForm = CType(FindForm(), R_FormBase)
                    ' Passes the handler-supplied parameters and the Pivot form model, with this
                    ' button as the calling control.
                    CType(loPivotForm, R_IFormBase)._InitFromMaster(loParPivot, R_eFormModel.Pivot, Me, Nothing)

                    CType(loPivotForm, Form).WindowState = FormWindowState.Maximized

                    ' ShowDialog blocks until the user closes the form, so R_After_Open_Form fires
                    ' after closing and before the Finally block disposes the form.
                    CType(loPivotForm, Form).ShowDialog()
                    RaiseEvent R_After_Open_Form()
                End If

            Else
                If (Not String.IsNullOrWhiteSpace(_cNodataMessage)) Then ' no data but message defined
                    ' The Catch below captures this exception, so the message is displayed on the
                    ' owning form instead of propagating.
                    Throw New Exception(_cNodataMessage)
                Else
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC006", "", "", "").ErrDescp) ' no data no message
                End If
            End If
        Catch ex As Exception
            loEx.Add(ex) ' if no data then throw exception
        Finally
            If (loPivotForm IsNot Nothing) Then
                loPivotForm.Dispose()
                loPivotForm = Nothing
            End If
        End Try

        If loEx.Haserror Then
            ' The owning form must be an R_FormBase, or this cast fails.
            CType(Me.FindForm(), R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Parameters are requested before data. Both arguments are ByRef, so handlers replace the
    ''' caller's variables directly.
    ''' </summary>
    Private Sub _GetDataAndParameterForPivot(ByRef poParameter As R_PivotFormPar, ByRef poData As Object)
        RaiseEvent R_GetParameter(poParameter)

        RaiseEvent R_GetData(poData)
    End Sub

    ''' <summary>
    ''' Maps each property name of the list's element type to a display caption. For a form in
    ''' namespace Sales, it looks for Sales.Resources_Dummy_Class in assembly SalesResources and
    ''' reads resource base SalesResources.SalesResources_msgrsc. If that type is not found, every
    ''' name maps to itself.
    ''' </summary>
    Private Function GetMapping(poData As Object) As Dictionary(Of String, String)
        Dim loReturn As New Dictionary(Of String, String)
        Dim loTypeList As Type = poData.[GetType]()
        Dim loT As Type = loTypeList.GetGenericArguments()(0)
        Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(loT)

        Dim loEx As New R_Exception()
        Try

            Dim loEntityName As String = Me.FindForm.GetType.Namespace.Trim + "Resources"
            Dim loType As Type = Type.[GetType](loEntityName & ".Resources_Dummy_Class" & ", " & loEntityName)
            If loType Is Nothing Then
                For Each loProperty As PropertyDescriptor In props
                    If loProperty.Name <> "ExtensionData" Then
                        ' Property names of one type are distinct, so Add does not hit duplicate
                        ' keys here.
                        loReturn.Add(loProperty.Name.Trim, loProperty.Name.Trim)
                    End If
                Next
            Else
                Dim loManager As ResourceManager
                Dim loResourceName As String = loEntityName & "_msgrsc"

                ' GET THE CURRENT THREAD CULTURE INFO 
                Dim loCI As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentUICulture

                '-- call the ResourceManager constructor 
                loManager = New ResourceManager(loEntityName & "." & loResourceName, loType.Assembly)
                loManager.IgnoreCase = True

                For Each loProperty As PropertyDescriptor In props
                    If loProperty.Name <> "ExtensionData" Then
                        ' Looks up the caption for the current UI culture, ignoring key case; a
                        ' missing or empty entry keeps the raw property name.
                        Dim loVal As String = loManager.GetString(loProperty.Name.Trim(), loCI)
                        If String.IsNullOrEmpty(loVal) Then
                            loVal = loProperty.Name
                        End If

                        loReturn.Add(loProperty.Name.Trim, loVal)
                    End If
                Next
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        ' Rethrows the collected errors, so a resource failure reaches the click handler's Catch
        ' and is displayed there.
        loEx.ThrowExceptionIfErrors()
        Return loReturn
    End Function

    ''' <summary>
    ''' Builds one column per property, excluding ExtensionData, and one row per item, using
    ''' captions from GetMapping as column names.
    ''' </summary>
    Private Function R_Createtable(poData As Object) As System.Data.DataTable
        Dim loTypeList As Type = poData.[GetType]()
        Dim loT As Type = loTypeList.GetGenericArguments()(0)
        Dim loTabel As New DataTable(loT.Name)

        Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(loT)
        Dim lcValue As String
        Dim loMapping As Dictionary(Of String, String) = GetMapping(poData)
        ' On an empty list, columns are created and the row's cells are set, but dr is never added
        ' to the table, so the result has a schema and zero rows.
        If poData.Count = 0 Then
            Dim dr As DataRow = loTabel.NewRow()
            For Each [property] As PropertyDescriptor In props
                lcValue = ""

                If [property].Name <> "ExtensionData" Then
                    Dim dataViewProperty As String = [property].Name.Trim
                    If (loMapping IsNot Nothing) Then
                        ' Scans the whole mapping with a case-insensitive key match; if nothing
                        ' matches or the caption is empty, the property name is used.
                        lcValue = loMapping.Where(Function(x) x.Key.Trim.Equals(dataViewProperty, StringComparison.InvariantCultureIgnoreCase)) _
                                                .Select(Function(x) x.Value) _
                                                .FirstOrDefault()

                    End If
                    If String.IsNullOrEmpty(lcValue) Then
                        lcValue = [property].Name
                    End If
                    ' If two properties map to the same caption, they share one column, and the
                    ' later property's value overwrites the earlier one in each row.
                    If loTabel.Columns(lcValue) Is Nothing Then
                        ' DataTable columns take the underlying type of Nullable properties, so an
                        ' Integer? property becomes an Integer column, and missing values are
                        ' stored as DBNull.
                        loTabel.Columns.Add(lcValue, If(IsNullableType([property].PropertyType), Nullable.GetUnderlyingType([property].PropertyType), [property].PropertyType))
                    End If

                    dr(lcValue) = DBNull.Value
                End If
            Next
        Else

            For Each value As Object In poData
                Dim rw As DataRow = loTabel.NewRow()
                For Each [property] As PropertyDescriptor In props
                    lcValue = ""

                    If [property].Name <> "ExtensionData" Then
                        Dim dataViewProperty As String = [property].Name.Trim
                        If (loMapping IsNot Nothing) Then
                            lcValue = loMapping.Where(Function(x) x.Key.Trim.Equals(dataViewProperty, StringComparison.InvariantCultureIgnoreCase)) _
                                                    .Select(Function(x) x.Value) _
                                                    .FirstOrDefault()

                        End If
                        If String.IsNullOrEmpty(lcValue) Then
                            lcValue = [property].Name
                        End If

                        If loTabel.Columns(lcValue) Is Nothing Then
                            loTabel.Columns.Add(lcValue, If(IsNullableType([property].PropertyType), Nullable.GetUnderlyingType([property].PropertyType), [property].PropertyType))
                        End If

                        ' A Nothing value becomes DBNull.Value, which the DataRow needs instead of
                        ' Nothing.
                        If [property].GetValue(value) Is Nothing Then
                            rw(lcValue) = DBNull.Value
                        Else
                            If IsNullableType([property].PropertyType) Then
                                ' Converts a nullable value to its underlying type, for example
                                ' Integer? 5 to Integer 5, so it matches the column type.
                                rw(lcValue) = Convert.ChangeType([property].GetValue(value), Nullable.GetUnderlyingType([property].PropertyType))
                            Else
                                rw(lcValue) = [property].GetValue(value)
                            End If
                        End If
                    End If
                Next
                loTabel.Rows.Add(rw)
            Next
        End If
        ' Marks added rows as Unchanged, so the pivot form receives data with no pending row
        ' states.
        If loTabel.Rows.Count > 0 Then
            loTabel.AcceptChanges()
        End If
        Return loTabel
    End Function

    ''' <summary>
    ''' Returns True for Nullable(Of Date) and False for Date or String.
    ''' </summary>
    Private Function IsNullableType(ByVal myType As Type) As Boolean
        Return myType.IsGenericType AndAlso myType.GetGenericTypeDefinition() Is GetType(Nullable(Of))
    End Function

    ''' <summary>
    ''' Returns False quietly when a handler only cancels. When loEx reports errors,
    ''' ThrowExceptionIfErrors throws, and the click handler displays the errors.
    ''' </summary>
    Private Function _Prepare() As Boolean
        Dim llRtn As Boolean = True
        Dim loEx As New R_Exception
        Dim lcancel As Boolean = False

        Try
            RaiseEvent R_Prepare(lcancel, loEx)
            If lcancel OrElse loEx.ErrorList.Count > 0 Then
                llRtn = False
            End If
        Catch ex As Exception
            llRtn = False
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            loEx.ThrowExceptionIfErrors()
        End If

        Return llRtn
    End Function
#End Region

    ''' <summary>
    ''' Friend scope lets other code in the same assembly, such as the pivot form, relay Excel
    ''' export formatting to this button's handlers. Exceptions thrown by handlers are shown on the
    ''' button's form and are not passed back to the caller.
    ''' </summary>
    Friend Sub OnPivotExcelCellFormatting(ByVal sender As Object, ByRef e As R_ExcelPivotCellExportingArgs)
        Dim loEx As New R_Exception()
        Try
            RaiseEvent R_PivotExcelCellFormatting(sender, e)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            CType(Me.FindForm(), R_FormBase).R_DisplayException(loEx)
        End If
    End Sub
End Class
