''' <summary>
''' Drives the alarm window through Form1 as a user would: a due item fired by the clock, the
''' preview button, snooze, automatic closing and the close button. Each test writes its item files,
''' starts Form1 through UiTest, then reads the default AlarmMessage instance that Form1 fills and
''' shows. Dialogs are answered ahead with Answer, and Seen records each one that appeared.
''' </summary>
Public Class AlarmTests
    Inherits UiTest

    ''' <summary>
    ''' The default instance Form1 shows; UiTest.Dispose sets it to Nothing, so each test gets a
    ''' fresh one.
    ''' </summary>
    Private Function AlarmMessage() As TnAlarm.AlarmMessage
        Return TnAlarm.My.MyProject.Forms.AlarmMessage
    End Function

    <Fact>
    Public Sub DueMinute_OpensAlarmWithSound()
        Dim sound As String = Path.Combine(SoundPath, "bell.wav")
        File.WriteAllText(sound, "")
        ' At 07:59:30 due is 08:00:30, so AlarmAt = 0800 fires about 30 seconds on; starting on a
        ' minute's first second gives the longest wait, 60 seconds, within the 70 allowed.
        Dim due As Date = Now.AddMinutes(1)
        WriteAlarm("朝", "DayOfWeek = " & due.ToString("ddd"), "AlarmAt = " & due.ToString("HHmm"), "AlarmSound = " & sound)
        Dim f = StartForm1()
        Dim output As New StringWriter()
        Dim stdout As TextWriter = Console.Out
        ' The player's play() prints the file it was given to standard output, so the captured
        ' text shows which sound was played.
        Console.SetOut(output)
        Try
            Assert.True(PumpUntil(Function() AlarmMessage().Visible, 70))
        Finally
            ' Restored in Finally so a timeout leaves later output going to the console, not this
            ' buffer.
            Console.SetOut(stdout)
        End Try
        ' The alarm must fire within its own minute, not a minute late.
        Assert.Equal(due.ToString("HH:mm:00"), Now.ToString("HH:mm:00"))
        Assert.Equal("【朝】", AlarmMessage().lblOrigin.Text)
        Assert.Contains("WMPLib stand-in: play " & sound, output.ToString())
    End Sub

    <Fact>
    Public Sub Preview_ShowsSelectedItem_WhereIniSays()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700", "AlarmMessage = 起きる<br>時間")
        ' AlarmPos places the window at x,y and SnoozeTime sets the snooze minutes it offers.
        File.WriteAllText(Path.Combine(DataRoot, "TnAlarm.ini"), "AlarmPos=100,200" & vbCrLf & "SnoozeTime=3" & vbCrLf)
        Dim f = StartForm1()
        f.btnPreview.PerformClick()
        Assert.True(AlarmMessage().Visible)
        ' The <br> in the stored message becomes a line break in the label.
        Assert.Equal("起きる" & vbCrLf & "時間", AlarmMessage().lblMessage.Text)
        Assert.Equal("【朝】", AlarmMessage().lblOrigin.Text)
        Assert.Matches("^\d{4}/\d\d/\d\d\([日月火水木金土]\) \d\d:\d\d:\d\d$", AlarmMessage().lblDateTime.Text)
        Assert.Equal(3D, AlarmMessage().nudReinformTime.Value)
        Assert.Equal(New Drawing.Point(100, 200), AlarmMessage().Location)
        ' With unsaved changes it asks first: Cancel shows nothing, No shows the stored item.
        AlarmMessage().Hide()
        f.TBoxAlarmMessage.Text = "寝る"
        ' Cancel at the unsaved-changes question shows nothing; No then previews the stored text,
        ' not the edit.
        Answer(DialogResult.Cancel)
        f.btnPreview.PerformClick()
        Assert.False(AlarmMessage().Visible)
        Answer(DialogResult.No)
        f.btnPreview.PerformClick()
        Assert.True(AlarmMessage().Visible)
        Assert.Equal("起きる" & vbCrLf & "時間", AlarmMessage().lblMessage.Text)
        ' The first preview asked nothing; each later one had unsaved changes and asked once.
        Assert.Equal(2, Seen.Count)
    End Sub

    <Fact>
    Public Sub Snooze_AddsOneShotItemAndStoresTime()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700", "AlarmMessage = 起きる")
        Dim f = StartForm1()
        f.btnPreview.PerformClick()
        AlarmMessage().nudReinformTime.Value = 7
        ' E.g. pressed at 21:58, the snooze item expects AlarmAt 2205 on that day's date.
        Dim due As Date = Now.AddMinutes(7)
        AlarmMessage().btnSnooze.PerformClick()
        Assert.False(AlarmMessage().Visible)
        Assert.False(f.bAlarmDisplayed)
        ' Appended last, named after the origin item, with one date and one time so it fires once.
        Dim snooze = f.alarmInfo.Last()
        Assert.Equal("★再通知: 朝", snooze.alarmItemName)
        Assert.Equal({due.ToString("yyyyMMdd")}, snooze.day)
        Assert.Equal({due.ToString("HHmm")}, snooze.alarmAt)
        Assert.Equal("起きる", snooze.alarmMessage)
        ' The chosen minutes are written back, so the next alarm window offers them.
        Assert.Contains("SnoozeTime=7", File.ReadAllText(Path.Combine(DataRoot, "TnAlarm.ini")))
        ' A reload of the files keeps the snooze.
        f.btnPause.PerformClick()
        Assert.Contains(snooze, f.alarmInfo)
    End Sub

    <Fact>
    Public Sub AutoClose_HidesAtChosenSecond()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim f = StartForm1()
        f.rbAutoClose.Checked = True
        ' The next of 10, 20 ... 50 more than two seconds away.
        Dim closeAt As Integer = If(Now.Second >= 48, 10, ((Now.Second + 2) \ 10 + 1) * 10)
        ' E.g. at second 37: (39 \ 10 + 1) * 10 = 40; from 48 on the formula would give 60, hence
        ' 10 in the next minute.
        f.nudAutoCloseTime.Value = closeAt
        f.btnPreview.PerformClick()
        Assert.True(PumpUntil(Function() Not AlarmMessage().Visible, 30))
        ' The window must close in the chosen second or the next.
        Assert.InRange(Now.Second, closeAt, closeAt + 1)
        Assert.False(f.bAlarmDisplayed)
    End Sub

    <Fact>
    Public Sub CloseButton_HidesAlarm()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim f = StartForm1()
        f.btnPreview.PerformClick()
        ' Close hides and clears the flag without adding a snooze item.
        AlarmMessage().btnClose.PerformClick()
        Assert.False(AlarmMessage().Visible)
        Assert.False(f.bAlarmDisplayed)
    End Sub
End Class
