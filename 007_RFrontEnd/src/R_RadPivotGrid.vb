''' <summary>
''' Pivot grid reporting the base RadPivotGrid type name as its theme class and ignoring
''' assignments, so base-grid themes apply.
''' </summary>
<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadPivotGrid))> _
Public Class R_RadPivotGrid
    Inherits Telerik.WinControls.UI.RadPivotGrid

    Public Overrides Property ThemeClassName As String
        Get
            Return GetType(Telerik.WinControls.UI.RadPivotGrid).FullName
        End Get
        Set(value As String)
        End Set
    End Property
End Class
