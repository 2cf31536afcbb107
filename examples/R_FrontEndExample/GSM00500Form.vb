Imports System.ComponentModel
Imports R_Common
Imports R_FrontEnd
Imports GSM00500Common
Imports GSM00500Back
Imports Telerik.WinControls.UI

''' <summary>
''' Departments (program GSM00500): a navigator grid of the company's departments and the record of the selected
''' one, added, edited, saved and deleted through an R_Conductor whose service handlers call GSM00500Cls of 001
''' (the example doing the application server's part). The parent department is picked with an R_LookUp; the
''' department's members open in a detail tab (R_Detail) or, read-only, in a view tab (R_View).
''' </summary>
Public Class GSM00500Form
    Inherits R_FormBase

    ''' <summary>
    ''' This single instance lives as long as the form and serves every list, read, save and delete
    ''' handler below.
    ''' </summary>
    Private ReadOnly _oCls As New GSM00500Cls

#Region "Controls"
    ''' <summary>
    ''' bsDept holds the conductor's single full record, and the text boxes bind to it. bsGrid holds
    ''' the lighter GSM00500StreamingDTO rows of the list, which R_ConvertToGridEntity produces from
    ''' saved records.
    ''' </summary>
    Friend WithEvents bsDept As New BindingSource With {.DataSource = GetType(GSM00500DTO)}
    Friend WithEvents bsGrid As New BindingSource With {.DataSource = GetType(GSM00500StreamingDTO)}
    Friend WithEvents conductorDept As New R_Conductor With {.R_IsHeader = True, .R_BindingSource = bsDept}
    Friend WithEvents errDept As New R_ErrorProvider With {.R_ConductorSource = conductorDept}
    Friend WithEvents gridDept As New R_RadGridView With {.Name = "gridDept", .R_GridType = R_eGridType.Navigator, .AutoGenerateColumns = False, .Bounds = New Rectangle(10, 10, 360, 440)}
    ''' <summary>
    ''' txtCode is the only record box without R_EnableEDIT. Name, parent and level also carry that
    ''' flag.
    ''' </summary>
    Friend WithEvents txtCode As New R_RadTextBox With {.Name = "txtCode", .R_ConductorSource = conductorDept, .R_EnableADD = True}
    Friend WithEvents txtName As New R_RadTextBox With {.Name = "txtName", .R_ConductorSource = conductorDept, .R_EnableADD = True, .R_EnableEDIT = True}
    Friend WithEvents txtParent As New R_RadTextBox With {.Name = "txtParent", .R_ConductorSource = conductorDept, .R_EnableADD = True, .R_EnableEDIT = True}
    ''' <summary>
    ''' This box is not tied to the conductor. It is filled from the bound cParentDeptName and by
    ''' the look-up, which names it as its description box.
    ''' </summary>
    Friend WithEvents txtParentName As New R_RadTextBox With {.Name = "txtParentName", .ReadOnly = True}
    Friend WithEvents txtLevel As New R_RadTextBox With {.Name = "txtLevel", .R_ConductorSource = conductorDept, .R_EnableADD = True, .R_EnableEDIT = True}
    ''' <summary>
    ''' The look-up pairs the picked record's cDeptCode and cDeptName fields with txtParent and
    ''' txtParentName.
    ''' </summary>
    Friend WithEvents btnParent As New R_LookUp With {.Name = "btnParent", .R_ConductorSource = conductorDept, .R_EnableADD = True, .R_EnableEDIT = True,
        .R_TextBox_Value = txtParent, .R_TextBox_Description = txtParentName, .R_Field_Value = "cDeptCode", .R_Field_Description = "cDeptName"}
    Friend WithEvents btnAdd As New R_Add With {.Name = "btnAdd", .Text = "Add", .R_ConductorSource = conductorDept}
    Friend WithEvents btnEdit As New R_Edit With {.Name = "btnEdit", .Text = "Edit", .R_ConductorSource = conductorDept}
    Friend WithEvents btnDelete As New R_Delete With {.Name = "btnDelete", .Text = "Delete", .R_ConductorSource = conductorDept}
    Friend WithEvents btnCancel As New R_Cancel With {.Name = "btnCancel", .Text = "Cancel", .R_ConductorSource = conductorDept}
    Friend WithEvents btnSave As New R_RadButton With {.Name = "btnSave", .Text = "Save", .R_ConductorSource = conductorDept, .R_EnableADD = True, .R_EnableEDIT = True}
    ''' <summary>
    ''' Members and View carry R_EnableHASDATA, unlike the data buttons.
    ''' </summary>
    Friend WithEvents btnMembers As New R_Detail With {.Name = "btnMembers", .Text = "Members", .R_ConductorSource = conductorDept, .R_EnableHASDATA = True}
    Friend WithEvents btnView As New R_View With {.Name = "btnView", .Text = "View members", .R_ConductorSource = conductorDept, .R_EnableHASDATA = True}

    ''' <summary>Designer-style set-up: columns, bindings and places, then the end of the components' initialization.</summary>
    Public Sub New()
        ' The conductor's initialization stays open until every control, the grid included, has
        ' its source and sits on the form. Its EndInit comes last, after the grid's.
        CType(conductorDept, ISupportInitialize).BeginInit()
        gridDept.BeginInit()
        Name = "GSM00500"
        Text = "Departments"
        StartPosition = FormStartPosition.Manual
        ClientSize = New Size(820, 500)

        gridDept.R_ConductorSource = conductorDept
        gridDept.R_EnableOTHER = True
        gridDept.DataSource = bsGrid
        ' AutoGenerateColumns is False, so these two columns are the only ones the grid shows.
        gridDept.Columns.AddRange(R_TextColumn("cDeptCode", "Code", False), R_TextColumn("cDeptName", "Name", False))
        Dim liTop As Integer = 10
        ' Each tuple holds a caption, a box and a DTO field. Rows are 32 pixels apart from 10,
        ' which puts Code at 10, Name at 42, Parent at 74 and Level at 106. That is why btnParent
        ' and txtParentName sit at 74.
        For Each loRow In {Tuple.Create("Code", txtCode, "cDeptCode"), Tuple.Create("Name", txtName, "cDeptName"),
                           Tuple.Create("Parent", txtParent, "cParentDept"), Tuple.Create("Level", txtLevel, "iDeptLevel")}
            Controls.Add(New RadLabel With {.Text = loRow.Item1, .Location = New Point(390, liTop + 3)})
            loRow.Item2.SetBounds(470, liTop, 120, 22)
            ' OnPropertyChanged writes every change of Text into the current DTO at once, so
            ' validation and save read what was typed.
            loRow.Item2.DataBindings.Add("Text", bsDept, loRow.Item3, True, DataSourceUpdateMode.OnPropertyChanged)
            liTop += 32
        Next
        txtParentName.DataBindings.Add("Text", bsDept, "cParentDeptName")
        btnParent.Location = New Point(595, 74)
        txtParentName.SetBounds(630, 74, 180, 22)
        Dim liLeft As Integer = 390
        ' Five buttons, 85 pixels apart, sit at 390, 475, 560, 645 and 730. The last ends at 810,
        ' inside the 820-wide client area.
        For Each loButton As Control In {btnAdd, btnEdit, btnDelete, btnCancel, btnSave}
            loButton.SetBounds(liLeft, 150, 80, 28)
            liLeft += 85
        Next
        btnMembers.SetBounds(390, 190, 120, 28)
        btnView.SetBounds(515, 190, 120, 28)
        Controls.AddRange({gridDept, txtCode, txtName, txtParent, txtParentName, txtLevel, btnParent, btnAdd, btnEdit, btnDelete, btnCancel, btnSave, btnMembers, btnView})

        gridDept.EndInit()
        CType(conductorDept, ISupportInitialize).EndInit()
    End Sub
#End Region

#Region "Form"
    ''' <summary>Opened by the menu: lists the company's departments (inactive ones too) and shows the first.</summary>
    Private Sub GSM00500Form_R_Init_From_Master(poParameter As Object) Handles Me.R_Init_From_Master
        ' The DTO's company id and active flag are the filter the list is fetched with.
        gridDept.R_RefreshGrid(New GSM00500DTO With {.CPROPERTY_ID = R_GlobalVar.CompId, .lActiveFlag = True})
        ' An empty list leaves CurrentRow at Nothing, and the form then opens with no record.
        If gridDept.CurrentRow IsNot Nothing Then
            ' The bound item is a grid row, not a full DTO. The read handler below therefore
            ' copies only its two key fields into a new GSM00500DTO.
            conductorDept.R_GetEntity(gridDept.CurrentRow.DataBoundItem)
        End If
    End Sub

    ''' <summary>The library has no save button: the screen's own button saves through the conductor.</summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        conductorDept._SAVE()
    End Sub

    Private Sub GSM00500Form_R_LockUnlock(peLockUnlock As R_eLockUnlock, poEntity As Object, ByRef plSuccessLockUnlock As Boolean) Handles Me.R_LockUnlock
        ' The base's R_LockUnlockRecord decides the outcome, which goes back to the caller through
        ' the ByRef flag.
        plSuccessLockUnlock = R_LockUnlockRecord(peLockUnlock, poEntity)
    End Sub
#End Region

#Region "Grid and conductor"
    Private Sub gridDept_R_ServiceGetListRecord(poEntity As Object, ByRef poListEntityResult As Object) Handles gridDept.R_ServiceGetListRecord
        poListEntityResult = _oCls.getListOfDepartments(poEntity)
    End Sub

    Private Sub conductorDept_R_ServiceGetRecord(poEntity As Object, ByRef poEntityResult As Object) Handles conductorDept.R_ServiceGetRecord
        ' poEntity is Object, so CPROPERTY_ID and cDeptCode are read late-bound. This works for
        ' either DTO type that has those members.
        poEntityResult = _oCls.R_GetRecord(New GSM00500DTO With {.CPROPERTY_ID = poEntity.CPROPERTY_ID, .cDeptCode = poEntity.cDeptCode})
    End Sub

    Private Sub conductorDept_R_AfterAdd(ByRef poEntity As Object) Handles conductorDept.R_AfterAdd
        ' The new entity replaces the one passed in. It sets the company, the active flag, an
        ' empty non-active date and the creating user.
        poEntity = New GSM00500DTO With {.CPROPERTY_ID = R_GlobalVar.CompId, .lActiveFlag = True, .cNonActiveDate = "", .cCreateBy = R_GlobalVar.UserId}
    End Sub

    ''' <summary>Code and name are required: a missing one is marked on its box, and the save shows the marks.</summary>
    Private Sub conductorDept_R_Validation(poEntity As Object, peMode As R_Conductor.e_Mode, ByRef plCancel As Boolean) Handles conductorDept.R_Validation
        ' An empty message clears a mark left by an earlier attempt, so a corrected field loses
        ' its mark on the next save.
        errDept.SetError(txtCode, If(String.IsNullOrWhiteSpace(poEntity.cDeptCode), "Department code is required.", ""))
        errDept.SetError(txtName, If(String.IsNullOrWhiteSpace(poEntity.cDeptName), "Department name is required.", ""))
    End Sub

    Private Sub conductorDept_R_ServiceSave(poEntity As Object, peMode As R_Conductor.e_Mode, ByRef poEntityResult As Object) Handles conductorDept.R_ServiceSave
        ' The updating user is written onto the entity before it is sent. Every mode other than
        ' AddMode is saved as EditMode.
        poEntity.cUpdateBy = R_GlobalVar.UserId
        poEntityResult = _oCls.R_Save(poEntity, If(peMode = R_Conductor.e_Mode.AddMode, eCRUDMode.AddMode, eCRUDMode.EditMode))
    End Sub

    Private Sub conductorDept_R_ServiceDelete(poEntity As Object) Handles conductorDept.R_ServiceDelete
        ' The delete returns nothing to the conductor.
        _oCls.R_Delete(poEntity)
    End Sub

    ''' <summary>A saved record becomes a row of the grid's list type.</summary>
    Private Sub conductorDept_R_ConvertToGridEntity(poEntity As Object, ByRef poGridEntity As Object) Handles conductorDept.R_ConvertToGridEntity
        ' Implicit conversion from Object throws InvalidCastException if the entity is not a
        ' GSM00500DTO. Only six fields reach the row, so parent and level are not shown in the
        ' grid.
        Dim loDept As GSM00500DTO = poEntity
        poGridEntity = New GSM00500StreamingDTO With {.CPROPERTY_ID = loDept.CPROPERTY_ID, .cDeptCode = loDept.cDeptCode, .cDeptName = loDept.cDeptName,
            .lActiveFlag = loDept.lActiveFlag, .lEveryoneFlag = loDept.lEveryoneFlag, .cNodeName = loDept.cNodeName}
    End Sub
#End Region

#Region "Look-up, detail and view"
    Private Sub btnParent_R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object) Handles btnParent.R_Before_Open_Form
        ' A new look-up form is built on each open. It receives only the company id.
        poTargetForm = New GSM00500LookUpForm
        poParameter = New GSM00500DTO With {.CPROPERTY_ID = R_GlobalVar.CompId}
    End Sub

    Private Sub btnMembers_R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object) Handles btnMembers.R_Before_Open_Form
        ' Detail and view open the same GSM00510Form with the current department record and differ
        ' only in their button type, R_Detail or R_View.
        poTargetForm = New GSM00510Form
        poParameter = bsDept.Current
    End Sub

    Private Sub btnView_R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object) Handles btnView.R_Before_Open_Form
        poTargetForm = New GSM00510Form
        poParameter = bsDept.Current
    End Sub
#End Region

End Class
