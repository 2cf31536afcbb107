' placeholder
Namespace Telerik.WinControls.UI
End Namespace
