''' <summary>
''' Selects which dialog to show: open file, folder browse, save file, or font.
''' </summary>
Public Enum R_eBrowseDialogType
    OpenFileDialog
    FolderBrowseDialog
    SaveFileDialog
    FontDialog
End Enum
