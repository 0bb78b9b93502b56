<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    Inherits UiTest

    <Fact>
    Public Sub Start_ListsItemsAndSelectsFirstEnabled()
        ' Paused a is listed as ×a and the selection skips it for b, the first enabled item.
        WriteAlarm("a", "Enabled = False", "DayOfWeek = 月", "AlarmAt = 700")
        WriteAlarm("b", "Enabled = True", "DayOfWeek = 月火", "AlarmAt = 730, 1200", "AlarmMessage = 起きる<br>時間")
        WriteAlarm("c", "Day = 今日", "AlarmAt = 800")
        Dim f = StartForm1()
        Assert.Equal({"×a", "b", "c"}, f.LBoxInfoItemName.Items.Cast(Of String)())
        Assert.Equal("b", f.LBoxInfoItemName.SelectedItem)
        Assert.Equal("月火", f.TBoxDayOfWeek.Text)
        ' A comma-separated AlarmAt list is shown space-separated; <br> stays as typed.
        Assert.Equal("730 1200", f.TBoxAlarmAt.Text)
        Assert.Equal("起きる<br>時間", f.TBoxAlarmMessage.Text)
        ' Counts b and c as enabled and a as paused.
        Assert.Equal("アラーム設定を正常に読み込みました。有効な設定: 2  休止中: 1", f.TextBox1.Text)
        Assert.Empty(Seen)
    End Sub

    <Fact>
    Public Sub Load_ReportsEachRuleBroken()
        ' Each line breaks one rule; "* comment" and the blank line are skipped without error.
        WriteAlarm("bad", "* comment", "", "Enabled = maybe", "Day = 今日, 2024041, 20240230", "DayOfWeek = 月X",
                   "DayOfMonth = 32, 33, 123", "DayOfYear = 415, 1345, 12", "AlarmAt = 715, 2460, 12345",
                   "AlarmSound = " & Path.Combine(SoundPath, "none.wav"), "Colour = red")
        WriteAlarm("empty", "AlarmMessage = x")
        ' One message box for the whole load; the detail goes to TextBox1.
        Answer(DialogResult.OK)
        Dim f = StartForm1()
        Assert.Equal({"アラーム情報の指定にエラーがあります。"}, Seen)
        ' Values are checked one by one: DayOfMonth 32 passes as the last day while 33 and 123
        ' fail differently; DayOfYear 415 passes, 1345 is no date and 12 is too short.
        Dim expected() As String = {
            "bad: Enabled パラメーターの指定が無効です: maybe",
            "bad: 「日付」の指定はyyyymmddである必要があります: 今日, 2024041, 20240230",
            "bad: 「日付」の指定が日付として無効です: 今日, 2024041, 20240230",
            "bad: 「毎週」の指定に無効な曜日があります: X",
            "bad: 「毎月」の指定は1～32の数字（32=末日）でなければなりません: 33",
            "bad: 「毎月」の指定は2桁以下の数字でなければなりません: 123",
            "bad: 「毎年」の指定が日付として無効です: 1345",
            "bad: 「毎年」の指定は3～4桁の数字でなければなりません: 12",
            "bad: 「時刻」の指定に無効な時刻があります: 2460",
            "bad: 「時刻」の指定はhhmmである必要があります: 12345",
            "bad: 「サウンド」として指定されたファイルが見つかりません: " & Path.Combine(SoundPath, "none.wav"),
            "bad: 不明なパラメーターです: Colour",
            "empty: アラームを鳴らす日にちが指定されていません。",
            "empty: アラームを鳴らす時刻が指定されていません。",
            "アラーム情報を修正してから、もう一度お試しください。"}
        ' Files are read in the folder's order, so only the closing line has a fixed place.
        Dim report() As String = f.TextBox1.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(expected.Last(), report.Last())
        ' Same lines, nothing extra, in any order.
        Assert.Equal(expected.OrderBy(Function(s) s), report.OrderBy(Function(s) s))
        ' Items with errors are still listed and kept.
        Assert.Equal({"bad", "empty"}, f.LBoxInfoItemName.Items.Cast(Of String)())
    End Sub
End Class
