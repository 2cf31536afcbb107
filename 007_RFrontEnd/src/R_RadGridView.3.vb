Imports System.Linq.Expressions
Imports R_Common
Imports Telerik.WinControls
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.ColumnChooser
Imports Telerik.WinControls.UI.Localization

Partial Public Class R_RadGridView
    Inherits Telerik.WinControls.UI.RadGridView
    Implements R_IFontType

#Region "Event"

#End Region

End Class
