Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class GeneratePDFtoStorageFrontResources_msgrsc
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GeneratePDFtoStorageProgram.GeneratePDFtoStorageFrontResources_msgrsc", GetType(GeneratePDFtoStorageFrontResources_msgrsc).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property _BtnPrintTitle() As String
            Get
                Return ResourceManager.GetString("_BtnPrintTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorStorageProvider() As String
            Get
                Return ResourceManager.GetString("ErrorStorageProvider", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_APPROVED() As String
            Get
                Return ResourceManager.GetString("H_APPROVED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_ASSIGNMENTDATE() As String
            Get
                Return ResourceManager.GetString("H_ASSIGNMENTDATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_CANCELED() As String
            Get
                Return ResourceManager.GetString("H_CANCELED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_CLOSED() As String
            Get
                Return ResourceManager.GetString("H_CLOSED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_DESC() As String
            Get
                Return ResourceManager.GetString("H_DESC", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("H_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_DESCRIPTION1() As String
            Get
                Return ResourceManager.GetString("H_DESCRIPTION1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_DRAFT() As String
            Get
                Return ResourceManager.GetString("H_DRAFT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eAcknowledgedBy() As String
            Get
                Return ResourceManager.GetString("H_eAcknowledgedBy", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eApprovedBy() As String
            Get
                Return ResourceManager.GetString("H_eApprovedBy", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eCompanyName() As String
            Get
                Return ResourceManager.GetString("H_eCompanyName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eDate() As String
            Get
                Return ResourceManager.GetString("H_eDate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eEngineeringName() As String
            Get
                Return ResourceManager.GetString("H_eEngineeringName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eFitOutGoodsPermit() As String
            Get
                Return ResourceManager.GetString("H_eFitOutGoodsPermit", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eFitOutName() As String
            Get
                Return ResourceManager.GetString("H_eFitOutName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eFitOutWorkingPermit() As String
            Get
                Return ResourceManager.GetString("H_eFitOutWorkingPermit", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_EFORMTYPE() As String
            Get
                Return ResourceManager.GetString("H_EFORMTYPE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eGMOfficeName() As String
            Get
                Return ResourceManager.GetString("H_eGMOfficeName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_ePhoneNo() As String
            Get
                Return ResourceManager.GetString("H_ePhoneNo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_ePICName() As String
            Get
                Return ResourceManager.GetString("H_ePICName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eReferenceDate() As String
            Get
                Return ResourceManager.GetString("H_eReferenceDate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eReferenceNo() As String
            Get
                Return ResourceManager.GetString("H_eReferenceNo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eSecurityName() As String
            Get
                Return ResourceManager.GetString("H_eSecurityName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eSubmittedBy() As String
            Get
                Return ResourceManager.GetString("H_eSubmittedBy", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eSubmittedDate() As String
            Get
                Return ResourceManager.GetString("H_eSubmittedDate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eSubmittedName() As String
            Get
                Return ResourceManager.GetString("H_eSubmittedName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eTenant() As String
            Get
                Return ResourceManager.GetString("H_eTenant", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eTermandCondition() As String
            Get
                Return ResourceManager.GetString("H_eTermandCondition", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eVendorName() As String
            Get
                Return ResourceManager.GetString("H_eVendorName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eVendorPhoneNo() As String
            Get
                Return ResourceManager.GetString("H_eVendorPhoneNo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_eVendorPIC() As String
            Get
                Return ResourceManager.GetString("H_eVendorPIC", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_FROM() As String
            Get
                Return ResourceManager.GetString("H_FROM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_INPROGRESS() As String
            Get
                Return ResourceManager.GetString("H_INPROGRESS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_ITEMLIST() As String
            Get
                Return ResourceManager.GetString("H_ITEMLIST", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_NAME() As String
            Get
                Return ResourceManager.GetString("H_NAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_NO() As String
            Get
                Return ResourceManager.GetString("H_NO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_OPEN() As String
            Get
                Return ResourceManager.GetString("H_OPEN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_OVERTIMEDESCRIPTION() As String
            Get
                Return ResourceManager.GetString("H_OVERTIMEDESCRIPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_OVERTIMEFOR() As String
            Get
                Return ResourceManager.GetString("H_OVERTIMEFOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_OvertimePeriod() As String
            Get
                Return ResourceManager.GetString("H_OvertimePeriod", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_OvertimeRequest() As String
            Get
                Return ResourceManager.GetString("H_OvertimeRequest", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_OvertimeRequestDate() As String
            Get
                Return ResourceManager.GetString("H_OvertimeRequestDate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_PERIODFROM() As String
            Get
                Return ResourceManager.GetString("H_PERIODFROM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_Please() As String
            Get
                Return ResourceManager.GetString("H_Please", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_POSITION() As String
            Get
                Return ResourceManager.GetString("H_POSITION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_QTY() As String
            Get
                Return ResourceManager.GetString("H_QTY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_REALSTAT() As String
            Get
                Return ResourceManager.GetString("H_REALSTAT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_REFERENCEDATE() As String
            Get
                Return ResourceManager.GetString("H_REFERENCEDATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_REFERENCENO() As String
            Get
                Return ResourceManager.GetString("H_REFERENCENO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_REJECTED() As String
            Get
                Return ResourceManager.GetString("H_REJECTED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_RLZSTAT() As String
            Get
                Return ResourceManager.GetString("H_RLZSTAT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_SCHEDULEDATE() As String
            Get
                Return ResourceManager.GetString("H_SCHEDULEDATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_SCHEDULETIME() As String
            Get
                Return ResourceManager.GetString("H_SCHEDULETIME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_TENANT() As String
            Get
                Return ResourceManager.GetString("H_TENANT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_TENANTNAME() As String
            Get
                Return ResourceManager.GetString("H_TENANTNAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_TO() As String
            Get
                Return ResourceManager.GetString("H_TO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_TO1() As String
            Get
                Return ResourceManager.GetString("H_TO1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_TRANSACTIONSTATUS() As String
            Get
                Return ResourceManager.GetString("H_TRANSACTIONSTATUS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_TRXSTAT() As String
            Get
                Return ResourceManager.GetString("H_TRXSTAT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_UNIT() As String
            Get
                Return ResourceManager.GetString("H_UNIT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_UNIT1() As String
            Get
                Return ResourceManager.GetString("H_UNIT1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_WORKINGLIST() As String
            Get
                Return ResourceManager.GetString("H_WORKINGLIST", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_WORKINGSCHEDULEDATE() As String
            Get
                Return ResourceManager.GetString("H_WORKINGSCHEDULEDATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_WORKINGSCHEDULEDATE1() As String
            Get
                Return ResourceManager.GetString("H_WORKINGSCHEDULEDATE1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_WORKINGSCHEDULETIME() As String
            Get
                Return ResourceManager.GetString("H_WORKINGSCHEDULETIME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_WORKINGSCHEDULETIME1() As String
            Get
                Return ResourceManager.GetString("H_WORKINGSCHEDULETIME1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_ZONE() As String
            Get
                Return ResourceManager.GetString("H_ZONE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property H_Zone1() As String
            Get
                Return ResourceManager.GetString("H_Zone1", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
