' Provides the shared base form that every front-end screen inherits, covering how screens open,
' lock, close and hand results back to the screen that opened them. The opening form calls
' _InitFromMaster, which records the form model, the action button and the parameter, then raises
' R_Init_From_Master. Record locking is left to handlers of R_LockUnlock, which report success
' through a ByRef flag, while _SetAccess pushes an access code down to the header conductor. When
' the form closes, _Closing asks for confirmation, raises R_FormClosing, and then picks a branch
' by form model. That branch unlocks data, raises the owner's matching R_Return_From_* event and
' refreshes the owner's access. Help lookup, Escape and function-key handling also depend on the
' form model.
Option Compare Text
Imports R_Common
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Docking
Imports System.ComponentModel
Imports LanreNixResources

''' <summary>
''' This is the class Form Base
''' </summary>
<LicenseProvider(GetType(R_LicenseProvider))> _
<DefaultEvent("R_Init_From_Master")> _
Public Class R_FormBase
	Inherits RadForm
	Implements R_IFormBase, R_IFormAccess

	''' <summary>
	''' Conductor that receives access codes and status notifications; most members skip their work
	''' while it is Nothing, but R_NotifyAllConductor expects it to be set.
	''' </summary>
	Private _oConductorHeader As R_IConductor = Nothing
	Private _oGridLookUp As R_RadGridView = Nothing
	''' <summary>
	''' Starts as Detail until _InitFromMaster or _SetFormModel replaces it; this value selects the
	''' branch taken in _Closing, KeyDown, Load and the help lookup.
	''' </summary>
	Private _Form_Model As R_eFormModel = R_eFormModel.Detail

	''' <summary>
	''' Raw button passed to _InitFromMaster; _Button below is the same object typed as RadButton,
	''' and _Closing runs owner-return logic only when _Button is set.
	''' </summary>
	Private _ActionButton As Object
	Private _Button As RadButton
	Private _FindWithLock As Boolean
	''' <summary>
	''' Access code, "V" until _SetAccess runs; a failed lock forces the conductor to "V" without
	''' changing this field, so R_Access can later restore it.
	''' </summary>
	Private _cAccess As String = "V"
	Private _cAccessDetail As String = "V"
	Dim _oComponents As Object = Nothing
	Dim _oPopUpEntityResult As Object = Nothing
	''' <summary>
	''' Stays Abort until a popup child calls R_SetResultPopupForm on this owner.
	''' </summary>
	Dim _oPopUpResult As DialogResult = DialogResult.Abort
	Friend _AlreadyLocked As Boolean
	Dim loLicense As R_License = Nothing
	''' <summary>
	''' Filled from the R_HelpNamespace app setting in Initialized and given a trailing slash on
	''' first help request.
	''' </summary>
	Dim _cHelpNamespace As String = ""

	<Browsable(False)> _
	Public Property R_HelpFile As String

	<Browsable(False)> _
	Public ReadOnly Property R_Access As String
		Get
			Return _cAccess
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property R_ConductorHeader As R_IConductor
		Get
			Return _oConductorHeader
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property R_PopUpEntityResult As Object
		Get
			Return _oPopUpEntityResult
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property R_PopUpResult As DialogResult
		Get
			Return _oPopUpResult
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property R_DockParent As Object
		Get
			Try
				' Walks five Parent levels up to the dock container; any missing level throws
				' NullReferenceException, which yields Nothing, so callers must check the result
				' before using its Parent as an R_DocumentWindow.
				Return Parent.Parent.Parent.Parent.Parent
			Catch ex As Exception
				Return Nothing
			End Try
		End Get
	End Property

	Private _IsCRUDActive As Boolean

	<Browsable(False)> _
	Public Property R_IsCRUDActive As Boolean
		Get
			Return _IsCRUDActive
		End Get
		Set(value As Boolean)
			_IsCRUDActive = value
		End Set
	End Property

	Friend _IsInquiryForm As Boolean

	<Browsable(False)> _
	Public ReadOnly Property R_IsInquiryForm As Boolean
		Get
			Return _IsInquiryForm
		End Get
	End Property

	Friend _OwnerFormName As String

	<Browsable(False)> _
	<Description("Get owner form name")> _
	Public ReadOnly Property R_OwnerFormName As String
		Get
			Return _OwnerFormName
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property R_FormModel As R_eFormModel
		Get
			Return _Form_Model
		End Get
	End Property

	Private _HeaderTitle As String = ""

	<Browsable(False)> _
	<Description("Get and Set form main name for Predefined")> _
	Public Property R_HeaderTitle As String
		Get
			Return _HeaderTitle
		End Get
		Set(value As String)
			_HeaderTitle = value
		End Set
	End Property

	<Browsable(False)> _
	Public Property R_Components As Object
		Get
			Return _oComponents
		End Get
		Set(value As Object)
			_oComponents = value
		End Set
	End Property

	<Category("Sollania Locking")> _
	Public Property R_FindWithLock As Boolean
		Get
			Return _FindWithLock
		End Get
		Set(value As Boolean)
			_FindWithLock = value
		End Set
	End Property

	<Browsable(False)> _
	Public ReadOnly Property R_AlreadyLocked As Boolean
		Get
			Return _AlreadyLocked
		End Get
	End Property

	<Browsable(False)> _
	Private Property R_AccessDetail As String Implements R_IFormAccess.R_AccessDetail
		Get
			Return _cAccessDetail
		End Get
		Set(value As String)
			_cAccessDetail = value
		End Set
	End Property

	Private _IsCloseFromMenu As Boolean

	<Browsable(False)> _
	Public Property R_IsCloseFromMenu As Boolean
		Get
			Return _IsCloseFromMenu
		End Get
		Set(value As Boolean)
			_IsCloseFromMenu = value
		End Set
	End Property

	Private _PopupOwner As R_FormBase

	<Browsable(False)> _
	Public ReadOnly Property R_PopupOwner As R_FormBase
		Get
			Return _PopupOwner
		End Get
	End Property

	Private _IsCloseFromDetail As Boolean

	<Browsable(False)> _
	Protected Friend ReadOnly Property R_IsCloseFromDetail As Boolean
		Get
			Return _IsCloseFromDetail
		End Get
	End Property

	''' <summary>
	''' The getter returns the last value assigned here (initially 1285 by 605), not the live size,
	''' so it does not follow resizing done through MyBase.Size or by the user.
	''' </summary>
	Private _SizeForm As Size = New Size(1285, 605)

	<Browsable(True)> _
	Public Overloads Property Size As Size
		Get
			Return _SizeForm
		End Get
		Set(value As Size)
			_SizeForm = value
			MyBase.Size = value
		End Set
	End Property

	Private _ShowCloseConfirmation As Boolean = True

	''' <summary>
	''' Together with R_IsCRUDActive and not R_IsCloseFromMenu, this decides whether _Closing asks
	''' the user before closing.
	''' </summary>
	<DefaultValue(True)> _
	<Browsable(True)> _
	<Category("Sollania Form")> _
	Public Property R_ShowCloseConfirmation As Boolean
		Get
			Return _ShowCloseConfirmation
		End Get
		Set(value As Boolean)
			_ShowCloseConfirmation = value
		End Set
	End Property

	<Browsable(False)> _
	Public ReadOnly Property R_FormParameter As Object
		Get
			Return _FormParameter
		End Get
	End Property

	Friend _FormParameter As Object

	Private _ActionButtonItem As Object

	Private _ButtonItem As RadMenuButtonItem

	Private _InquiryOwner As R_FormBase = Nothing

	<Browsable(False)> _
	Friend Property R_InquiryOwner As R_FormBase
		Get
			Return _InquiryOwner
		End Get
		Set(ByVal value As R_FormBase)
			' Registering with an owner appends this form to the owner's list; _Closing removes it
			' again for the Inquiry model. Assigning the same owner twice adds a duplicate, and
			' List.Remove drops only the first entry.
			_InquiryOwner = value
			If _InquiryOwner IsNot Nothing Then
				'Add current form into inquiry owner's ownedform list
				value._OwnedForms.Add(Me)
			End If
		End Set
	End Property

	Private _OwnedForms As List(Of R_FormBase) = New List(Of R_FormBase)

	<Browsable(False)> _
	Public ReadOnly Property R_OwnedForms As List(Of R_FormBase)
		Get
			Return _OwnedForms
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property R_HasOwnedForm As Boolean
		Get
			Return If(_OwnedForms.Count > 0, True, False)
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property R_DockMenu As RadDock
		Get
			Try
				If Me.R_DockParent IsNot Nothing Then
					' Goes four more levels above R_DockParent, nine in total from this form, to
					' reach the RadDock; a wrong type throws InvalidCastException, which is caught
					' and returns Nothing.
					Return CType(Me.R_DockParent.Parent.Parent.Parent.Parent, Telerik.WinControls.UI.Docking.RadDock)

				Else
					Return Nothing

				End If
			Catch ex As Exception
				Return Nothing
			End Try
		End Get
	End Property

	Private _lIsClose As Boolean = True

	<Browsable(False)> _
	Public ReadOnly Property R_IsClose As Boolean

		Get
			Return _lIsClose
		End Get
	End Property

	Friend ReadOnly Property R_ActionButton As RadButton
		Get
			Return _Button
		End Get
	End Property

	Friend Sub R_SetConductorHeader(poConductor As R_IConductor)
		_oConductorHeader = poConductor
	End Sub

	Public Sub R_DisplayException(ByVal poException As R_Common.R_Exception)
		' Does nothing for an empty R_Exception; otherwise it shows the modal error form with the
		' error list as its parameter, and falls back to a plain message box if that form itself
		' fails.
		If poException.Haserror Then
			Try
				Using loErrorForm As R_FormBase = New R_ErrorForm
					CType(loErrorForm, R_IFormBase)._InitFromMaster(poException.GetErrorList(), R_eFormModel.Detail, Nothing, Nothing)
					loErrorForm.ShowDialog()
				End Using
			Catch ex As Exception
				MsgBox(ex.Message)
			End Try
		End If
	End Sub

	Friend Sub R_LockUnlockSubPredefinedDetail(peLockUnlock As R_eLockUnlock)
		' Predefined forms reuse the ordinary detail locking unchanged.
		R_LockUnlockSubDetail(peLockUnlock)
	End Sub

	Friend Sub R_LockUnlockSubDetail(peLockUnlock As R_eLockUnlock)
		Dim loEx As New R_Exception
		Dim llSucessLock As Boolean = False
		Try
			' Only runs when R_FindWithLock is False; with it True, _Closing unlocks directly
			' through R_LockUnlockSub instead.
			If R_FindWithLock = False Then
				If _oConductorHeader IsNot Nothing Then
					If _oConductorHeader.R_GetCurrentData() IsNot Nothing Then
						' The flag is reset before each raise because handlers report through
						' ByRef; with no handler attached it stays False, so a Lock request counts
						' as failed and raises the EFC040 message.
						llSucessLock = False
						R_LockUnlockSub(peLockUnlock, _oConductorHeader.R_CloneCurrentData(), llSucessLock)
						' An Unlock result is never checked; only a Lock request changes the
						' locked state and access.
						If peLockUnlock = R_FrontEnd.R_eLockUnlock.Lock Then
							If llSucessLock = True Then
								''lock sucess
								R_SetAlreadyLocked(True)

								' On success the conductor gets back the form's own access code,
								' undoing any earlier "V".
								_oConductorHeader.R_SetMeAndChildAccess(R_Access)
							Else
								'yg locked sebelumnya
								R_SetAlreadyLocked(False)
								_oConductorHeader.R_SetMeAndChildAccess("V")
								Throw New Exception(R_ExternalException.R_GetClassError("EFC040", "", "", "").ErrDescp)
							End If
							''Error Because cannot lock
						End If
					End If
				End If
			End If
		Catch ex As Exception
			' Exceptions from lock handlers also land here, so a failed Lock always ends view-only
			' and not locked; the error is displayed rather than rethrown.
			If peLockUnlock = R_eLockUnlock.Lock Then
				R_SetAlreadyLocked(False)
				_oConductorHeader.R_SetMeAndChildAccess("V")
			End If
			loEx.Add(ex)

		End Try
		If loEx.Haserror Then
			R_DisplayException(loEx)
		End If
	End Sub

	Friend Sub R_LockUnlockSub(peLockUnlock As R_eLockUnlock, poEntity As Object, ByRef plSuccessLockUnlock As Boolean)
		' A Nothing entity skips the event and leaves the caller's flag unchanged.
		If poEntity IsNot Nothing Then
			RaiseEvent R_LockUnlock(peLockUnlock, poEntity, plSuccessLockUnlock)
		End If
	End Sub

	Friend Sub R_SetAlreadyLocked(plAlreadyLocked As Boolean)
		_AlreadyLocked = plAlreadyLocked
	End Sub

	Public Sub R_SetPopUpEntityResult(poPopUpEntityResult As Object)
		_oPopUpEntityResult = poPopUpEntityResult
	End Sub

	Public Sub R_SetPopUpResult(poPopUpResult As DialogResult)
		_oPopUpResult = poPopUpResult
	End Sub

	Public Sub R_Closing(ByRef e As Object)
		' Public entry to the same closing logic as FormClosing; e is used late-bound and must
		' expose a Cancel member.
		_Closing(e)
	End Sub

	'Event Close Document Window Behaviour
	Public Sub R_CloseDock()
		' The form's Parent is treated as the dock window to close, and four levels above it as
		' the RadDock; any failure along that chain is swallowed, so nothing closes.
		Try
			If Me.FindForm.Parent.Parent.Parent.Parent IsNot Nothing Then
				CType(Me.FindForm.Parent.Parent.Parent.Parent, RadDock).CloseWindow(Me.FindForm.Parent)
			End If
		Catch ex As Exception
			'Ignore the Exception
		End Try
	End Sub

	Public Sub R_CloseProgram()
		Try
			' Main and RunProg forms sit deeper in the dock tree: nine levels to the RadDock and
			' six to the document window. TryCast gives Nothing on a type mismatch, so either
			' mismatch skips the close.
			Dim loDock = TryCast(Me.FindForm.Parent.Parent.Parent.Parent.Parent.Parent.Parent.Parent.Parent, Telerik.WinControls.UI.Docking.RadDock)
			Dim loDockWindow = TryCast(Me.FindForm.Parent.Parent.Parent.Parent.Parent.Parent, R_DocumentWindow)

			If loDock IsNot Nothing AndAlso loDockWindow IsNot Nothing Then
				'Tampilkan status dirty dari window sebelum menutup window, jika user menekan tombol cancel, maka jangan close form
				If loDockWindow.R_CanClose Then
					loDock.CloseWindow(loDockWindow)
				End If
			End If
		Catch ex As Exception

		End Try
	End Sub

	Friend Sub _SetFormModel(poFormModel As R_eFormModel)
		_Form_Model = poFormModel
	End Sub

	Private Sub R_SetFormModel(poFormModel As R_eFormModel) Implements R_IFormBase._SetFormModel
		_SetFormModel(poFormModel)
	End Sub

	''' <summary>
	''' Method Set Form Access
	''' </summary>
	''' <param name="pcAccess"></param>
	Private Sub _SetAccess(pcAccess As String) Implements R_IFormAccess._SetAccess
		' pcAccess must not be Nothing, because Trim is called on it before the code reaches the
		' conductor.
		_cAccess = pcAccess.Trim()

		If _oConductorHeader IsNot Nothing Then
			_oConductorHeader.R_SetMeAndChildAccess(_cAccess)
		End If
	End Sub

	Private Sub R_NotifyAllConductor(poSenderConductor As R_IConductor, pcStatus As String) Implements R_IFormBase._NotifyAllConductor
		_oConductorHeader.R_NotifyMeAndChildGroupBox(poSenderConductor, pcStatus)
	End Sub

	Private Sub _Closing(ByRef e As Object)
		Dim loEx As New R_Exception
		Try

			' Confirmation is only asked for while CRUD editing is active, the close did not come
			' from the menu, and confirmation is enabled; choosing Cancel sets e.Cancel.
			If _IsCRUDActive And Not _IsCloseFromMenu And _ShowCloseConfirmation Then
				Dim loMessageBox As DialogResult = R_RadMessageBox.Show(String.Format(R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "_CloseText", Nothing, "R_FrontEnd_msgrsc"), If(R_DockParent IsNot Nothing, CType(R_DockParent.Parent, R_DocumentWindow).ToolTipText, "")),
				R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "_CloseConfirmation", Nothing, "R_FrontEnd_msgrsc"), MessageBoxButtons.OKCancel)

				If loMessageBox <> DialogResult.Cancel Then

				Else
					e.Cancel = True

				End If

			End If

			' Handlers see e after the confirmation and can still cancel; everything below runs
			' only if no one cancelled.
			RaiseEvent R_FormClosing(e)

			'lock when document window has close successfully

			If e.Cancel = False Then
				' The owner is re-enabled before any return event so its handlers work on an
				' active form.
				If Me.Owner IsNot Nothing Then
					Me.Owner.Enabled = True
					If TypeOf Me.Owner Is R_FormBase Then

						Dim loOwner As R_FormBase = CType(Me.Owner, R_FormBase)
						If _Button IsNot Nothing Then

							' Detail close: the owner and then this form are unlocked through
							' R_LockUnlockSubDetail. Because that method skips work when
							' R_FindWithLock is True, the block below unlocks the current data
							' directly in that case and ignores its errors.
							If _Form_Model = R_eFormModel.Detail Then


								'Back to parent and enable all component
								loOwner.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
								Me.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)

								If R_FindWithLock Then
									If _oConductorHeader IsNot Nothing Then
										If _oConductorHeader.R_GetCurrentData() IsNot Nothing Then
											Dim llRtn As Boolean = False
											Try
												R_LockUnlockSub(R_eLockUnlock.Unlock, _oConductorHeader.R_CloneCurrentData(), llRtn)
											Catch ex As Exception

											End Try

										End If
									End If
								End If


								' The owner raises R_Return_From_Detail with this form and the
								' button's name after unlocking is done.
								loOwner._ReturnFromDetail(Me, _Button)

								'prevent for the event enable = true when the parent still has a detail window (when close windows for array like form)
								For Each loDockWindow As R_DocumentWindow In CType(Me.Owner.Parent.Parent.Parent.Parent, RadDock).DockWindows
									If loDockWindow.R_Form IsNot Me.Owner Then
										CType(loDockWindow.R_Form, Form).Enabled = True
									End If
								Next

								' Marks on the owner that its last child closed from Detail; only
								' _SetIsCloseFromDetail changes this flag.
								loOwner._SetIsCloseFromDetail(True)
							ElseIf _Form_Model = R_eFormModel.View Then
								loOwner._ReturnFromView(Me, _Button)

							ElseIf _Form_Model = R_eFormModel.Print Then
								loOwner._ReturnFromPrint(Me, _Button)

							ElseIf _Form_Model = R_eFormModel.RunForm Then
								loOwner._ReturnFromRunForm(Me, _Button)

							ElseIf _Form_Model = R_eFormModel.Inquiry Then
								loOwner._ReturnFromInquiry(Me, _Button)
								' Pairs with the R_InquiryOwner setter, so the owner's
								' R_HasOwnedForm turns False once all its inquiries close.
								loOwner._RemoveFromOwnedForm(Me)

							End If

							'Set Dock Parent (DocumentWindow) to Owner Form (Only one, the DocumentWindow form just to identify which panel/target dock)
							If Me.Owner.Parent IsNot Nothing Then
								If CType(Me.Owner, R_FormBase).R_DockParent IsNot Nothing Then
									' R_FormParent is set late-bound on the owner's dock parent to
									' the name of the owner's Parent control.
									CType(Me.Owner, R_FormBase).R_DockParent.R_FormParent = Me.Owner.Parent.Name
								End If
							End If

							' Lookup, grid lookup, find and popup children leave the owner's
							' access alone. Other models reapply the owner's own access code to
							' its conductor and notify it of "normal", but only when that
							' conductor is in None or NormalMode, so an owner still editing keeps
							' its mode.
							If Not (_Form_Model = R_eFormModel.LookUp Or _Form_Model = R_eFormModel.LookUpGrid Or _Form_Model = R_eFormModel.Find Or _Form_Model = R_eFormModel.PopUp) Then
								'Set Access
								loOwner._SetAccess(CType(Me.Owner, R_FormBase).R_Access)

								'Notify Form Access when closing
								'Refresh access every close performed, due to Access Priority
								If TypeOf CType(Me.Owner, R_FormBase).R_ConductorHeader Is R_Conductor Then
									Dim loOwnerConductor = DirectCast(CType(Me.Owner, R_FormBase).R_ConductorHeader, R_Conductor)
									If loOwnerConductor.R_Mode = R_Conductor.e_Mode.None Or loOwnerConductor.R_Mode = R_Conductor.e_Mode.NormalMode Then
										loOwnerConductor._R_NotifyALL("normal")
									End If
								End If


							Else
								'Do Nothing
							End If

							' Popup close always unlocks this form's data; the owner is unlocked
							' only when the opening button has R_WithLock, read through R_PopUp
							' first and otherwise through R_IPopup.
							If _Form_Model = R_eFormModel.PopUp Then
								Me.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)

								If _Button IsNot Nothing Then
									If TypeOf _Button Is R_PopUp Then

										If DirectCast(_Button, R_PopUp).R_WithLock Then
											loOwner.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
										End If

									Else
										If DirectCast(_Button, R_IPopup).R_WithLock Then
											loOwner.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
										End If
									End If
								End If
							End If

							' Email close follows the popup rule, with the button read as
							' R_EmailTemplateButton.
							If _Form_Model = R_eFormModel.Email Then
								Me.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)

								If _Button IsNot Nothing Then
									If DirectCast(_Button, R_EmailTemplateButton).R_WithLock Then
										loOwner.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
									End If
								End If
							End If
						End If

						loOwner.Select()
						loOwner = Nothing
					End If
				Else
					'RunProg
					If TypeOf Me Is R_FormBase Then
						' A form without an owner unlocks its current data directly, whatever
						' R_FindWithLock says; errors from handlers are ignored.
						If _oConductorHeader IsNot Nothing Then
							If _oConductorHeader.R_GetCurrentData() IsNot Nothing Then
								Dim llRtn As Boolean = False
								Try
									R_LockUnlockSub(R_eLockUnlock.Unlock, _oConductorHeader.R_CloneCurrentData(), llRtn)
								Catch ex As Exception

								End Try

							End If
						End If

						If _Form_Model = R_eFormModel.RunProg Then

							' RunProg return needs both the opening button and the owner set with
							' _SetRunProgOwner, plus a RadDock nine levels up.
							If _Button IsNot Nothing And _RunProgOwner IsNot Nothing Then
								If Me.FindForm.Parent.Parent.Parent.Parent.Parent.Parent.Parent.Parent.Parent IsNot Nothing Then
									Dim loDock = TryCast(Me.FindForm.Parent.Parent.Parent.Parent.Parent.Parent.Parent.Parent.Parent, RadDock)

									If loDock IsNot Nothing Then
										'Return to previous form who call this RunProg window
										Try

											Dim loParentDocumentWindow As R_DocumentWindow = Nothing

											' A MainForm owner is told at once. For a Detail
											' owner, the return happens only if a dock window
											' whose name contains "DockWindowParent" plus the
											' owner's owner's name exists; for a RunProg owner the
											' name used is its own. Other owner models get no
											' return event.
											If _RunProgOwner.R_FormModel = R_eFormModel.MainForm Then
												'If form model is MainForm, then the owner is the Document Window Tab
												_RunProgOwner._ReturnFromRunProg(Me, _Button)

											ElseIf _RunProgOwner.R_FormModel = R_eFormModel.Detail Then
												'If form model is Detail, then the owner is the Document Window Form
												If _RunProgOwner.Owner IsNot Nothing Then
													loParentDocumentWindow = CType(loDock.DockWindows.Where(Function(x) x.Name.Contains("DockWindowParent" & _RunProgOwner.Owner.Name.Trim)).FirstOrDefault, R_DocumentWindow)
												End If

											ElseIf _RunProgOwner.R_FormModel = R_eFormModel.RunProg Then
												'If for modal is RunProg, then the owner is the Document Window
												If _RunProgOwner IsNot Nothing Then
													loParentDocumentWindow = CType(loDock.DockWindows.Where(Function(x) x.Name.Contains("DockWindowParent" & _RunProgOwner.Name.Trim)).FirstOrDefault, R_DocumentWindow)
												End If
											End If

											If loParentDocumentWindow IsNot Nothing Then
												_RunProgOwner._ReturnFromRunProg(Me, _Button)
											End If
										Catch ex As Exception
											'do nothing
										End Try
									End If

								End If
							End If
						ElseIf _Form_Model = R_eFormModel.PopUp Then

							' An ownerless popup uses _PopupOwner. It unlocks that owner if the
							' button asks for locking, then hands the owner's stored popup result
							' and entity, set through R_SetResultPopupForm, to the button's
							' _After_Open_Form.
							If _Button IsNot Nothing And _PopupOwner IsNot Nothing Then
								If (DirectCast(_Button, R_PopUp).R_WithLock) Then
									_PopupOwner.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
								End If

								DirectCast(_Button, R_PopUp)._After_Open_Form(_PopupOwner.R_PopUpResult, _PopupOwner.R_PopUpEntityResult)
							End If

							_PopupOwner.Enabled = True

						End If
					End If

				End If
				'lock when document window has close successfully

				_lIsClose = True

			Else
				'cancel closing
				_lIsClose = False
			End If

		Catch ex As Exception
			' Any exception during closing cancels the close and is shown, so a failed unlock or a
			' bad cast keeps the form open.
			loEx.Add(ex)
			e.Cancel = True
		End Try

		If loEx.Haserror Then
			R_DisplayException(loEx)
		End If

	End Sub

	''' <summary>
	''' Set by _SetRunProgOwner; it is only read in the RunProg branch of _Closing.
	''' </summary>
	Private _RunProgOwner As R_FormBase = Nothing

	Friend Sub _SetRunProgOwner(poForm As R_FormBase)
		_RunProgOwner = poForm
	End Sub

	Friend Sub _SetPopupOwner(poPopupOwner As R_FormBase)
		_PopupOwner = poPopupOwner
	End Sub

	Friend Sub _SetIsCloseFromDetail(plIsCloseFromDetail As Boolean)
		_IsCloseFromDetail = plIsCloseFromDetail
	End Sub

	Friend Sub R_Closed(e As DockWindowEventArgs, poOwnerForm As R_FormBase)
		' Raised from outside with the dock window's event args, after the dock window has closed.
		RaiseEvent R_FormClosed(e, poOwnerForm)
	End Sub

	Friend Sub _EnableControlInquiry()
		' Only direct children in Me.Controls are scanned, so R_RadButton controls nested inside
		' panels keep their current Enabled state.
		Dim loButton = From x As Control In Me.Controls.Cast(Of Control)()
						   Where TypeOf x Is R_RadButton

		For Each loButtonItem As R_RadButton In loButton
			loButtonItem.Enabled = loButtonItem.R_EnableOnInquiry
		Next

	End Sub

	Friend Sub _RemoveFromOwnedForm(poForm As R_FormBase)
		_OwnedForms.Remove(poForm)
	End Sub

	''' <summary>
	''' Use this to receive parameter in Master Form
	''' </summary>
	''' <param name="poParameter"></param>
	''' <param name="peFormModel"></param>
	''' <param name="poButton"></param>
	Friend Sub _InitFromMaster(poParameter As Object, peFormModel As R_eFormModel, poButton As RadButton, Optional poGridLookUp As R_RadGridView = Nothing)

		' Order matters: the grid lookup is replaced only when one is supplied, and the model and
		' button are set before R_Init_From_Master so handlers can read them. R_FormParameter is
		' stored only after the handlers run, so during the event it still holds the previous
		' value. If a handler throws, the parameter and icon steps are skipped and the error is
		' displayed.
		Dim loEx As New R_Exception
		Try

			'Set Form Model
			If poGridLookUp IsNot Nothing Then
				_oGridLookUp = poGridLookUp
			End If

			_Form_Model = peFormModel

			'Set Action Button
			_ActionButton = poButton

			If _ActionButton IsNot Nothing Then
				_Button = CType(_ActionButton, RadButton)
			End If

			'Call Event handler that form will be processing parameter data passed from parent
			RaiseEvent R_Init_From_Master(poParameter)

			'Set and Save Form Parameter
			_FormParameter = poParameter

			Dim lcIconImage As String
			' If the ImgIcon setting is missing, the path below ends at the Image folder itself;
			' File.Exists returns False for a folder, so the built-in icon is used.
			lcIconImage = Configuration.ConfigurationManager.AppSettings("ImgIcon")

			Dim lcIconPath As String = Application.StartupPath & "\Image\" & lcIconImage

			If IO.File.Exists(lcIconPath) Then
				Me.Icon = New Icon(lcIconPath)
			Else
				Me.Icon = My.Resources.Resources.icon

			End If

		Catch ex As Exception
			loEx.Add(ex)

		End Try

		If loEx.Haserror Then
			R_DisplayException(loEx)
		End If
	End Sub

	'Sub _R_Init_From_Master Form
	Private Sub R_InitFromMaster(poParameter As Object, peFormModel As R_eFormModel, poButton As RadButton, Optional poGridLookUp As R_RadGridView = Nothing) Implements R_IFormBase._InitFromMaster
		_InitFromMaster(poParameter, peFormModel, poButton, poGridLookUp)
	End Sub

	Friend Sub _InitFromMasterItem(poParameter As Object, peFormModel As R_eFormModel, poButton As R_RadMenuButtonItem, Optional poGridLookUp As R_RadGridView = Nothing)

		' Same sequence as _InitFromMaster for a menu button item, but without the icon step.
		' _Button is left untouched here, so _Closing skips owner-return logic unless a RadButton
		' was set earlier.
		Dim loEx As New R_Exception
		Try

			'Set Form Model
			If poGridLookUp IsNot Nothing Then
				_oGridLookUp = poGridLookUp
			End If

			_Form_Model = peFormModel

			'Set Action Button
			_ActionButtonItem = poButton

			If _ActionButtonItem IsNot Nothing Then
				_ButtonItem = CType(_ActionButtonItem, RadMenuButtonItem)
			End If

			'Call Event handler that form will be processing parameter data passed from parent
			RaiseEvent R_Init_From_Master(poParameter)

			'Set and Save Form Parameter
			_FormParameter = poParameter

		Catch ex As Exception
			loEx.Add(ex)

		End Try

		If loEx.Haserror Then
			R_DisplayException(loEx)
		End If
	End Sub


	''' <summary>
	''' Call this command to return from detail form to parent form
	''' </summary>
	''' <param name="poOwnedForm"></param>
	Private Sub _ReturnFromDetail(poOwnedForm As R_FormBase, poButton As RadButton) Implements R_IFormBase._ReturnFromDetail
		' Called from _Closing only when _Button is set, so the button's name is always available
		' here.
		RaiseEvent R_Return_From_Detail(poOwnedForm, poButton.Name)
	End Sub

	'Sub R_Return_From_View
	Private Sub _ReturnFromView(poOwnedForm As R_FormBase, poButton As RadButton) Implements R_IFormBase._ReturnFromView
		RaiseEvent R_Return_From_View(poOwnedForm, poButton.Name)
	End Sub

	'Sub R_Return_From_Print Form
	Private Sub _ReturnFromPrint(poOwnedForm As R_FormBase, poButton As RadButton) Implements R_IFormBase._ReturnFromPrint
		RaiseEvent R_Return_From_Print(poOwnedForm, poButton.Name)
	End Sub

	'Sub R_Return_From_RunForm
	Friend Sub _ReturnFromRunForm(poOwnedForm As R_FormBase, poButton As RadButton)
		' This runs on the owner, so the FindForm call that follows closes the owner form itself
		' after its handlers have run.
		RaiseEvent R_Return_From_RunForm(poOwnedForm, poButton.Name)
		Me.FindForm.Close()
	End Sub

	'Sub Run_From_RunForm
	Private Sub R_ReturnFromRunForm(poOwnedForm As R_FormBase, poButton As RadButton) Implements R_IFormBase._ReturnFromRunForm
		_ReturnFromRunForm(poOwnedForm, poButton)
	End Sub

	'Sub R_Return_From_RunProg
	Private Sub _ReturnFromRunProg(poOwnedForm As R_FormBase, poButton As RadButton) Implements R_IFormBase._ReturnFromRunProg
		RaiseEvent R_Return_From_RunProg(poOwnedForm, poButton.Name)
	End Sub

	'Sub R_Return_From_Inquiry
	Private Sub _ReturnFromInquiry(poOwnedForm As R_FormBase, poButton As RadButton) Implements R_IFormBase._ReturnFromInquiry
		RaiseEvent R_Return_From_Inquiry(poOwnedForm, poButton.Name)
	End Sub

	''' <summary>
	''' Custom Validation before open new form from existing form
	''' </summary>
	''' <param name="plCancel">Flag to Cancel Open Form</param>
	Friend Sub _ValidationOpenForm(ByRef plCancel As Boolean, ByRef poError As R_Exception)
		' Handlers report through the ByRef arguments: setting the flag to True cancels the open,
		' and errors go into poError for the caller to inspect.
		RaiseEvent R_ValidationOpenForm(plCancel, poError)
	End Sub

	Private Sub R_IFormBase_ValidationOpenForm(ByRef plCancel As Boolean, ByRef poError As R_Exception) Implements R_IFormBase._ValidationOpenForm
		_ValidationOpenForm(plCancel, poError)
	End Sub

	Friend Sub _InitPredefine()
		RaiseEvent R_InitPredefine()
	End Sub

	Private Sub R_IFormBase_InitPredefine() Implements R_IFormBase._InitPredefine
		_InitPredefine()
	End Sub

	'Form that call this method should be predefined form type
	Friend Sub _ReturnFromPredefined(poOwnedForm As R_FormBase)
		' Errors thrown by return handlers are displayed here instead of reaching the predefined
		' form that made the call.
		Dim loEx As New R_Exception
		Try
			RaiseEvent R_Return_From_Predefined(poOwnedForm)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		If loEx.Haserror Then
			R_DisplayException(loEx)
		End If
	End Sub

	Friend Sub _ValidationOpenPopupForm(poParameter As Object, ByRef plCancel As Boolean)
		Dim loEx As New R_Exception

		Try
			' Any handler error is displayed, and the ByRef flag keeps whatever value a handler
			' set before it failed.
			RaiseEvent R_ValidationOpenPopupForm(poParameter, plCancel)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		If loEx.Haserror Then
			R_DisplayException(loEx)
		End If
	End Sub

	Private Function R_GetActionButton() As Object Implements R_IFormBase._getActionButton
		Return _ActionButton
	End Function

	Private Function R_GetFormModel() As R_eFormModel Implements R_IFormBase._getFormModel
		Return _Form_Model
	End Function

	Private Function R_GetGridLookUp() As R_RadGridView Implements R_IFormBase._getGridLookUp
		Return _oGridLookUp
	End Function

	Public Event R_Init_From_Master(poParameter As Object)
	Public Event R_Return_From_Detail(poOwnedForm As R_FormBase, pcButtonName As String)
	Public Event R_Return_From_View(poOwnedForm As R_FormBase, pcButtonName As String)
	Public Event R_Return_From_Print(poOwnedForm As R_FormBase, pcButtonName As String)
	Public Event R_Return_From_RunForm(poOwnedForm As R_FormBase, pcButtonName As String)
	Public Event R_Return_From_RunProg(poOwnedForm As R_FormBase, pcButtonName As String)
	Public Event R_Return_From_Inquiry(poOwnedForm As R_FormBase, pcButtonName As String)
	Public Event R_LockUnlock(peLockUnlock As R_eLockUnlock, poEntity As Object, ByRef plSuccessLockUnlock As Boolean)
	Public Event R_FormClosing(ByRef e As Object)
	Public Event R_ValidationOpenForm(ByRef plValid As Boolean, ByRef poError As R_Exception)
	Public Event R_InitPredefine()
	Public Event R_Return_From_Predefined(poOwnedForm As R_FormBase)
	Public Event R_FormClosed(e As DockWindowEventArgs, poOwnerForm As R_FormBase)
	Public Event R_ValidationOpenPopupForm(poParameter As Object, ByRef plValid As Boolean)
	Public Event R_FunctionKeyDown(sender As Object, e As R_KeyEventArgs)

	Private Sub R_FormBase_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' On application exit all of _Closing is skipped: no confirmation, no unlock and no return
		' events.
		If e.CloseReason = CloseReason.ApplicationExitCall Then

		Else
			_Closing(e)
		End If
	End Sub

	Private Sub R_FormBase_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		Dim loEx As New R_Exception
		' Only the first two letters of the UI culture are used, for example "en" from "en-US".
		Dim lcCulture As String = R_GlobalVar.CultureUI.ToString.Substring(0, 2)

		Try
			If String.IsNullOrWhiteSpace(_cHelpNamespace) Then
				R_RadMessageBox.Show(R_ExternalException.R_GetClassError("EFC049", "", "", "").ErrDescp, R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "_Help", Nothing, "R_FrontEnd_msgrsc"), MessageBoxButtons.OK)
			Else
				' The trailing slash is added once and stored back, so later requests do not add
				' another.
				_cHelpNamespace = _cHelpNamespace & If(_cHelpNamespace.Last = "/", "", "/")
				Dim lcPath As String
				' LoginForm and Menu use a flat layout: namespace, culture, then R_HelpFile plus
				' ".htm".
				If Me.GetType.Name = "LoginForm" Or Me.GetType.Name = "Menu" Then
					lcPath = _cHelpNamespace & String.Join("/", lcCulture, R_HelpFile) & ".htm"
				Else
					' Without an explicit help file, lookup-like forms borrow the program id of
					' their owner's document window. Print forms show no help at all, and other
					' forms use their own window's program id.
					If String.IsNullOrWhiteSpace(R_HelpFile) Then
						If R_FormModel = R_eFormModel.LookUp Or R_FormModel = R_eFormModel.LookUpGrid Or R_FormModel = R_eFormModel.Find Or R_FormModel = R_eFormModel.PopUp Then
							Dim loForm As R_FormBase = TryCast(Me.Owner, R_FormBase)
							If loForm IsNot Nothing Then
								R_HelpFile = CType(loForm.R_DockParent.Parent, R_DocumentWindow).R_ProgramId
							End If


						ElseIf R_FormModel = R_eFormModel.Print Then
							Exit Try
						Else
							R_HelpFile = CType(R_DockParent.Parent, R_DocumentWindow).R_ProgramId
						End If
					End If

					' The program id supplies the folders: for "ABC123" and culture "en", the path
					' is "en/AB/C/ABC123.htm". A help file shorter than three characters throws
					' here and the error is shown.
					Dim lcPath1 As String = R_HelpFile.Substring(0, 2)
					Dim lcPath2 As String = R_HelpFile.Substring(2, 1)
					Dim lcHelpWithDirectory As Boolean = False
					Try
						' A missing or unparsable setting throws while converting to Boolean and
						' leaves the flag False. When it is True, the file sits in its own folder,
						' as in "en/AB/C/ABC123/ABC123.htm".
						lcHelpWithDirectory = Configuration.ConfigurationManager.AppSettings("R_HelpWithDirectory")
					Catch ex As Exception

					End Try
					If lcHelpWithDirectory Then
						lcPath = _cHelpNamespace & String.Join("/", lcCulture, lcPath1, lcPath2, R_HelpFile, R_HelpFile) & ".htm"
					Else
						lcPath = _cHelpNamespace & String.Join("/", lcCulture, lcPath1, lcPath2, R_HelpFile) & ".htm"
					End If
				End If
				Help.ShowHelp(Me, lcPath, HelpNavigator.Topic)
			End If
		Catch ex As Exception
			loEx.Add(ex)
		End Try
		If loEx.Haserror Then
			R_DisplayException(loEx)
		End If
	End Sub

	Private Sub R_FormBase_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
		If Not DesignMode Then
			' Settings are read only at run time; KeyPreview lets the form see Escape and function
			' keys before its child controls do.
			_cHelpNamespace = Configuration.ConfigurationManager.AppSettings("R_HelpNamespace")
			'ini buat handle event key esc
			Me.KeyPreview = True
		End If
	End Sub

	Private Sub R_FormBase_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
		Dim loInputActive As R_FormBase = CType(sender, R_FormBase)

		' Escape is ignored while CRUD editing is active. Otherwise the close route depends on the
		' model: main and RunProg forms close their whole program window after R_CanClose,
		' dock-hosted children close their dock window, and popup or lookup forms close directly.
		If e.KeyCode = Keys.Escape And Not loInputActive._IsCRUDActive Then
			If loInputActive._Form_Model = R_eFormModel.MainForm Or loInputActive._Form_Model = R_eFormModel.RunProg Then

				R_CloseProgram()

			ElseIf loInputActive._Form_Model = R_eFormModel.Detail Or loInputActive._Form_Model = R_eFormModel.RunForm Or loInputActive._Form_Model = R_eFormModel.View Or loInputActive._Form_Model = R_eFormModel.Inquiry Then
				R_CloseDock()

			ElseIf loInputActive.R_FormModel = R_eFormModel.PopUp Or loInputActive._Form_Model = R_eFormModel.LookUp Or loInputActive._Form_Model = R_eFormModel.LookUpGrid Or loInputActive._Form_Model = R_eFormModel.Find Then
				Me.Close()
			Else
				'Do Nothing

			End If

		End If

		' With Windows Forms key codes from F1 at 112 to F12 at 123, this range passes F2 through
		' F12; F1 is left to HelpRequested.
		If e.KeyValue > 112 And e.KeyValue < 124 Then
			R_OnFunctionKeyDown(e)
		End If

		loInputActive = Nothing
	End Sub

	Private Sub R_FormBase_Load(sender As Object, e As EventArgs) Handles Me.Load
		' Lookup and popup style forms cannot be maximized.
		If _Form_Model = R_eFormModel.LookUp Or _Form_Model = R_eFormModel.PopUp Or _Form_Model = R_eFormModel.PopUpGrid Then
			Me.MaximizeBox = False
		End If
	End Sub

	Protected Overridable Sub R_OnFunctionKeyDown(ByRef e As KeyEventArgs)
		' The key args are wrapped so handlers get R_KeyEventArgs. Derived forms can override this
		' method, and handler errors are displayed instead of propagated.
		Dim loEvent As R_KeyEventArgs = New R_KeyEventArgs(e)
		Dim loEx As R_Exception = New R_Exception
		Try
			RaiseEvent R_FunctionKeyDown(Me, loEvent)
		Catch ex As Exception
			loEx.Add(ex)
		End Try

		If loEx.Haserror Then
			R_DisplayException(loEx)
		End If
	End Sub

	Public Sub New()

		' This call is required by the designer.
		Me.SuspendLayout()
		Me.InitializeComponent()
		Me.ResumeLayout(True)
		' LicenseManager.Validate checks the class against the provider named in its
		' LicenseProvider attribute and throws LicenseException when no valid license is granted,
		' so construction fails.
		loLicense = DirectCast(LicenseManager.Validate(GetType(R_FormBase), Me), R_License)
		Me.StartPosition = FormStartPosition.CenterScreen
	End Sub

	Public Sub R_SetResultPopupForm(poEntityResult As Object, poResult As DialogResult)
		' Applies only to a PopUp form with a popup owner; the stored values are what the
		' ownerless popup branch of _Closing passes to _After_Open_Form.
		If Not R_PopupOwner Is Nothing Then
			If Me.R_FormModel = R_eFormModel.PopUp Then
				R_PopupOwner.R_SetPopUpEntityResult(poEntityResult)
				R_PopupOwner.R_SetPopUpResult(poResult)
			End If
		End If
	End Sub

	Public Sub R_Dispose()
		Me.Dispose()
		' The second collection reclaims objects whose finalizers ran during the wait.
		GC.Collect()
		GC.WaitForPendingFinalizers()
		GC.Collect()
	End Sub

End Class
