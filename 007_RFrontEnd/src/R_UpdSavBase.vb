Imports System.ComponentModel
Imports Telerik.WinControls.UI

''' <summary>
''' Base of the conductor's data buttons (R_Add, R_Edit, R_Delete, R_Find, R_Cancel, R_Print): registers with the
''' R_Conductor it is given, follows the conductor's status through NotifyStatus and runs R_CRUD_Click on a click.
''' The access letters of the conductor reach it through R_SetHasAccess.
''' </summary>
<ToolboxItem(False)>
Public MustInherit Class R_UpdSavBase
    Inherits RadButton
    Implements R_IResourceLanguageMenu

    Protected _Conductor As R_Conductor
    Protected _HasAccess As Boolean = True
    Protected _ResourceIdMenu As String = ""

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource As R_Conductor
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            _Conductor = value
            If _Conductor IsNot Nothing Then
                _Conductor.CollectUPDSAV(Me)
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    <Description("if true default text is resources ID")>
    <DefaultValue(False)>
    Public Property R_OverrideText As Boolean

    <Browsable(False)>
    Public Property R_ResourceIdMenu As String Implements R_IResourceLanguageMenu.R_ResourceIdMenu
        Get
            Return _ResourceIdMenu
        End Get
        Set(value As String)
            _ResourceIdMenu = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the button's state for the conductor status (init, add, edit, normal, save, cancel, remove).
    ''' </summary>
    Public MustOverride Sub NotifyStatus(ByVal status As String, ByVal HasData As Boolean)

    Protected MustOverride Sub R_CRUD_Click(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Called by the conductor with the result of its access letters for this button.
    ''' </summary>
    Friend Sub R_SetHasAccess(ByVal plHasAccess As Boolean)
        _HasAccess = plHasAccess
    End Sub

    Private Sub R_UpdSavBase_Click(sender As Object, e As EventArgs) Handles Me.Click
        R_CRUD_Click(sender, e)
    End Sub
End Class
