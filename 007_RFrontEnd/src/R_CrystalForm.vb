' Shows a Crystal Reports ReportDocument in a viewer on this form and releases it when the form
' closes. Callers set the export, print and drill-down flags through the Friend setters. The init
' handler then copies those flags onto the viewer toolbar and keeps the document for later
' disposal. Two group-tree handlers work as a pair: KeyDown records the key, and BeforeSelect uses
' it to replace keyboard moves inside nested groups with jumps between top-level groups.
Imports CrystalDecisions.Windows.Forms

Public Class R_CrystalForm
#Region "Variable"
    Private _glShowExportButton As Boolean = False
    Private _glShowPrintButton As Boolean = False
    Private _glEnableDrillDown As Boolean = False
    Private _gloParam As Object
#End Region
#Region "Form Method"

    ''' <summary>
    ''' Closes and disposes the document saved by the init handler; nothing is done if init never
    ''' received a report document.
    ''' </summary>
    Private Sub R_CrystalForm_R_FormClosing(ByRef e As Object) Handles Me.R_FormClosing
        If _gloParam IsNot Nothing Then
            DirectCast(_gloParam, CrystalDecisions.CrystalReports.Engine.ReportDocument).Close()
            DirectCast(_gloParam, CrystalDecisions.CrystalReports.Engine.ReportDocument).Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The toolbar flags are read here, so the setters must be called before this runs; later
    ''' setter calls do not change an already configured viewer. A parameter that is not a
    ''' ReportDocument leaves the viewer without a source.
    ''' </summary>
    Private Sub R_CrystalForm_R_Init_From_Master(poParameter As Object) Handles Me.R_Init_From_Master
        If poParameter IsNot Nothing AndAlso TypeOf poParameter Is CrystalDecisions.CrystalReports.Engine.ReportDocument Then
            With CrystalReportViewer1
                .ShowExportButton = _glShowExportButton
                .ShowPrintButton = _glShowPrintButton
                .ShowGroupTreeButton = True
                .ShowRefreshButton = False
                .ShowCopyButton = False
                .ShowParameterPanelButton = False
                .EnableDrillDown = _glEnableDrillDown
                .ReuseParameterValuesOnRefresh = True
                .ReportSource = poParameter
                .EnableRefresh = False

                ' Kept so the closing handler can close and dispose the document.
                _gloParam = poParameter
                .Update()
            End With

        End If
    End Sub
#End Region

    Friend Sub sShowExportButton(ByVal plShowExportButton As Boolean)
        _glShowExportButton = plShowExportButton
    End Sub

    Friend Sub sShowPrintButton(ByVal plShowPrintButton As Boolean)
        _glShowPrintButton = plShowPrintButton
    End Sub

    Friend Sub sEnableDrillDown(ByVal plEnableDrillDown As Boolean)
        _glEnableDrillDown = plEnableDrillDown
    End Sub

    'buat ngatasin pusing cristal report dengan sendirinya selalu masuk ke root group
    Dim _KeyData As System.Windows.Forms.Keys = System.Windows.Forms.Keys.None
    ''' <summary>
    ''' Stores the pressed key for the next BeforeSelect call, which consumes it and resets it to
    ''' None.
    ''' </summary>
    Private Sub ReportGroupTree_KeyDown(sender As Object, e As KeyEventArgs)
        _KeyData = e.KeyData
    End Sub

    ''' <summary>
    ''' Only keyboard selections of nodes below the top level are redirected; mouse selections and
    ''' top-level nodes keep the tree's default behaviour.
    ''' </summary>
    Private Sub ReportGroupTree_BeforeSelect(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs)
        Dim lcEx As New R_Common.R_Exception

        Try
            If e.Action = TreeViewAction.ByKeyboard Then
                If e.Node.Level > 0 Then
                    If _KeyData <> Keys.None Then
                        Dim loStartParentIdx As Integer

                        ' The default move is cancelled for any recorded key, so keys other than
                        ' Down and Up leave the selection unchanged.
                        e.Cancel = True

                        Select Case _KeyData
                            Case Keys.Down
                                Dim loParentNode As TreeNode

                                If e.Node.Parent Is Nothing Then
                                    loStartParentIdx = e.Node.Index
                                Else
                                    loStartParentIdx = e.Node.Parent.Index
                                End If

                                loParentNode = Nothing
                                Try
                                    ' Down jumps to the next top-level group. For example, a child
                                    ' of top-level node 2 moves to top-level node 3. When the
                                    ' parent is the last top-level node, Item throws, the
                                    ' exception is swallowed and the selection stays where it was.
                                    loParentNode = (DirectCast(sender, CrystalDecisions.Windows.Forms.TotallerTreeView)).Nodes.Item(loStartParentIdx + 1)
                                Catch ex As Exception
                                End Try

                                If loParentNode IsNot Nothing Then
                                    DirectCast(sender, CrystalDecisions.Windows.Forms.TotallerTreeView).SelectedNode = loParentNode
                                End If
                            Case Keys.Up
                                Dim loParentNode As TreeNode

                                If e.Node.Level > 0 Then
                                    loStartParentIdx = e.Node.Parent.Index
                                Else
                                    loStartParentIdx = e.Node.Index
                                End If

                                ' Up goes back to the child's own top-level parent, not to the
                                ' previous group.
                                loParentNode = DirectCast(sender, CrystalDecisions.Windows.Forms.TotallerTreeView).Nodes.Item(loStartParentIdx)

                                If loParentNode IsNot Nothing Then
                                    DirectCast(sender, CrystalDecisions.Windows.Forms.TotallerTreeView).Focus()
                                    DirectCast(sender, CrystalDecisions.Windows.Forms.TotallerTreeView).SelectedNode = Nothing
                                    CType(sender, System.Windows.Forms.TreeView).SelectedNode = loParentNode
                                End If
                        End Select

                        ' Reset so that a later selection without a fresh key press is not handled
                        ' with a stale key.
                        _KeyData = Keys.None
                    Else
                        _KeyData = Keys.None
                    End If
                End If
            End If

        Catch ex As Exception
            lcEx.Add(ex)
        End Try

        ' Exceptions are collected and passed to R_DisplayException, which is called on every
        ' pass, including when nothing was added.
        R_DisplayException(lcEx)

    End Sub
End Class
