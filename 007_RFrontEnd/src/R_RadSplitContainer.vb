' Subclasses the Telerik split container unchanged, reusing its toolbox bitmap.
Imports Telerik.WinControls.UI
Imports System.Drawing

<ToolboxBitmap(GetType(RadSplitContainer))>
Public Class R_RadSplitContainer
    Inherits RadSplitContainer

End Class
