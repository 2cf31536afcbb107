Imports R_FrontEnd
Imports GSM00500Common
Imports GSM00500Back

''' <summary>
''' Look-up of a department (opened by an R_LookUp): lists the company's departments; a double-click on one returns
''' it to the look-up button.
''' </summary>
Public Class GSM00500LookUpForm
    Inherits R_FormBase

    ''' <summary>
    ''' The binding source is typed to GSM00500StreamingDTO, so the grid's columns can bind to
    ''' cDeptCode and cDeptName before any rows arrive.
    ''' </summary>
    Friend WithEvents bsList As New BindingSource With {.DataSource = GetType(GSM00500StreamingDTO)}
    Friend WithEvents gridList As New R_RadGridView With {.Name = "gridList", .R_GridType = R_eGridType.Original, .AutoGenerateColumns = False, .Dock = DockStyle.Fill,
        .AllowAddNewRow = False, .AllowEditRow = False, .AllowDeleteRow = False}

    Public Sub New()
        ' BeginInit and EndInit bracket the setup, so the grid takes its data source and columns
        ' as one change.
        gridList.BeginInit()
        Name = "GSM00500LookUp"
        Text = "Departments"
        ClientSize = New Size(400, 300)
        gridList.DataSource = bsList
        gridList.Columns.AddRange(R_TextColumn("cDeptCode", "Code", False), R_TextColumn("cDeptName", "Name", False))
        Controls.Add(gridList)
        gridList.EndInit()
    End Sub

    ''' <summary>
    ''' Whatever the opening look-up passes in goes unchanged to R_RefreshGrid.
    ''' </summary>
    Private Sub GSM00500LookUpForm_R_Init_From_Master(poParameter As Object) Handles Me.R_Init_From_Master
        gridList.R_RefreshGrid(poParameter)
    End Sub

    Private Sub gridList_R_ServiceGetListRecord(poEntity As Object, ByRef poListEntityResult As Object) Handles gridList.R_ServiceGetListRecord
        ' A new GSM00500Cls is created for each list request, so nothing is kept between
        ' refreshes.
        poListEntityResult = New GSM00500Cls().getListOfDepartments(poEntity)
    End Sub

End Class
