''' <summary>
''' Popup contract. The before-open event passes the target form and parameter ByRef, so handlers
''' may replace them. There are also access and after-open events, and _After_Open_Form takes the
''' dialog and entity results.
''' </summary>
Public Interface R_IPopup
    Event R_After_Open_Form(ByVal poPopUpResult As DialogResult, ByVal poPopUpEntityResult As Object)
    Event R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    Event R_Access_PopUp_Form(ByRef pcPopUpAccess As String)
    Property R_WithLock() As Boolean
    Property R_Title As String
    Property R_IsShowDialog As Boolean
    Sub _After_Open_Form(ByVal poPopupResult As DialogResult, ByVal poPopupEntityResult As Object)
End Interface
