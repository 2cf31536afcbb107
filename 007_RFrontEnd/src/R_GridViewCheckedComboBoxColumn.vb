Imports Telerik.WinControls.UI
''' <summary>
''' Combobox column in R_GridEx supporting multiple select
''' </summary>
Public Class R_GridViewCheckedComboBoxColumn
    Inherits GridViewComboBoxColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    ''' <summary>
    ''' Set Grid use Lookup Value or Not
    ''' </summary>
    Public UseGetLookupValue As Boolean = False

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
#End Region

    ''' <summary>
    ''' Both R_EnableADD and R_EnableEDIT start False.
    ''' </summary>
    Private _ADD As Boolean = False
    <ComponentModel.DefaultValue(False)>
    <ComponentModel.Category("Sollania FrontEnd Library")>
    Public Property R_EnableADD() As Boolean Implements R_IEnableGridViewColumn.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal value As Boolean)
            _ADD = value
        End Set
    End Property

    Private _EDIT As Boolean = False
    <ComponentModel.DefaultValue(False)>
    <ComponentModel.Category("Sollania FrontEnd Library")>
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableGridViewColumn.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(ByVal value As Boolean)
            _EDIT = value
        End Set
    End Property

    Private _ResourceId As String
    ''' <summary>
    ''' Set Resource Id for this coontorl
    ''' </summary>
    <System.ComponentModel.Category("Sollania Resource Language")>
    <System.ComponentModel.Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId() As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(ByVal value As String)
            _ResourceId = value
        End Set
    End Property

    ''' <summary>
    ''' Get the string value of data type for RadGridView
    ''' </summary>
    Public Overrides Property DataType() As Type
        Get
            ' The reported data type follows UseGetLookupValue: a single String when it is
            ' True, or a String array (one entry per checked item) when it is False. The
            ' setter discards any assigned type, so only UseGetLookupValue decides.
            If UseGetLookupValue = True Then
                Return GetType(String)
            Else
                Return GetType(String())
            End If
        End Get
        Set(ByVal value As Type)
        End Set
    End Property

    Public Overrides Function GetDefaultEditorType() As System.Type
        ' Cells of this column are edited with R_GridViewCheckedComboBoxEditor rather than the
        ' base combo editor.
        Return GetType(R_GridViewCheckedComboBoxEditor)
    End Function

    ''' <summary>
    ''' Make this combobox is using checkboxes to indicate the CHECKED and UNCHECKED enum values. 
    ''' </summary>
    Public Overrides Function GetCellType(ByVal row As GridViewRowInfo) As Type
        ' Only data rows and the new row get the checked combo cell. Header, filter and other
        ' row types fall back to the base cell type.
        If TypeOf row Is GridViewDataRowInfo OrElse TypeOf row Is GridViewNewRowInfo Then
            Return GetType(R_GridViewCheckedComboBoxCellElement)
        End If

        Return MyBase.GetCellType(row)
    End Function
End Class
