Imports System.Reflection
Imports System.Text

' What the tests share: a data folder of their own, the program's forms started as the program
' starts them, and a user at the screen who answers each modal dialog in turn. A DialogResult
' answers a message box; a String is typed into an input box or a file dialog's name box and
' confirmed. Seen lists each dialog's text (for an input box, the text it offered). A dialog
' beyond the answers is cancelled and noted, so that no test waits on it.
Public MustInherit Class UiTest
    Implements IDisposable

    Protected ReadOnly DataRoot As String      ' ValmeZo\TnAlarm in the test's ApplicationData
    Protected ReadOnly InfoPath As String
    Protected ReadOnly SoundPath As String
    Protected ReadOnly Seen As New List(Of String)
    Private ReadOnly answers As New Queue(Of Object)
    Private ReadOnly answered As New List(Of Form)
    Private ReadOnly started As New List(Of TnAlarm.Form1)
    Private WithEvents user As New Timer With {.Interval = 50}

    Protected Sub New()
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        ' Under Mono, ApplicationData is XDG_CONFIG_HOME.
        Dim home As String = Path.Combine(Path.GetTempPath(), "TnAlarmTest" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
        DataRoot = Path.Combine(home, "ValmeZo", "TnAlarm")
        InfoPath = Path.Combine(DataRoot, "AlarmInfo")
        SoundPath = Path.Combine(DataRoot, "AlarmSound")
        Directory.CreateDirectory(InfoPath)
        Directory.CreateDirectory(SoundPath)
        user.Start()
    End Sub

    Protected Sub WriteAlarm(name As String, ParamArray lines() As String)
        File.WriteAllText(Path.Combine(InfoPath, name & ".AlarmInfo"), String.Join(vbCrLf, lines) & vbCrLf, Encoding.UTF8)
    End Sub

    Protected Function ReadAlarm(name As String) As String
        Return File.ReadAllText(Path.Combine(InfoPath, name & ".AlarmInfo"), Encoding.UTF8)
    End Function

    ' The main form as the program runs it: its default instance, shown and loaded.
    Protected Function StartForm1() As TnAlarm.Form1
        Dim f As TnAlarm.Form1 = TnAlarm.My.MyProject.Forms.Form1
        f.Show()
        started.Add(f)
        Pump(200)
        Return f
    End Function

    Protected Sub Answer(ParamArray answers() As Object)
        For Each a In answers
            Me.answers.Enqueue(a)
        Next
    End Sub

    ' Lets the forms run for the given time, as the program's message loop does.
    Protected Shared Sub Pump(ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    ' Pumps until the condition holds, for at most the given seconds.
    Protected Shared Function PumpUntil(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Return False
            Pump(20)
        Loop
        Return True
    End Function

    Private Sub user_Tick(sender As Object, e As EventArgs) Handles user.Tick
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible AndAlso Not answered.Contains(f) Then
                answered.Add(f)
                AnswerDialog(f)
                Exit For
            End If
        Next
    End Sub

    Private Sub AnswerDialog(f As Form)
        Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim box As TextBox = f.Controls.OfType(Of TextBox)().FirstOrDefault()
        If text IsNot Nothing Then
            Seen.Add(CStr(text.GetValue(f)))
        ElseIf box IsNot Nothing Then
            Seen.Add("InputBox: " & box.Text)
        Else
            Seen.Add("Dialog: " & f.Text)
        End If
        If answers.Count = 0 Then
            Seen.Add("(not answered)")
            f.DialogResult = DialogResult.Cancel
        ElseIf TypeOf answers.Peek() Is DialogResult Then
            f.DialogResult = CType(answers.Dequeue(), DialogResult)
        ElseIf box IsNot Nothing Then
            box.Text = CStr(answers.Dequeue())
            f.DialogResult = DialogResult.OK
        Else
            ' A file dialog: the name goes in its editable box, then its Open button is pressed.
            Dim name As ComboBox = f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            name.Text = CStr(answers.Dequeue())
            CType(f.AcceptButton, Button).PerformClick()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        user.Dispose()
        ' The program ends when its main form closes; here each started form's clock is stopped,
        ' closed or not, so that none acts on a later test's forms.
        For Each f In started
            f.mainTimer.Stop()
        Next
        Dim forms = TnAlarm.My.MyProject.Forms
        forms.Form1 = Nothing
        forms.AlarmMessage = Nothing
        forms.Form2 = Nothing
    End Sub
End Class
