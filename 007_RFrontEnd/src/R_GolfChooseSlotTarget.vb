''' <summary>
''' Dialog that asks the user to tick between a minimum and a maximum number of players, with the
''' caption, limits, messages and _oPlayers filled in by the caller through Friend fields before
''' showing. On Shown the players are sorted by sequence and the first four label and reveal check
''' boxes 1 to 4. Every change of a box recounts the ticked boxes, rebuilds _oSelectedPlayers and
''' enables OK only inside the limits. OK recounts, shows the minimum or maximum message when out of
''' range, and otherwise closes with OK, leaving the choice in _oSelectedPlayers for the caller.
''' </summary>
Public Class R_GolfChooseSlotTarget
    Friend _cCaption As String
    Friend _nMinSelect As Integer
    Friend _cMsgMinValidation As String
    Friend _nMaxSelect As Integer
    Friend _cMsgMaxValidation As String
    Friend _oPlayers As List(Of InnerPlayer)
    Friend _oSelectedPlayers As New List(Of InnerPlayer)

#Region "Inner Class"
    Friend Class InnerPlayer
        Friend Property PlayerName As String
        Friend Property PlayerSequence As Integer
        Friend Property PlayerStatus As R_GolfSlot.ePlayerStatus
        Friend Property RateCode As String
    End Class
#End Region

    ''' <summary>
    ''' Sorted copy of _oPlayers; box n shows the player at index n - 1, which is how _CountSelected
    ''' maps boxes back to players.
    ''' </summary>
    Private _oSeqPlay As List(Of InnerPlayer)

    Private Sub R_GolfChooseSlotTarget_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim cPlayerStatus As String = ""

        _oSeqPlay = _oPlayers.OrderBy(Function(x) x.PlayerSequence).ToList

        Dim lnI As Integer = 1
        For Each loPlayer As InnerPlayer In _oSeqPlay
            Select Case loPlayer.PlayerStatus
                Case R_GolfSlot.ePlayerStatus.None
                    cPlayerStatus = ""
                Case R_GolfSlot.ePlayerStatus.CheckIn
                    cPlayerStatus = "Check In"
                Case R_GolfSlot.ePlayerStatus.CheckOut
                    cPlayerStatus = "Check Out"
                Case R_GolfSlot.ePlayerStatus.Reserve
                    cPlayerStatus = "Reserved"
            End Select

            ' RateCode is trimmed here, so every player needs a RateCode that is not Nothing.
            cPlayerStatus = loPlayer.PlayerName & " (" & "Player Status :" & cPlayerStatus & ", Rate Code :" & loPlayer.RateCode.Trim & ")"

            ' Only the first four players in sequence order get a box; any further players are
            ' never shown or selectable.
            Select Case lnI
                Case 1
                    chkBox1.Text = cPlayerStatus
                    chkBox1.Visible = True
                Case 2
                    chkBox2.Text = cPlayerStatus
                    chkBox2.Visible = True
                Case 3
                    chkBox3.Text = cPlayerStatus
                    chkBox3.Visible = True
                Case 4
                    chkBox4.Text = cPlayerStatus
                    chkBox4.Visible = True
            End Select
            lnI += 1
        Next

        lblChooseCaption.Text = _cCaption
        ' With a minimum of zero an empty choice already passes, so OK starts enabled; otherwise
        ' it waits for enough ticks.
        If _nMinSelect > 0 Then
            btnOk.Enabled = False
        Else
            btnOk.Enabled = True
        End If
    End Sub

    Private Function _CountSelected() As Integer
        Dim lnResult As Integer = 0

        ' Cleared first so the list reflects only the boxes ticked now, not earlier counts.
        _oSelectedPlayers.Clear()
        Dim loChk As CheckBox
        For lnI As Integer = 1 To 4
            Select Case lnI
                Case 1
                    loChk = chkBox1
                Case 2
                    loChk = chkBox2
                Case 3
                    loChk = chkBox3
                Case 4
                    loChk = chkBox4
            End Select
            If loChk.Checked Then
                ' The offered player shown in this box, with its own sequence. For sequences 2, 5
                ' and 7, checking the second box gives the player of sequence 5.
                _oSelectedPlayers.Add(_oSeqPlay(lnI - 1))
                lnResult += 1
            End If
        Next

        Return lnResult
    End Function

    ''' <summary>
    ''' One handler serves all four boxes, so any tick or untick re-evaluates the whole choice.
    ''' </summary>
    Private Sub chkBox1_CheckedChanged(sender As Object, e As EventArgs) Handles chkBox1.CheckedChanged, chkBox2.CheckedChanged, chkBox3.CheckedChanged, chkBox4.CheckedChanged
        Dim lnTotal As Integer
        lnTotal = _CountSelected()

        ' With a minimum of 1 and a maximum of 2, ticking one or two boxes enables OK, and a third
        ' disables it again.
        If (lnTotal >= _nMinSelect) AndAlso (lnTotal <= _nMaxSelect) Then
            btnOk.Enabled = True
        Else
            btnOk.Enabled = False
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim lnTotal As Integer

        lnTotal = _CountSelected()

        ' Checked again on click, with the minimum failure tested before the maximum; the dialog
        ' stays open on either message.
        If lnTotal < _nMinSelect Then
            MsgBox(_cMsgMinValidation)
        Else
            If lnTotal > _nMaxSelect Then
                MsgBox(_cMsgMaxValidation)
            Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
