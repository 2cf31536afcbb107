' Ties an item to its parent R_FormBase, a resource id and a size.
Imports Telerik.WinControls.UI

Friend Interface R_IRadItem
    Sub R_SetFormParent(ByVal poFormParent As R_FormBase)
    ReadOnly Property R_FormParent As R_FormBase
    Sub R_SetResourcesId()
    Sub R_SetSizeItem(ByVal poSize As Size)
End Interface
