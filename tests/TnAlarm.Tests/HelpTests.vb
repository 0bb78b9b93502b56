Public Class HelpTests
    Inherits UiTest

    <Fact>
    Public Sub Help_ShowsGuide_OrMessageWhenMissing()
        WriteAlarm("朝", "DayOfWeek = 月", "AlarmAt = 700")
        Dim f = StartForm1()
        Dim form2 = TnAlarm.My.MyProject.Forms.Form2
        ' The build copies the guide beside the program; Form1_Load takes the start-up program's
        ' folder, which here is the test host's.
        f.strExePath = AppDomain.CurrentDomain.BaseDirectory & "\"
        f.btnHelp.PerformClick()
        Assert.True(form2.Visible)
        Assert.StartsWith("TnAlarm 使用ガイド", form2.RichTextBox1.Text)
        Assert.Contains("AlarmPos", form2.RichTextBox1.Text)
        form2.Hide()
        ' Without the guide beside the program, the message is shown and the window still opens.
        f.strExePath = DataRoot & Path.DirectorySeparatorChar
        Answer(DialogResult.OK)
        f.btnHelp.PerformClick()
        Assert.Single(Seen)
        Assert.StartsWith("ヘルプファイルの読み込みでエラーが発生しました", Seen(0))
        Assert.True(form2.Visible)
    End Sub
End Class
