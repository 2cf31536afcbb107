''' <summary>
''' Contract a form offers to the forms around it: starting from a master form, handling the closing
''' of an owned detail, view, print, run or inquiry form, and reading or setting its form model.
''' </summary>
Public Interface R_IFormBase

    ''' <summary>
    ''' Sepert _Init(), namun action di lakukan oleh form lain
    ''' </summary>
    ''' <param name="poParameter">Properties Parameter object selected conductor</param>
    ''' <param name="peFormModel">Properties descriptor formModel</param>

    Sub _InitFromMaster(ByVal poParameter As Object,
                        ByVal peFormModel As R_eFormModel,
                        ByVal poButton As Telerik.WinControls.UI.RadButton,
                        Optional ByVal poGridLookUp As R_RadGridView = Nothing)


    ''' <summary>
    ''' Process and refresh when form closing (disposed)
    ''' </summary>
    ''' <param name="poOwnedForm">R_FormBase, the object disposed (detail form)</param>
    Sub _ReturnFromDetail(ByVal poOwnedForm As R_FormBase, ByVal poButton As Telerik.WinControls.UI.RadButton)

    ''' <summary>
    ''' Process and refresh when form closing (disposed)
    ''' </summary>
    ''' <param name="poOwnedForm">R_FormBase, the object disposed (view form)</param>
    Sub _ReturnFromView(ByVal poOwnedForm As R_FormBase, ByVal poButton As Telerik.WinControls.UI.RadButton)

    ''' <summary>
    ''' Process and refresh when form closing (disposed)
    ''' </summary>
    ''' <param name="poOwnedForm">R_FormBase, the object disposed (print form)</param>
    Sub _ReturnFromPrint(ByVal poOwnedForm As R_FormBase, ByVal poButton As Telerik.WinControls.UI.RadButton)

    ''' <summary>
    ''' Process and refresh when form closing (disposed)
    ''' </summary>
    ''' <param name="poOwnedForm">R_FormBase, the object disposed (view form)</param>
    Sub _ReturnFromRunForm(ByVal poOwnedForm As R_FormBase, ByVal poButton As Telerik.WinControls.UI.RadButton)

    ''' <summary>
    ''' Process and refresh when form closing (disposed)
    ''' </summary>
    ''' <param name="poOwnedForm">R_FormBase, the object disposed (view form)</param>
    Sub _ReturnFromRunProg(ByVal poOwnedForm As R_FormBase, ByVal poButton As Telerik.WinControls.UI.RadButton)

    ''' <summary>
    ''' Process and refresh when form closing (disposed)
    ''' </summary>
    ''' <param name="poOwnedForm">R_FormBase, the object disposed (view form)</param>
    Sub _ReturnFromInquiry(ByVal poOwnedForm As R_FormBase, ByVal poButton As Telerik.WinControls.UI.RadButton)

    ''' <summary>
    ''' The sender conductor comes with the status, so a receiver can tell which conductor raised it
    ''' and treat its own notifications differently.
    ''' </summary>
    Sub _NotifyAllConductor(ByVal poSenderConductor As R_IConductor, ByVal pcStatus As String)

    Function _getFormModel() As R_eFormModel
    ''' <summary>
    ''' Returns Object, so callers must cast; the matching button parameters on this interface are
    ''' typed RadButton.
    ''' </summary>
    Function _getActionButton() As Object
    ''' <summary>
    ''' Pairs with the optional grid look-up of _InitFromMaster, which is Nothing whenever the
    ''' caller omits it.
    ''' </summary>
    Function _getGridLookUp() As R_RadGridView

    ''' <summary>
    ''' Sama seperti method _Init, hanya untuk Pre Setting form (default value at first time)
    ''' </summary>
    Sub _InitPredefine()

    ''' <summary>
    ''' Check validating condition before showing form
    ''' </summary>
    ''' <param name="plCancel">Boolean if get error / show message, they will be turn on to indicate that the form will be cancelled shown</param>
    Sub _ValidationOpenForm(ByRef plCancel As Boolean, ByRef poError As R_Common.R_Exception)

    ''' <summary>
    ''' Any Integer cast to R_eFormModel passes this signature, including values outside the
    ''' declared members.
    ''' </summary>
    Sub _SetFormModel(ByVal poFormModel As R_eFormModel)
End Interface
