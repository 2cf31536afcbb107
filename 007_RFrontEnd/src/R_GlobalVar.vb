' Holds the client session's settings in Shared fields and exposes them through Shared read-only
' properties, so every part of the process reads the same values. Start-up code writes them
' through the R_IGlobalVarInitiator setters. Many setters also copy the value into R_Context under
' a fixed key such as USER_ID or CHUNK_SIZE. Setters that can fail collect the error in an
' R_Exception and raise it through ThrowExceptionIfErrors, and several swap the raw error for an
' EFC code from R_ExternalException. The culture setters change the current thread's cultures
' instead of a field, so Set_CultureUI has to run before Set_CultureFormat.
Option Compare Text

Imports System.Globalization
Imports System.Configuration
Imports R_Common

Public Class R_GlobalVar
    Implements R_IGlobalVarInitiator
    Private Shared _EncryptKey As String
    Private Shared _loProgramAccessDTOList As Object
    Private Shared _lcCrystalKey As String
    Private Shared _CultureList As ArrayList
    Private Shared _lcReportLanguage As R_Common.eCulture
    Private Shared _lcTempPath As String
    Private Shared _oSecurityParam As R_SecurityPolicyParameterDTO
    Private Shared _lcAppID As String
    Private Shared _Broadcast As Boolean
    Private Shared _iRoundingPlaces As Integer
    ''' <summary>
    ''' Stays UpDown, and RoundingPlaces stays 0, until Set_Rounding runs.
    ''' </summary>
    Private Shared _cRoundingMethod As R_eRoundingMethod = R_eRoundingMethod.UpDown
    Private Shared _lFlagSaveConfirm As Boolean
    Private Shared _CompId As String
    Private Shared _UserId As String
    Private Shared _UserName As String
    Private Shared _PrgId As String
    Private Shared _cLicenseMode As String
    Private Shared _iLicenseNumber As Integer
    Private Shared _ChunkSize As Integer
    Private Shared _MaxOpenProgram As Integer
    Private Shared _ReportFontName As String
    Private Shared _FirstName As String
    ''' <summary>
    ''' Cache for R_GetServiceUrl. It is Nothing until the default key is first read, then holds
    ''' that value with its trailing slash, so later changes to the config file are not picked up.
    ''' </summary>
    Private Shared _DefaultServiceUrl As String = Nothing
    Friend Shared __IsRunFromLauncher As Boolean = False
    Friend Shared __InitPivot As Boolean = False

    Public Shared ReadOnly Property EncryptKey As String
        Get
            Return _EncryptKey
        End Get
    End Property
    ''' <summary>
    ''' Only the Shared field is set here; unlike the identity setters, nothing is copied into
    ''' R_Context.
    ''' </summary>
    Public Sub Set_EncryptKey(pcEncryptKey As String) Implements R_IGlobalVarInitiator.Set_EncryptKey
        _EncryptKey = pcEncryptKey
    End Sub

    Public Shared ReadOnly Property ProgramAccessDTOList As Object
        Get
            Return _loProgramAccessDTOList
        End Get
    End Property
    Protected Sub Set_MenuProgramAccessDTOList(poMenuProgramAccessDTOList As Object) Implements R_IGlobalVarInitiator.Set_MenuProgramAccessDTOList
        _loProgramAccessDTOList = poMenuProgramAccessDTOList
    End Sub

    Public Shared ReadOnly Property CrystalKey As String
        Get
            Return _lcCrystalKey
        End Get
    End Property
    ''' <summary>
    ''' A Nothing key fails on ToString before anything is assigned, so the old key stays in both
    ''' the field and the context and EFC004 is raised. Otherwise the trimmed key goes to the field
    ''' and to the CRYSTALKEY context entry.
    ''' </summary>
    Protected Sub Set_CrystalKey(pcCrystalKey As String) Implements R_IGlobalVarInitiator.Set_CrystalKey
        Dim loEx As New R_Exception
        Try
            _lcCrystalKey = pcCrystalKey.ToString.Trim
            R_Context._SetInternalContext("CRYSTALKEY", pcCrystalKey.ToString.Trim)
        Catch ex As Exception
            loEx.Add(R_ExternalException.R_GetClassError("EFC004"))
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Shared ReadOnly Property CultureUI As System.Globalization.CultureInfo
        Get
            ' Read from whichever thread calls, so a thread other than the one that ran
            ' Set_CultureUI may see a different culture.
            Return System.Threading.Thread.CurrentThread.CurrentUICulture
        End Get
    End Property
    Public Shared ReadOnly Property CultureFormat As System.Globalization.CultureInfo
        Get
            Return System.Threading.Thread.CurrentThread.CurrentCulture
        End Get
    End Property
    Protected Sub Set_CultureFormat(poNumberFormat As NumberFormatInfo, poDateTimeFormat As DateTimeFormatInfo) Implements R_IGlobalVarInitiator.Set_CultureFormat
        ' This is the UI culture object itself, not a new one. After the assignment below,
        ' CurrentCulture and CurrentUICulture share that object, so Set_CultureUI must come first.
        ' If it runs afterwards, it replaces only the UI culture and the formats stay on the old
        ' object.
        Dim oCulture As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        oCulture.NumberFormat = poNumberFormat
        oCulture.DateTimeFormat = poDateTimeFormat

        Threading.Thread.CurrentThread.CurrentCulture = oCulture

        ' The separators and patterns are also stored as plain strings in R_Context, so code that
        ' reads the context gets them without needing the CultureInfo.
        R_Context._SetInternalContext("CULTURE_FORMAT_DecimalSeparator", poNumberFormat.NumberDecimalSeparator)
        R_Context._SetInternalContext("CULTURE_FORMAT_GroupSeparator", poNumberFormat.NumberGroupSeparator)
        R_Context._SetInternalContext("CULTURE_FORMAT_LongDate", poDateTimeFormat.LongDatePattern)
        R_Context._SetInternalContext("CULTURE_FORMAT_ShortDate", poDateTimeFormat.ShortDatePattern)
        R_Context._SetInternalContext("CULTURE_FORMAT_LongTime", poDateTimeFormat.LongTimePattern)
        R_Context._SetInternalContext("CULTURE_FORMAT_ShortTime", poDateTimeFormat.ShortTimePattern)
    End Sub

    Protected Sub Set_CultureUI(peCulture As R_Common.eCulture) Implements R_IGlobalVarInitiator.Set_CultureUI
        Dim loEx As New R_Exception
        Try
            ' R_GetCulture turns the enum into something whose ToString is used as a culture name.
            ' If CultureInfo rejects that name, the old UI culture is kept and EFC001 is raised.
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(R_Common.R_Culture.R_GetCulture(peCulture).ToString)
            ' The context gets R_GetCultureId's value, not the culture name used just above.
            R_Common.R_Context._SetInternalContext("CULTURE", R_Common.R_Culture.R_GetCultureId(peCulture))
        Catch ex As Exception
            loEx.Add(R_ExternalException.R_GetClassError("EFC001"))
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' The input is comma-separated. Only two or more entries replace _CultureList, so "A" or an
    ''' empty string keeps the previous list, which is Nothing if none was ever set. Entries are not
    ''' trimmed, so "A, B" stores " B" with its leading space. A Nothing argument throws outside any
    ''' Try.
    ''' </summary>
    Protected Sub Set_CultureList(pcCultureList As String) Implements R_IGlobalVarInitiator.Set_CultureList
        Dim laCultures As String()
        laCultures = pcCultureList.Split(",")
        If laCultures.Length > 1 Then
            _CultureList = New ArrayList
            For Each leCulture As String In laCultures
                _CultureList.Add(leCulture)
            Next
        End If
    End Sub

    Public Sub Set_CultureMenu(peCulture As R_Common.eCulture) Implements R_IGlobalVarInitiator.Set_CultureMenu
        ' Only the context gets the menu culture; no field or property holds it.
        R_Context._SetInternalContext("CULTURE_MENU", R_Common.R_Culture.R_GetCultureId(peCulture))
    End Sub

    Public Shared ReadOnly Property ReportLanguage As R_Common.eCulture
        Get
            Return _lcReportLanguage
        End Get
    End Property

    Public Sub Set_ReportLanguage(peCulture As R_Common.eCulture) Implements R_IGlobalVarInitiator.Set_ReportLanguage
        ' Only the field is set; the thread cultures and R_Context are not touched.
        _lcReportLanguage = peCulture
    End Sub

    Public Shared Function R_GetServiceUrl(Optional pcServiceName As String = "R_DefaultServiceUrl") As String
        Dim lcServiceUrl As String = ""
        Try

            ' The cached value already ends in "/", so Exit Try skips the slash step and the
            ' caching below.
            If pcServiceName.Equals("R_DefaultServiceUrl", StringComparison.InvariantCultureIgnoreCase) Then
                If Not String.IsNullOrEmpty(_DefaultServiceUrl) Then
                    lcServiceUrl = _DefaultServiceUrl
                    Exit Try
                End If
            End If
            ' AppSettings gives Nothing for a missing key, so Trim throws and the Catch turns that
            ' into an empty result.
            lcServiceUrl = ConfigurationManager.AppSettings(pcServiceName.Trim()).Trim

            ' Adds a trailing slash only when missing: "abc" becomes "abc/" and "abc/" stays as it
            ' is.
            lcServiceUrl += IIf(Microsoft.VisualBasic.Right(lcServiceUrl, 1) = "/", "", "/")

            ' Only the default entry is cached; any other service name reads the config on every
            ' call.
            If pcServiceName.Equals("R_DefaultServiceUrl", StringComparison.InvariantCultureIgnoreCase) Then
                _DefaultServiceUrl = lcServiceUrl
            End If
        Catch ex As Exception
            ' Every failure comes back as an empty string instead of an exception, so callers must
            ' check for it.
            lcServiceUrl = ""
        End Try
        Return lcServiceUrl
    End Function

    ''' <summary>
    ''' There is no As clause, so callers get the path typed as Object.
    ''' </summary>
    Public Shared ReadOnly Property TemporaryPath
        Get
            Return _lcTempPath
        End Get
    End Property
    Protected Sub Set_TemporaryPath(pcPath As String) Implements R_IGlobalVarInitiator.Set_TemporaryPath
        _lcTempPath = pcPath
    End Sub

    ''' <summary>
    ''' Nothing is returned; a rejected login surfaces only as the exception from R_LoginValidation,
    ''' rewrapped in an R_Exception and thrown again.
    ''' </summary>
    Protected Sub Get_LoginValidation(poParam As R_SecurityPolicyParameterDTO, pcCompId As String, pcUserId As String, pcPassword As String) Implements R_IGlobalVarInitiator.Get_LoginValidation
        Dim loEx As New R_Exception

        Try
            R_SecurityPolicyClient.R_LoginValidation(poParam, pcCompId, pcUserId, pcPassword)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Shared ReadOnly Property SecurityParameter As R_SecurityPolicyParameterDTO
        Get
            Return _oSecurityParam
        End Get
    End Property
    Protected Sub Set_SecurityParameter(poParam As R_SecurityPolicyParameterDTO) Implements R_IGlobalVarInitiator.Set_SecurityParameter
        ' The DTO reference passed in is stored as given.
        _oSecurityParam = poParam
    End Sub

    Public Shared ReadOnly Property ApplicationID As String
        Get
            Return _lcAppID
        End Get
    End Property
    Public Sub Set_ApplicationID(pcAppID As String) Implements R_IGlobalVarInitiator.Set_ApplicationID
        Dim loEx As New R_Exception
        Try
            ' The field is set before the context call, so if that call throws, ApplicationID
            ' already shows the new value while the error is raised. The same order applies to the
            ' CompId, UserId, UserName and PrgId setters.
            _lcAppID = pcAppID
            R_Common.R_Context._SetInternalContext("APPLICATION_ID", _lcAppID)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Sub Set_ComputerId() Implements R_IGlobalVarInitiator.Set_ComputerId
        Dim loEx As New R_Exception
        Try
            ' The context gets the machine name from My.Computer.Name. A failure is reported as
            ' EFC005, not as the original error.
            R_Common.R_Context._SetInternalContext("COMPUTER_ID", My.Computer.Name)
        Catch ex As Exception
            loEx.Add(R_ExternalException.R_GetClassError("EFC005"))
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Shared ReadOnly Property Broadcast As Boolean
        Get
            Return _Broadcast
        End Get
    End Property
    Public Sub Set_Broadcast(plBroadcast As Boolean) Implements R_IGlobalVarInitiator.Set_Broadcast
        _Broadcast = plBroadcast
    End Sub

    Public Shared ReadOnly Property RoundingPlaces As Integer
        Get
            Return _iRoundingPlaces
        End Get
    End Property

    Public Shared ReadOnly Property RoundingMethod As R_eRoundingMethod
        Get
            Return _cRoundingMethod
        End Get
    End Property

    Public Sub Set_Rounding(piRoundingPlaces As Integer, pcRoundingMethod As R_eRoundingMethod) Implements R_IGlobalVarInitiator.Set_Rounding
        ' Neither value is range-checked, so a negative places count is stored as it is.
        _iRoundingPlaces = piRoundingPlaces
        _cRoundingMethod = pcRoundingMethod
    End Sub

    Public Shared ReadOnly Property FlagSaveConfirmation As Boolean
        Get
            Return _lFlagSaveConfirm
        End Get
    End Property
    Public Sub Set_FlagSaveConfirm(plFlag As Boolean) Implements R_IGlobalVarInitiator.Set_FlagSaveConfirm
        _lFlagSaveConfirm = plFlag
    End Sub

    Public Shared ReadOnly Property CompId As String
        Get
            Return _CompId
        End Get
    End Property
    Public Sub Set_CompId(pcCompId As String) Implements R_IGlobalVarInitiator.Set_CompId
        Dim loEx As New R_Exception

        Try
            _CompId = pcCompId
            ' Goes to the COMPANY_ID context entry, next to the CompId property.
            R_Common.R_Context._SetInternalContext("COMPANY_ID", pcCompId)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Shared ReadOnly Property UserId As String
        Get
            Return _UserId
        End Get
    End Property
    Public Sub Set_UserId(pcUserId As String) Implements R_IGlobalVarInitiator.Set_UserId
        Dim loEx As New R_Exception
        Try
            _UserId = pcUserId
            R_Common.R_Context._SetInternalContext("USER_ID", pcUserId)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Shared ReadOnly Property UserName As String
        Get
            Return _UserName
        End Get
    End Property
    Public Sub Set_UserName(pcUserName As String) Implements R_IGlobalVarInitiator.Set_UserName
        Dim loEx As New R_Exception
        Try
            _UserName = pcUserName
            R_Common.R_Context._SetInternalContext("USER_NAME", pcUserName)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Shared ReadOnly Property PrgId As String
        Get
            Return _PrgId
        End Get
    End Property
    Public Sub Set_PrgId(pcPrgId As String) Implements R_IGlobalVarInitiator.Set_PrgId
        Dim loEx As New R_Exception
        Try
            _PrgId = pcPrgId
            R_Common.R_Context._SetInternalContext("PROGRAM_ID", pcPrgId)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Shared ReadOnly Property LicenseMode As String
        Get
            Return _cLicenseMode
        End Get
    End Property

    Public Shared ReadOnly Property LicenseNumber As Integer
        Get
            Return _iLicenseNumber
        End Get
    End Property
    Public Sub Set_License(pcLicenseMode As String, piLicenseNumber As Integer) Implements R_IGlobalVarInitiator.Set_License
        ' Stored only in fields; neither value is copied into R_Context.
        _cLicenseMode = pcLicenseMode
        _iLicenseNumber = piLicenseNumber
    End Sub

    Public Shared ReadOnly Property ChunkSize As Integer
        Get
            Return _ChunkSize
        End Get
    End Property
    Public Sub Set_ChunkSize(piSize As Integer) Implements R_IGlobalVarInitiator.Set_ChunkSize
        Dim loEx As New R_Exception

        Try
            ' piSize is in kilobytes and is stored in bytes: 64 becomes 65536. An input above
            ' 2097151 overflows Integer, which leaves the old size in place and raises the
            ' overflow through loEx.
            _ChunkSize = piSize * 1024
            R_Common.R_Context._SetInternalContext("CHUNK_SIZE", _ChunkSize)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Shared ReadOnly Property MaxOpenProgram As Integer
        Get
            Return _MaxOpenProgram
        End Get
    End Property
    Public Sub Set_MaxOpenProgram(piMaxOpenProgram As Integer) Implements R_IGlobalVarInitiator.Set_MaxOpenProgram
        Dim loEx As New R_Exception

        Try
            ' Only the field is set; no context entry is written.
            _MaxOpenProgram = piMaxOpenProgram
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Shared ReadOnly Property ReportFontName As String
        Get
            Return _ReportFontName
        End Get
    End Property
    Public Sub Set_ReportFontName(pcFontName As String) Implements R_IGlobalVarInitiator.Set_ReportFontName
        ' Stored only; nothing in these setters applies the font to reports.
        _ReportFontName = pcFontName
    End Sub

    Public Shared ReadOnly Property FirstName As String
        Get
            Return _FirstName
        End Get
    End Property
    Public Sub Set_FirstName(pcFirstName As String) Implements R_IGlobalVarInitiator.Set_FirstName
        _FirstName = pcFirstName
    End Sub
End Class
