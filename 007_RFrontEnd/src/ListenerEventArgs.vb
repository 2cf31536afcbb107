Imports Telerik.WinControls.UI
Imports System.Windows.Forms
Imports Telerik.WinControls.Data

''' <summary>
''' A handler sets R_Cancel to reject the check box change. The parameterless constructor leaves
''' R_CurrentCell as Nothing.
''' </summary>
Public Class R_CheckBoxValueChangingEventArgs
    Inherits EventArgs

#Region "Constructor"
    Public Sub New()
        R_CheckBoxState = False
        R_Cancel = False
    End Sub

    Public Sub New(ByVal plCheckBoxState As Boolean, ByVal plCancel As Boolean, ByVal poCurrentCell As GridViewCellInfo)
        R_CheckBoxState = plCheckBoxState
        R_Cancel = plCancel
        R_CurrentCell = poCurrentCell
    End Sub

#End Region

#Region "Properties"


    ''' <summary>
    ''' Get/Set R_CheckBoxState of the Control value
    ''' </summary>
    Public Property R_CheckBoxState As Boolean


    ''' <summary>
    ''' Get/Set R_Cancel of the Control value
    ''' </summary>
    Public Property R_Cancel As Boolean

    ''' <summary>
    ''' Get/Set R_CurrentCell of the Control value
    ''' </summary>
    Public Property R_CurrentCell As GridViewCellInfo

#End Region

    Public Overrides Function ToString() As String
        ' Gives "True" or "False".
        Return R_CheckBoxState.ToString
    End Function
End Class

''' <summary>
''' Column name and index are fixed at construction and default to "" and 0. Only R_DataType can be
''' changed later.
''' </summary>
Public Class R_ExcelPivotCellExportingArgs
    Inherits EventArgs

#Region "Properties"
    ''' <summary>
    ''' Get R_ColumnIndex of the Control value
    ''' </summary>
    ''' 
    Private _ColumnIndex As Integer = 0
    Public ReadOnly Property R_ColumnIndex() As Integer
        Get
            Return _ColumnIndex
        End Get
    End Property

    ''' <summary>
    ''' Get R_ColumnName of the Control value
    ''' </summary>
    ''' 
    Private _ColumnName As String = ""
    Public ReadOnly Property R_ColumnName() As String
        Get
            Return _ColumnName
        End Get
    End Property


    ''' <summary>
    ''' Get/Set R_DataType of the Control value
    ''' </summary>
    Public Property R_DataType As R_ePivotDataType

#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The parameters are ByRef but only read, so the caller's variables never change.
    ''' </summary>
    Public Sub New(ByRef pcColumnName As String, ByRef piColumnIndex As Integer, ByRef peDataType As R_ePivotDataType)
        _ColumnName = pcColumnName
        _ColumnIndex = piColumnIndex
        Me.R_DataType = peDataType
    End Sub

End Class

''' <summary>
''' Copies the values out of a Windows Forms KeyEventArgs. Setting R_IsHandled here does not change
''' Handled on the original arguments.
''' </summary>
Public Class R_KeyEventArgs
    Inherits EventArgs

#Region "Constructor"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Friend, so only this assembly can build the object from key arguments.
    ''' </summary>
    Friend Sub New(ByVal poKeyEventArgs As KeyEventArgs)
        R_IsHandled = poKeyEventArgs.Handled
        R_KeyCode = poKeyEventArgs.KeyCode
        R_KeyValue = poKeyEventArgs.KeyValue
        R_Modifiers = poKeyEventArgs.Modifiers
    End Sub
#End Region


#Region "Properties"

    ''' <summary>
    ''' Get/Set R_KeyCode of the Control value
    ''' </summary>
    Public Property R_KeyCode As Keys

    ''' <summary>
    ''' Get/Set R_KeyValue of the Control value
    ''' </summary>
    Public Property R_KeyValue As Integer

    ''' <summary>
    ''' Get/Set R_IsHandled of the Control value
    ''' </summary>
    Public Property R_IsHandled As Boolean

    ''' <summary>
    ''' Get/Set R_Modifiers of the Control value
    ''' </summary>
    Public Property R_Modifiers As Keys

#End Region

    Public Overrides Function ToString() As String
        ' Gives the key name, for example "Enter".
        Return R_KeyCode.ToString
    End Function
End Class

''' <summary>
''' Only this assembly can fill the three rows through the constructor. Other code must use the
''' parameterless form and set the properties.
''' </summary>
Public Class R_PreviewMoverEventArgs
    Inherits EventArgs

#Region "Constructor"
    Public Sub New()
    End Sub

    Friend Sub New(ByVal poCurrentData As GridViewDataRowInfo, ByVal poAboveData As GridViewDataRowInfo, ByVal poBelowData As GridViewDataRowInfo)
        R_CurrentData = poCurrentData
        R_AboveData = poAboveData
        R_BelowData = poBelowData
    End Sub
#End Region


#Region "Properties"

    ''' <summary>
    ''' Get/Set R_CurrentData of the Control value
    ''' </summary>
    Public Property R_CurrentData As GridViewDataRowInfo

    ''' <summary>
    ''' Get/Set R_AboveData of the Control value
    ''' </summary>
    Public Property R_AboveData As GridViewDataRowInfo

    ''' <summary>
    ''' Get/Set R_BelowData of the Control value
    ''' </summary>
    Public Property R_BelowData As GridViewDataRowInfo

#End Region

    Public Overrides Function ToString() As String
        Return String.Empty
    End Function
End Class

''' <summary>
''' Controls are fixed at construction. Rows, indices and R_Cancel can be set by handlers. Indices
''' default to 0, which is also the first row, so an unset index looks the same as row 0.
''' </summary>
Public Class R_SwapItemEventArgs
    Inherits EventArgs

#Region "Properties"

    Private _TargetControl As Object
    ''' <summary>
    ''' Get R_TargetControl of the Control value
    ''' </summary>
    Public ReadOnly Property R_TargetControl() As Object
        Get
            Return _TargetControl
        End Get
    End Property

    Private _SourceControl As Object
    ''' <summary>
    ''' Get R_SourceControl of the Control value
    ''' </summary>
    Public ReadOnly Property R_SourceControl() As Object
        Get
            Return _SourceControl
        End Get
    End Property

    ''' <summary>
    ''' Get/Set R_SelectedRow of the Control value
    ''' </summary>
    Public Property R_SelectedRow() As Object

    ''' <summary>
    ''' Get/Set R_TargetRow of the Control value
    ''' </summary>
    Public Property R_TargetRow() As Object

    ''' <summary>
    ''' Get/Set R_SourceIndex of the Control value
    ''' </summary>
    Public Property R_SourceIndex() As Integer

    ''' <summary>
    ''' Get/Set R_TargetIndex of the Control value
    ''' </summary>
    Public Property R_TargetIndex() As Integer

    ''' <summary>
    ''' Get/Set R_Cancel of the Control value
    ''' </summary>
    Public Property R_Cancel() As Boolean

#End Region

#Region "Constructor"
    Public Sub New()

    End Sub
    Public Sub New(ByVal poTargetControl As Object, ByVal poSourceControl As Object)
        _TargetControl = poTargetControl
        _SourceControl = poSourceControl
    End Sub
#End Region

    Public Overrides Function ToString() As String
        ' Always returns an empty string.
        Return (String.Empty)
    End Function
End Class
