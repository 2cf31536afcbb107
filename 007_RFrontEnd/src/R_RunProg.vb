' Runs a program screen inside a new tab of the host form's dock when the button is clicked. The
' click handler gets the target form and a parameter from the R_Before_Open_Form event and checks
' the form against the global program access list. It replaces any tab already open for that
' program, then calls CreateProgram. CreateProgram nests the form, and any predefined dock forms,
' in a TemplateProgram inside one outer tab. The fields goRadDock, loDockWindowParent,
' loTemplateProgram and loDockWindowChild are shared between the two and reset on each click.
' Option Compare Text makes the = comparisons below case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports R_Common
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Docking

<ToolboxBitmap(GetType(RadButton))>
Partial Public Class R_RunProg
    Inherits R_RadButton
    <Browsable(False)>
    <Obsolete("No use again")>
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(True)>
    Public Property R_Run_As_Modal As Boolean = True
    <Browsable(False)>
    <Obsolete("Not used again!")>
    <Category("Sollania FrontEnd Library")>
    <Description("Set title form")>
    Public Property R_Title As String

    ''' <summary>
    ''' Backing field for R_IsFromMenu. When True, the form must appear in the access list and that
    ''' entry supplies ID, name and access. When False, the form must not appear there, and the
    ''' R_AccessAndProgram_RunProg_Form handler supplies those values instead.
    ''' </summary>
    Private _IsFromMenu As Boolean = True
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(True)>
    Public Property R_IsFromMenu As Boolean
        Get
            Return _IsFromMenu
        End Get
        Set(value As Boolean)
            _IsFromMenu = value
        End Set
    End Property
    ''' <summary>
    ''' Set from the host form on each click and used by CreateProgram to add the outer tab.
    ''' </summary>
    Private goRadDock As RadDock
    ''' <summary>
    ''' The outer tab for the current program. The click handler's Finally activates whatever this
    ''' holds.
    ''' </summary>
    Private loDockWindowParent As R_DocumentWindow
    Private loTemplateProgram As TemplateProgram
    Private loDockWindowChild As R_DocumentWindow

    ''' <summary>
    ''' Errors from any stage are gathered in loEx and shown once at the end, so a click never
    ''' throws out of the handler.
    ''' </summary>
    Private Sub R_RunProg_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim loTargetForm As R_FormBase = Nothing
        Dim loParameter As Object = Nothing
        Dim loProgramListDataFiltered As New List(Of R_RunProgMenuProgramAccessDTO)
        ' Typed Object, so the loop below binds late. An element lacking any of the six properties
        ' raises an error, which the outer Catch collects.
        Dim loProgramListData As Object = R_GlobalVar.ProgramAccessDTOList
        Dim loEx As New R_Exception
        ' Default access list passed by reference to the program handler in non-menu mode. The
        ' handler may replace it.
        Dim lcAccessId As String = "A,U,D,P,V"
        Dim lcProgramId As String = ""
        Dim lcProgramName As String = ""

        Try
            ' The handler returns the form and parameter by reference. If it leaves the form as
            ' Nothing, the click does nothing.
            RaiseEvent R_Before_Open_Form(loTargetForm, loParameter)
            If loTargetForm IsNot Nothing Then
                Dim loProgramAccessDTO As R_RunProgMenuProgramAccessDTO

                For Each loData In loProgramListData
                    loProgramListDataFiltered.Add(New R_RunProgMenuProgramAccessDTO With {.CCOMPANY_ID = loData.CCOMPANY_ID,
                            .CMENU_ID = loData.CMENU_ID,
                            .CPROGRAM_ID = loData.CPROGRAM_ID,
                            .CACCESS_ID = loData.CACCESS_ID,
                            .CPROGRAM_NAME = loData.CPROGRAM_NAME,
                            .CTOOL_TIP = loData.CTOOL_TIP
                        })
                Next

                ' Case-insensitive match of the program ID against the form's Name. With
                ' duplicates, the first entry wins.
                loProgramAccessDTO = loProgramListDataFiltered.Where(Function(x) x.CPROGRAM_ID = loTargetForm.Name).FirstOrDefault
                If _IsFromMenu Then
                    If loProgramAccessDTO Is Nothing Then
                        Throw New Exception(R_ExternalException.R_GetClassError("EFC052").ErrDescp) 'FW ini untuk menu ke master file F3
                    End If
                Else
                    If loProgramAccessDTO IsNot Nothing Then
                        Throw New Exception(R_ExternalException.R_GetClassError("EFC052").ErrDescp) 'FW ini untuk menu ke master file F3
                    End If
                End If

                ' The button must sit on an R_FormBase. Otherwise the cast or the null lookup
                ' fails and the outer Catch reports it.
                goRadDock = CType(Me.FindForm, R_FormBase).R_DockMenu
                ' Cleared so the Finally below cannot activate a tab left over from an earlier
                ' click.
                loDockWindowParent = Nothing
                Try
                    If _IsFromMenu Then
                        lcProgramId = loProgramAccessDTO.CPROGRAM_ID.Trim
                        lcProgramName = loProgramAccessDTO.CPROGRAM_NAME.Trim
                    Else
                        RaiseEvent R_AccessAndProgram_RunProg_Form(lcAccessId, lcProgramId, lcProgramName)
                        If String.IsNullOrWhiteSpace(lcProgramId) Or String.IsNullOrWhiteSpace(lcProgramName) Then
                            Throw New Exception(R_ExternalException.R_GetClassError("EFC056").ErrDescp)
                        End If
                    End If

                    ' The key matches the Name that CreateProgram gives the outer tab. When no
                    ' such tab is open, the lookup raises KeyNotFoundException, which sends
                    ' control to the first-open branch below.
                    loDockWindowParent = goRadDock.DockWindows("DockWindowParent" + lcProgramId.Trim + lcProgramName.Trim)
                    Dim llValid As Boolean = True
                    ' The form can veto opening by setting llValid to False and adding its errors
                    ' to loEx.
                    loTargetForm._ValidationOpenForm(llValid, loEx)
                    If llValid Then
                        ' Closing the existing tab before rebuilding means reopening a program
                        ' replaces its tab rather than duplicating it.
                        goRadDock.CloseWindow(loDockWindowParent)
                        If _IsFromMenu Then
                            CreateProgram(loTargetForm, loProgramAccessDTO, loParameter)
                        Else
                            CreateProgram(loTargetForm, loParameter, lcAccessId, lcProgramId, lcProgramName)
                        End If
                    End If

                Catch ex As KeyNotFoundException
                    ' First-open path: same validation, but there is no tab to close.
                    ' loDockWindowParent stays Nothing unless CreateProgram runs.
                    Dim llValid As Boolean = True
                    loTargetForm._ValidationOpenForm(llValid, loEx)
                    If llValid Then
                        If _IsFromMenu Then
                            CreateProgram(loTargetForm, loProgramAccessDTO, loParameter)
                        Else
                            RaiseEvent R_AccessAndProgram_RunProg_Form(lcAccessId, lcProgramId, lcProgramName)
                            CreateProgram(loTargetForm, loParameter, lcAccessId, lcProgramId, lcProgramName)
                        End If
                    End If
                Catch ex As Exception
                    ' Other failures, including a blank ID or name in non-menu mode, are
                    ' collected. The Finally still runs.
                    loEx.Add(ex)
                Finally
                    ' Runs on every path, activating the window loDockWindowParent holds, if any.
                    ' After CreateProgram, that is the newly added tab.
                    If loDockWindowParent IsNot Nothing Then
                        goRadDock.ActiveWindow = loDockWindowParent
                    End If
                End Try
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            ' Errors are shown only through the host form, so a button not on a form reports
            ' nothing.
            If Me.FindForm IsNot Nothing Then
                CType(Me.FindForm, R_FormBase).R_DisplayException(loEx)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the outer tab holding a TemplateProgram, whose inner dock gets the program form's tab
    ''' and then one tab per predefined dock. The outer tab is added to goRadDock last, after all
    ''' inner tabs exist.
    ''' </summary>
    Private Sub CreateProgram(poTargetForm As R_FormBase, poProgData As Object, poParameter As Object)
        Dim lcAccess As String = ""
        Dim loProgramAccessDTO As R_RunProgMenuProgramAccessDTO

        loProgramAccessDTO = CType(poProgData, R_RunProgMenuProgramAccessDTO)

        ' Assigned to the shared field so the click handler's Finally activates this new tab.
        loDockWindowParent = New R_DocumentWindow
        loDockWindowParent.Name = "DockWindowParent" + loProgramAccessDTO.CPROGRAM_ID.Trim + loProgramAccessDTO.CPROGRAM_NAME.Trim

        CType(goRadDock, Control).BringToFront()
        loDockWindowParent.Text = loProgramAccessDTO.CPROGRAM_NAME
        loDockWindowParent.R_ProgramId = loProgramAccessDTO.CPROGRAM_ID.Trim
        loDockWindowParent.ToolTipText = loProgramAccessDTO.CTOOL_TIP
        loDockWindowParent.R_IsRunProgDockWindow = True
        ' Hosted borderless and non-top-level so it fills the outer tab as a child control. Its
        ' RadDockTemplate holds the inner tabs.
        loTemplateProgram = New TemplateProgram
        loTemplateProgram.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        loTemplateProgram.TopLevel = False
        loTemplateProgram.Dock = DockStyle.Fill
        loDockWindowParent.Controls.Add(loTemplateProgram)
        loTemplateProgram.Show()


        loDockWindowChild = New R_DocumentWindow
        loDockWindowChild.Name = "DockWindow" + poTargetForm.Text.Trim
        ' Uses the form's own header title when one is set, else the program name.
        loDockWindowChild.Text = If(String.IsNullOrEmpty(poTargetForm.R_HeaderTitle), loProgramAccessDTO.CPROGRAM_NAME, poTargetForm.R_HeaderTitle)

        ' Each letter is tested on its own with case-sensitive Contains, then rejoined in the
        ' order A,U,D,P,V. For example, "V,A" gives ",A,V" (Join with the empty start adds a
        ' leading comma).
        If loProgramAccessDTO.CACCESS_ID.Contains("A") Then
            lcAccess = String.Join(",", lcAccess, "A")
        End If
        If loProgramAccessDTO.CACCESS_ID.Contains("U") Then
            lcAccess = String.Join(",", lcAccess, "U")
        End If
        If loProgramAccessDTO.CACCESS_ID.Contains("D") Then
            lcAccess = String.Join(",", lcAccess, "D")
        End If
        If loProgramAccessDTO.CACCESS_ID.Contains("P") Then
            lcAccess = String.Join(",", lcAccess, "P")
        End If
        If loProgramAccessDTO.CACCESS_ID.Contains("V") Then
            lcAccess = String.Join(",", lcAccess, "V")
        End If
        ' No recognised letter falls back to view-only.
        If lcAccess = "" Then lcAccess = "V"

        ' Inside an inquiry form, the opened program is always view-only, whatever the access list
        ' says.
        If CType(Me.FindForm, R_FormBase).R_IsInquiryForm Then
            lcAccess = "V"
        End If


        ' The target form must implement R_IFormAccess or this cast throws.
        With CType(poTargetForm, R_IFormAccess)
            ._SetAccess(lcAccess)
        End With
        poTargetForm.FormBorderStyle = FormBorderStyle.None
        poTargetForm.TopLevel = False
        poTargetForm.Dock = DockStyle.None
        poTargetForm._SetRunProgOwner(CType(Me.FindForm, R_FormBase))
        loDockWindowChild.Controls.Add(poTargetForm)
        loDockWindowChild.R_Form = poTargetForm
        loDockWindowChild.AutoScroll = True


        If CType(Me.FindForm, R_FormBase).R_IsInquiryForm Then
            poTargetForm.R_InquiryOwner = CType(Me.FindForm, R_FormBase)
            poTargetForm._IsInquiryForm = True
            poTargetForm._EnableControlInquiry()
        End If
        poTargetForm._InitFromMaster(poParameter, R_eFormModel.RunProg, Me, Nothing)

        Dim loParam As Object = Nothing
        If Not poTargetForm.R_Components Is Nothing Then
            If TypeOf (poTargetForm.R_Components) Is System.ComponentModel.Container Then
                ' Each R_RunForm component swaps out the hosted form for the one its
                ' _BeforeOpenForm returns. poTargetForm is set to Nothing first so the component
                ' receives Nothing by reference. It gets a copy of the access string, so narrowing
                ' it leaves lcAccess unchanged for the predefined docks.
                For Each loCtrl In CType(poTargetForm.R_Components, System.ComponentModel.Container).Components
                    If TypeOf loCtrl Is R_RunForm Then

                        loDockWindowChild.Controls.Remove(poTargetForm)
                        loDockWindowChild.R_Form = Nothing
                        poTargetForm = Nothing
                        Dim lcFormAccess As String = lcAccess
                        CType(loCtrl, R_RunForm)._AccessOpenForm(lcFormAccess)
                        CType(loCtrl, R_RunForm)._BeforeOpenForm(poTargetForm, loParam)
                        CType(poTargetForm, R_IFormAccess)._SetAccess(lcFormAccess)
                        poTargetForm.FormBorderStyle = FormBorderStyle.None
                        poTargetForm.TopLevel = False
                        poTargetForm.Dock = DockStyle.Fill
                        loDockWindowChild.Controls.Add(poTargetForm)
                        loDockWindowChild.R_Form = poTargetForm
                        loDockWindowChild.AutoScroll = True

                        CType(poTargetForm, R_IFormBase)._InitFromMaster(loParam, R_eFormModel.RunProg, Me)
                    End If
                Next

            End If
        End If
        ' Shows whichever form ended up hosted, the original or its replacement.
        poTargetForm.Show()

        ' Added before the predefined tabs, so the program form is the first inner tab.
        loTemplateProgram.RadDockTemplate.AddDocument(loDockWindowChild)

        Dim lcPredefMultiple As List(Of R_PredefinedDTO)
        If poTargetForm.R_Components IsNot Nothing Then

            lcPredefMultiple = New List(Of R_PredefinedDTO)
            ReadComponents(poTargetForm, lcPredefMultiple, lcAccess)
            If lcPredefMultiple.Count > 0 Then
                loDockWindowChild.R_IsPredefined = True
                ' Sorted ascending by R_DockIndex. OrderBy is stable, so equal indexes keep
                ' component order.
                Dim loSortedPredefined As IEnumerable(Of R_PredefinedDock) = lcPredefMultiple.OrderBy(Function(p) p.lnIndex).Select(Function(p) p.loPredefineDock)
                For Each loPred As R_PredefinedDock In loSortedPredefined
                    Dim loFormPred As R_FormBase = Nothing
                    ' A component that yields no form is skipped and gets no tab.
                    loPred.R_GetInstance(loFormPred)
                    If Not loFormPred Is Nothing Then
                        Dim loDockWindowPred As New R_DocumentWindow
                        loDockWindowPred.Name = "DockWindow" + loPred.R_HeaderTitle.ToString.Trim
                        loDockWindowPred.Text = loPred.R_HeaderTitle.ToString.Trim
                        loDockWindowPred.R_IsPredefined = True
                        loDockWindowPred.R_Form = loFormPred
                        loDockWindowPred.R_PredefinedDockComponent = loPred
                        loDockWindowPred.AllowedDockState = Telerik.WinControls.UI.Docking.AllowedDockState.TabbedDocument

                        loFormPred.FormBorderStyle = FormBorderStyle.None
                        loFormPred.TopLevel = False
                        loFormPred.Dock = DockStyle.Fill
                        loDockWindowPred.Controls.Add(loFormPred)
                        loFormPred.Show()

                        loTemplateProgram.RadDockTemplate.AddDocument(loDockWindowPred)
                    End If
                Next
            End If
        End If
        ' The outer tab joins the host dock only now, fully built.
        goRadDock.AddDocument(loDockWindowParent)
        poTargetForm._InitPredefine()

    End Sub
    ''' <summary>
    ''' Non-menu overload: builds an access row from the handler's values. A blank ID falls back to
    ''' the form's type name and a blank name to the form's Text. For example, ID "X" and name "Y"
    ''' give tooltip "X - Y". Company and menu IDs stay unset.
    ''' </summary>
    Private Sub CreateProgram(poTargetForm As R_FormBase, poParameter As Object, pcAccess As String, pcProgramId As String, pcProgramName As String)
        Dim loDataProg As New R_RunProgMenuProgramAccessDTO
        Dim lcProgramId As String = If(String.IsNullOrWhiteSpace(pcProgramId), poTargetForm.GetType.Name, pcProgramId)
        Dim lcProgramName As String = If(String.IsNullOrWhiteSpace(pcProgramName), poTargetForm.Text, pcProgramName)

        With loDataProg
            .CPROGRAM_NAME = lcProgramName
            .CTOOL_TIP = lcProgramId + " - " + lcProgramName
            .CACCESS_ID = pcAccess
            .CPROGRAM_ID = lcProgramId
        End With

        CreateProgram(poTargetForm, loDataProg, poParameter)
    End Sub

