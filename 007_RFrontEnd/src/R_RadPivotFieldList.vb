''' <summary>
''' Pivot field list subclass adding no behavior, shown with the base control's toolbox icon.
''' </summary>
<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadPivotFieldList))> _
Public Class R_RadPivotFieldList
    Inherits Telerik.WinControls.UI.RadPivotFieldList

End Class
