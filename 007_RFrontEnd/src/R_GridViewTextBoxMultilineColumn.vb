Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

''' <summary>
''' Grid text column whose data cells render through R_GridViewTextBoxMultilineEditor, a scrollable
''' wrapped text element, instead of the stock text cell.
''' </summary>
Public Class R_GridViewTextBoxMultilineColumn
    Inherits GridViewTextBoxColumn
    Implements R_IResourceLanguage, R_IUserDefineType, R_IEnableGridViewColumn

#Region "Public"
    ''' <summary>
    ''' Get or Set Resource Id, that will used to get resource of language from resource file.
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Sollania Resource Language"), Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(value As String)
            _ResourceId = value
        End Set
    End Property
    ''' <summary>
    ''' User define type that will be used in current control, that will set maximum length of current control.
    ''' </summary>
    ''' <remarks></remarks>
    <Obsolete("Not used")>
    <Category("Sollania UserDefineType")>
    <TypeConverter(GetType(R_UserDefineTypeConverter))>
    <Description("User define type that will be used in current control, that will set maximum length of current control.")>
    <Browsable(False)>
    Public Property R_UDT As String Implements R_IUserDefineType.R_UDT
        Get
            Return _UDT
        End Get
        Set(value As String)
            _UDT = value
            ' An empty or null type is only stored. Max length is applied only when a type name is
            ' given.
            If Not String.IsNullOrEmpty(_UDT) Then
                R_RadGridViewDataColumnExt.setMaxLengthUDTBase(Me, Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Penambahan Custom Property untuk R_RadGridView
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableADD As Boolean Implements R_IEnableGridViewColumn.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            _ADD = value
        End Set
    End Property
    ''' <summary>
    ''' Penambahan Custom Property untuk R_RadGridView
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableEDIT As Boolean Implements R_IEnableGridViewColumn.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)
            _EDIT = value
        End Set
    End Property

    ''' <summary>
    ''' Set True jika hendak tampil tooltip
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    <Description("Set true if want to display tooltip.")>
    <Browsable(True)>
    Public Property R_WithToolTip As Boolean
        Get
            Return _WithToolTip
        End Get
        Set(value As Boolean)
            _WithToolTip = value
        End Set
    End Property

#End Region

#Region "Private"
    Private _ResourceId As String
    Private _UDT As String
    ''' <summary>
    ''' These defaults must stay equal to the DefaultValue(False) attributes, or the designer treats
    ''' False as changed and serializes it.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _WithToolTip As Boolean = False
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Columns start read-only with wrapping on, so editing must be enabled by clearing ReadOnly
    ''' explicitly.
    ''' </summary>
    Public Sub New()
        Me.ReadOnly = True
        Me.WrapText = True
    End Sub
#End Region

#Region "Override"
    Public Overrides Function GetCellType(ByVal row As GridViewRowInfo) As System.Type
        ' Only data rows get the multiline cell. Every other row kind keeps the base cell type.
        If TypeOf row Is GridViewDataRowInfo Then
            Return GetType(R_GridViewTextBoxMultilineEditor)
        Else
            Return MyBase.GetCellType(row)
        End If
    End Function
#End Region

End Class