#Region "Delegate"
    ''' <summary>
    ''' Both arguments are ByRef so a handler can return the form to open and its parameter.
    ''' </summary>
    Public Delegate Sub R_Before_Open_FormEventHandler(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    Public Event R_Before_Open_Form As R_Before_Open_FormEventHandler

    ''' <summary>
    ''' A handler fills program ID and name by reference and may change the access list from its
    ''' default.
    ''' </summary>
    Public Delegate Sub R_AccessAndProgram_RunProg_FormEventHandler(ByRef pcAccessRunProg As String, ByRef pcProgramId As String, ByRef pcProgramName As String)
    Public Event R_AccessAndProgram_RunProg_Form As R_AccessAndProgram_RunProg_FormEventHandler

#End Region

#Region "Predefined Components"
    ''' <summary>
    ''' Collects every R_PredefinedDock among the form's components and binds each to the form as
    ''' its parent. When R_Components is not a Container, it is enumerated late-bound. On failure,
    ''' the error is shown, and entries added before it stay in the list.
    ''' </summary>
    Private Sub ReadComponents(poTargetForm As R_FormBase, ByRef poPredefinedList As Object, ByRef pcAccess As String)
        Dim loPredefinedList As List(Of R_PredefinedDTO) = CType(poPredefinedList, List(Of R_PredefinedDTO))
        Dim loEx As New R_Exception

        Try
            If TypeOf poTargetForm.R_Components Is System.ComponentModel.Container Then
                For Each loCtrl In CType(poTargetForm.R_Components, System.ComponentModel.Container).Components
                    If TypeOf loCtrl Is R_PredefinedDock Then
                        CType(loCtrl, R_PredefinedDock).R_SetFormParent(poTargetForm)

                        Dim loPredef As New R_PredefinedDTO
                        loPredef.loPredefineDock = CType(loCtrl, R_PredefinedDock)
                        loPredef.lnIndex = CType(loCtrl, R_PredefinedDock).R_DockIndex
                        loPredefinedList.Add(loPredef)
                    End If
                Next
            Else
                For Each loCtrl In poTargetForm.R_Components
                    If TypeOf loCtrl Is R_PredefinedDock Then
                        CType(loCtrl, R_PredefinedDock).R_SetFormParent(poTargetForm)

                        Dim loPredef As New R_PredefinedDTO
                        loPredef.loPredefineDock = CType(loCtrl, R_PredefinedDock)
                        loPredef.lnIndex = CType(loCtrl, R_PredefinedDock).R_DockIndex
                        loPredefinedList.Add(loPredef)
                    End If
                Next
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try
        If loEx.Haserror Then
            If Me.FindForm IsNot Nothing Then
                CType(Me.FindForm, R_FormBase).R_DisplayException(loEx)
            End If
        End If
    End Sub
#End Region

End Class

''' <summary>
''' Pairs a predefined dock component with the index used to order its tab.
''' </summary>
Friend Class R_PredefinedDTO
    Public Property lnIndex As Integer
    Public Property loPredefineDock As R_PredefinedDock
End Class

''' <summary>
''' One row of program access. CACCESS_ID holds the access letters that CreateProgram reads.
''' </summary>
Friend Class R_RunProgMenuProgramAccessDTO
    Public Property CCOMPANY_ID As String
    Public Property CMENU_ID As String
    Public Property CPROGRAM_ID As String
    Public Property CACCESS_ID As String
    Public Property CPROGRAM_NAME As String
    Public Property CTOOL_TIP As String
End Class
