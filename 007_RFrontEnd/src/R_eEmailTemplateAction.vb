''' <summary>
''' Template action: view, edit or new; [New] escapes the reserved word.
''' </summary>
Public Enum R_eEmailTemplateAction
    View
    Edit
    [New]
End Enum
