''' <summary>
''' Handles the alarm window's two buttons: snooze first passes the shown message and origin label
''' to Form1.SetSnooze, which adds a one-shot repeat, then either button clears
''' Form1.bAlarmDisplayed and hides the window.
''' </summary>
Public Class AlarmMessage
    Public strUsedSound As String     ' 表示中のアラームで鳴らしたサウンド（再通知でも鳴らす）

    '-------------------------------------------------------------------
    '   再通知ボタン押下
    '-------------------------------------------------------------------
    Private Sub btnSnooze_Click(sender As Object, e As EventArgs) Handles btnSnooze.Click
        ' nudReinformTime 分後に同じメッセージをもう一度出す
        Form1.SetSnooze(lblMessage.Text, lblOrigin.Text)
        Form1.bAlarmDisplayed = False
        ' Hide rather than Close keeps the default instance alive, so the next alarm or preview
        ' reuses it.
        Me.Hide()
    End Sub

    '-------------------------------------------------------------------
    '   閉じるボタン押下
    '-------------------------------------------------------------------
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Form1.bAlarmDisplayed = False
        Me.Hide()
    End Sub
End Class
