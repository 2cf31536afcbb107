''' <summary>
''' Form kinds, implicitly numbered from Detail = 0 to Email = 17.
''' </summary>
Public Enum R_eFormModel
    Detail
    Find
    LookUp
    MainForm
    Print
    RunForm
    RunProg
    LookUpGrid
    Predefine
    View
    Pivot
    MailMerge
    Inquiry
    PopUp
    Menu
    Login
    PopUpGrid
    Email
End Enum
