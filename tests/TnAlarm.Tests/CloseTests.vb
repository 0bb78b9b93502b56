Public Class CloseTests
    Inherits UiTest

    <Fact>
    Public Sub Close_StoresAutoCloseForNextStart()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim f = StartForm1()
        f.rbAutoClose.Checked = True
        f.nudAutoCloseTime.Value = 40
        Answer(DialogResult.Yes)
        f.Close()
        Assert.True(f.IsDisposed)
        Assert.Single(Seen)
        Dim again = StartForm1()
        Assert.NotSame(f, again)
        Assert.True(again.rbAutoClose.Checked)
        Assert.Equal(40D, again.nudAutoCloseTime.Value)
    End Sub

    <Fact>
    Public Sub Close_WithChanges_AsksToSaveThenToExit()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim f = StartForm1()
        f.TBoxAlarmAt.Text = "800"
        ' Cancel at the save question keeps the window.
        Answer(DialogResult.Cancel)
        f.Close()
        Assert.False(f.IsDisposed)
        Assert.Single(Seen)
        Assert.Contains("上書き保存しますか?", Seen(0))
        ' Yes saves; Cancel at the exit question keeps the window.
        Answer(DialogResult.Yes, DialogResult.Cancel)
        f.Close()
        Assert.Contains("AlarmAt = 800", ReadAlarm("朝"))
        Assert.Equal(3, Seen.Count)
        Assert.Contains("TnAlarm を終了してよろしいですか?", Seen(2))
        Assert.False(f.IsDisposed)
        ' No at the exit question minimises.
        Answer(DialogResult.No)
        f.Close()
        Pump(300)
        Assert.Equal(4, Seen.Count)
        Assert.False(f.IsDisposed)
        Assert.Equal(FormWindowState.Minimized, f.WindowState)
    End Sub

    <Fact>
    Public Sub Minimise_WithChanges_AsksToSave()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim f = StartForm1()
        f.TBoxAlarmAt.Text = "800"
        ' No at the save question and Cancel at the exit question keep the window, and the
        ' change; a minimise after that still asks.
        Answer(DialogResult.No, DialogResult.Cancel)
        f.Close()
        Assert.False(f.IsDisposed)
        Answer(DialogResult.Yes)
        f.WindowState = FormWindowState.Minimized
        Pump(300)
        Assert.Equal(3, Seen.Count)
        Assert.Contains("上書き保存しますか?", Seen(2))
        Assert.Contains("AlarmAt = 800", ReadAlarm("朝"))
    End Sub
End Class
