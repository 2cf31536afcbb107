''' <summary>
''' Contract of setters, one per setting: UI, menu and report cultures, number and date formats,
''' encryption and report keys, temporary path, rounding places and method, chunk size, license mode
''' and number, and user, company, program and application identity. Get_LoginValidation takes the
''' security policy parameter together with company, user and password, while Set_SecurityParameter
''' takes only the policy. Set_ComputerId has no arguments, so any value it stores must come from
''' the implementer itself. Set_MenuProgramAccessDTOList accepts an untyped Object, which leaves the
''' expected type to the implementer.
''' </summary>
Public Interface R_IGlobalVarInitiator
    Sub Set_CultureUI(ByVal peCulture As R_Common.eCulture)
    Sub Set_CultureFormat(poNumberFormat As System.Globalization.NumberFormatInfo, poDateTimeFormat As System.Globalization.DateTimeFormatInfo)
    Sub Set_EncryptKey(ByVal pcEncryptKey As String)
    Sub Set_MenuProgramAccessDTOList(ByVal poMenuProgramAccessDTOList As Object)
    Sub Set_CrystalKey(ByVal pcCrystalKey As String)
    Sub Set_TemporaryPath(ByVal pcPath As String)
    Sub Get_LoginValidation(poParam As R_Common.R_SecurityPolicyParameterDTO, ByVal pcCompId As String, ByVal pcUserId As String, ByVal pcPassword As String)
    Sub Set_SecurityParameter(poParam As R_Common.R_SecurityPolicyParameterDTO)
    Sub Set_ComputerId()
    Sub Set_ReportLanguage(peCulture As R_Common.eCulture)
    Sub Set_Broadcast(ByVal plBroadcast As Boolean)
    Sub Set_Rounding(piRoundingPlaces As Integer, pcRoundingMethod As R_eRoundingMethod)
    Sub Set_FlagSaveConfirm(plFlag As Boolean)
    Sub Set_UserId(pcUserId As String)
    Sub Set_UserName(pcUserName As String)
    Sub Set_CompId(pcCompId As String)
    Sub Set_PrgId(pcPrgId As String)
    Sub Set_License(ByVal pcLicenseMode As String, piLicenseNumber As Integer)
    Sub Set_CultureList(pcCultureList As String)

    Sub Set_ApplicationID(ByVal pcAppID As String)
    Sub Set_CultureMenu(peCulture As R_Common.eCulture)
    Sub Set_ChunkSize(piSize As Integer)
    Sub Set_MaxOpenProgram(piMaxOpenProgram As Integer)
    Sub Set_ReportFontName(pcFontName As String)
    Sub Set_FirstName(pcFirstName As String)
End Interface
