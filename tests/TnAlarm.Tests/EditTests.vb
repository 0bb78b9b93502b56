''' <summary>
''' Tests Form1's editing side: choosing an item fills the fields, an edit enables the save buttons,
''' and save, save-as, new, rename, delete, pause and restart each change the .AlarmInfo files and
''' the item list. Each test writes its files, starts Form1 and queues the dialog answers it expects
''' in order; Seen then confirms which dialogs appeared and what they said. Paused items are listed
''' with a leading ×.
''' </summary>
Public Class EditTests
    Inherits UiTest

    ''' <summary>
    ''' The list box holds plain strings: item names, with × before paused ones.
    ''' </summary>
    Private Shared Function Items(f As TnAlarm.Form1) As String()
        Return f.LBoxInfoItemName.Items.Cast(Of String)().ToArray()
    End Function

    <Fact>
    Public Sub Select_ShowsFields_PausedOnesDisabled()
        WriteAlarm("a", "Enabled = False", "DayOfMonth = 15", "AlarmAt = 700")
        WriteAlarm("b", "DayOfYear = 415", "AlarmAt = 800", "AlarmMessage = x")
        Dim f = StartForm1()
        ' A paused item shows its fields but disabled, and offers Restart, not Pause.
        f.LBoxInfoItemName.SelectedItem = "×a"
        Assert.Equal("15", f.TBoxDayOfMonth.Text)
        Assert.False(f.TBoxDayOfMonth.Enabled)
        Assert.False(f.btnBrowseSound.Enabled)
        Assert.True(f.btnRestart.Enabled)
        Assert.False(f.btnPause.Enabled)
        f.LBoxInfoItemName.SelectedItem = "b"
        ' A key absent from b's file, DayOfMonth, leaves its box empty rather than keeping a's
        ' value.
        Assert.Equal({"415", "800", "x", ""}, {f.TBoxDayOfYear.Text, f.TBoxAlarmAt.Text, f.TBoxAlarmMessage.Text, f.TBoxDayOfMonth.Text})
        Assert.True(f.TBoxDayOfMonth.Enabled)
        Assert.True(f.btnPause.Enabled)
        Assert.False(f.btnRestart.Enabled)
    End Sub

    <Fact>
    Public Sub Edit_EnablesSaving_CancelRestores_SwitchAsks()
        WriteAlarm("a", "DayOfWeek = 月", "AlarmAt = 700")
        WriteAlarm("b", "DayOfWeek = 火", "AlarmAt = 800")
        Dim f = StartForm1()
        ' Save, save-as and cancel-change start disabled and turn on at the first edit.
        Assert.False(f.btnSave.Enabled Or f.btnSaveAs.Enabled Or f.btnCancelChange.Enabled)
        f.TBoxAlarmAt.Text = "730"
        Assert.True(f.btnSave.Enabled And f.btnSaveAs.Enabled And f.btnCancelChange.Enabled)
        ' Cancel change restores the stored value and disables all three again.
        f.btnCancelChange.PerformClick()
        Assert.Equal("700", f.TBoxAlarmAt.Text)
        Assert.False(f.btnSave.Enabled Or f.btnSaveAs.Enabled Or f.btnCancelChange.Enabled)
        ' Another item chosen with unsaved changes: Cancel stays, Yes saves and moves on.
        f.TBoxAlarmAt.Text = "730"
        Answer(DialogResult.Cancel)
        f.LBoxInfoItemName.SelectedItem = "b"
        ' Cancel at the save question puts the selection back on a and keeps the edit.
        Assert.Equal("a", f.LBoxInfoItemName.SelectedItem)
        Assert.Equal("730", f.TBoxAlarmAt.Text)
        Answer(DialogResult.Yes)
        f.LBoxInfoItemName.SelectedItem = "b"
        Assert.Equal("b", f.LBoxInfoItemName.SelectedItem)
        Assert.Equal("800", f.TBoxAlarmAt.Text)
        ' Yes writes the edit to a's file before b's fields are shown.
        Assert.Contains("AlarmAt = 730", ReadAlarm("a"))
        Assert.Equal(2, Seen.Count)
    End Sub

    <Fact>
    Public Sub Save_WritesAllKeysAndReloads()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim sound As String = Path.Combine(SoundPath, "bell.wav")
        File.WriteAllText(sound, "")
        Dim f = StartForm1()
        ' Input in loose forms: runs of spaces, a full-width comma and a line break after <br>.
        f.TBoxDay.Text = "今日  20991231"
        f.TBoxDayOfWeek.Text = "月 水"
        f.TBoxDayOfMonth.Text = "1，32"
        f.TBoxDayOfYear.Text = "415"
        f.TBoxAlarmAt.Text = "715 1530"
        f.TBoxAlarmSound.Text = sound
        f.TBoxAlarmMessage.Text = "a<br>" & vbCrLf & "b"
        f.btnSave.PerformClick()
        ' Keys are written in a fixed order after Enabled; lists are joined with ", " except
        ' weekdays, run together, so "1，32" becomes "1, 32" and the line break after <br> is
        ' dropped.
        Assert.Equal(String.Join(vbCrLf, "Enabled = True", "Day = 今日, 20991231", "DayOfWeek = 月水", "DayOfMonth = 1, 32",
                                 "DayOfYear = 415", "AlarmAt = 715, 1530", "AlarmSound = " & sound, "AlarmMessage = a<br>b", ""),
                     ReadAlarm("朝"))
        ' Saving reloads every item, so the status line counts one enabled and none paused.
        Assert.Equal("アラーム設定を正常に読み込みました。有効な設定: 1  休止中: 0", f.TextBox1.Text)
        Assert.Equal("今日 20991231", f.TBoxDay.Text)
        Assert.False(f.btnSave.Enabled)
        ' No error dialog: 32 in DayOfMonth and 415 in DayOfYear pass the checks.
        Assert.Empty(Seen)
    End Sub

    <Fact>
    Public Sub SaveAs_WritesNewItemAndSelectsIt()
        WriteAlarm("b", "DayOfWeek = 月", "AlarmAt = 700")
        WriteAlarm("d", "DayOfWeek = 火", "AlarmAt = 800")
        WriteAlarm("f", "DayOfWeek = 水", "AlarmAt = 900")
        Dim f = StartForm1()
        f.LBoxInfoItemName.SelectedItem = "d"
        f.TBoxAlarmAt.Text = "830"
        Answer("z")
        f.btnSaveAs.PerformClick()
        ' The input box offers the current name; z gets the edited copy while d's file keeps 800.
        Assert.Equal({"InputBox: d"}, Seen)
        Assert.Contains("AlarmAt = 830", ReadAlarm("z"))
        Assert.Contains("AlarmAt = 800", ReadAlarm("d"))
        Assert.Contains("AlarmAt = 900", ReadAlarm("f"))
        Assert.Equal({"b", "d", "f", "z"}, Items(f))
        ' The new item joins the list and becomes the selection.
        Assert.Equal("z", f.LBoxInfoItemName.SelectedItem)
    End Sub

    <Fact>
    Public Sub New_RefusesBadNamesThenAddsItem()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim f = StartForm1()
        ' A 101-character name, refused as too long.
        Dim tooLong As New String("長"c, 101)
        ' Answers alternate: a name, then OK for the refusal; each refusal brings the input box
        ' back offering the rejected name.
        Answer("a/b", DialogResult.OK, "×x", DialogResult.OK, "朝", DialogResult.OK, tooLong, DialogResult.OK, "夜")
        f.btnNew.PerformClick()
        ' Five input boxes and four refusal messages, in turn.
        Assert.Equal(9, Seen.Count)
        Assert.Equal({"InputBox: 新規項目(1)", "InputBox: a/b", "InputBox: ×x", "InputBox: 朝", "InputBox: " & tooLong},
                     {Seen(0), Seen(2), Seen(4), Seen(6), Seen(8)})
        Assert.Contains("無効な文字 / が", Seen(1))
        Assert.StartsWith("項目名の先頭に × は", Seen(3))
        Assert.Contains("既に存在します", Seen(5))
        Assert.Contains("長すぎます", Seen(7))
        Assert.Equal({"朝", "夜"}, Items(f))
        Assert.Equal("夜", f.LBoxInfoItemName.SelectedItem)
        ' A new item file starts with Enabled = True and an empty Day key.
        Assert.StartsWith("Enabled = True" & vbCrLf & "Day = " & vbCrLf, ReadAlarm("夜"))
        ' Cancel adds nothing.
        Answer(DialogResult.Cancel)
        f.btnNew.PerformClick()
        ' Cancel at the input box writes no file: still just the two items.
        Assert.Equal(2, Directory.GetFiles(InfoPath).Length)
    End Sub

    <Fact>
    Public Sub Rename_RenamesFile()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim f = StartForm1()
        Answer("夜")
        f.btnRename.PerformClick()
        ' The box offers the current name; the file is renamed, so the old one is gone.
        Assert.Equal({"InputBox: 朝"}, Seen)
        Assert.Contains("AlarmAt = 700", ReadAlarm("夜"))
        Assert.False(File.Exists(Path.Combine(InfoPath, "朝.AlarmInfo")))
        Assert.Equal({"夜"}, Items(f))
    End Sub

    <Fact>
    Public Sub Delete_AsksThenDeletesFile()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        WriteAlarm("夜", "DayOfWeek = 月", "AlarmAt = 2100")
        Dim f = StartForm1()
        f.LBoxInfoItemName.SelectedItem = "朝"
        Answer(DialogResult.No)
        ' No keeps the file; Yes at the same question deletes it.
        f.btnDelete.PerformClick()
        Assert.True(File.Exists(Path.Combine(InfoPath, "朝.AlarmInfo")))
        Answer(DialogResult.Yes)
        f.btnDelete.PerformClick()
        Assert.Equal({"アラーム設定項目【朝】を削除しますか?", "アラーム設定項目【朝】を削除しますか?"}, Seen)
        Assert.False(File.Exists(Path.Combine(InfoPath, "朝.AlarmInfo")))
        Assert.Equal({"夜"}, Items(f))
    End Sub

    <Fact>
    Public Sub PauseThenResume_RewritesEnabled()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim f = StartForm1()
        ' Edits answered No are not written.
        f.TBoxAlarmAt.Text = "800"
        Answer(DialogResult.No)
        ' Pause with an unsaved edit asks first; No discards the edit and only Enabled is
        ' rewritten.
        f.btnPause.PerformClick()
        Assert.StartsWith("Enabled = False" & vbCrLf, ReadAlarm("朝"))
        Assert.Contains("AlarmAt = 700", ReadAlarm("朝"))
        Assert.Equal({"×朝"}, Items(f))
        ' The paused item is relisted as ×朝, stays selected, and its fields are disabled.
        Assert.Equal("×朝", f.LBoxInfoItemName.SelectedItem)
        Assert.False(f.TBoxAlarmAt.Enabled)
        f.btnRestart.PerformClick()
        Assert.StartsWith("Enabled = True" & vbCrLf, ReadAlarm("朝"))
        Assert.Equal({"朝"}, Items(f))
        Assert.True(f.TBoxAlarmAt.Enabled)
    End Sub

    <Fact>
    Public Sub BrowseSound_PutsChosenFileInSoundBox()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        File.WriteAllText(Path.Combine(SoundPath, "bell.wav"), "")
        Dim f = StartForm1()
        ' The file dialog takes bell.wav in its name box and opens it.
        Answer("bell.wav")
        f.btnBrowseSound.PerformClick()
        Assert.Equal({"Dialog: サウンドファイルを選択してください"}, Seen)
        ' The sound folder path already ends with a separator, so the name is appended directly.
        Assert.Equal(f.strSoundPath & "bell.wav", f.TBoxAlarmSound.Text)
    End Sub
End Class
