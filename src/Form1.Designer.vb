<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.lblCurDateTime = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LBoxInfoItemName = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TBoxDay = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TBoxDayOfWeek = New System.Windows.Forms.TextBox()
        Me.TBoxDayOfMonth = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TBoxDayOfYear = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TBoxAlarmAt = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TBoxAlarmSound = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnBrowseSound = New System.Windows.Forms.Button()
        Me.TBoxAlarmMessage = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.btnCancelChange = New System.Windows.Forms.Button()
        Me.btnPause = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnRename = New System.Windows.Forms.Button()
        Me.btnRestart = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.nudAutoCloseTime = New System.Windows.Forms.NumericUpDown()
        Me.rbAutoClose = New System.Windows.Forms.RadioButton()
        Me.rbManualClose = New System.Windows.Forms.RadioButton()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudAutoCloseTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Location = New System.Drawing.Point(14, 308)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(754, 111)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.WordWrap = False
        '
        'lblCurDateTime
        '
        Me.lblCurDateTime.AutoSize = True
        Me.lblCurDateTime.Location = New System.Drawing.Point(572, 466)
        Me.lblCurDateTime.Name = "lblCurDateTime"
        Me.lblCurDateTime.Size = New System.Drawing.Size(57, 19)
        Me.lblCurDateTime.TabIndex = 2
        Me.lblCurDateTime.Text = "Label1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 19)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "アラーム設定名:"
        '
        'LBoxInfoItemName
        '
        Me.LBoxInfoItemName.FormattingEnabled = True
        Me.LBoxInfoItemName.HorizontalScrollbar = True
        Me.LBoxInfoItemName.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.LBoxInfoItemName.ItemHeight = 19
        Me.LBoxInfoItemName.Location = New System.Drawing.Point(12, 31)
        Me.LBoxInfoItemName.Name = "LBoxInfoItemName"
        Me.LBoxInfoItemName.Size = New System.Drawing.Size(221, 156)
        Me.LBoxInfoItemName.Sorted = True
        Me.LBoxInfoItemName.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(251, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 19)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "日付:"
        '
        'TBoxDay
        '
        Me.TBoxDay.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TBoxDay.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TBoxDay.Location = New System.Drawing.Point(302, 31)
        Me.TBoxDay.Name = "TBoxDay"
        Me.ToolTip1.SetToolTip(Me.TBoxDay, """今日"" または YYYYMMDD (例: 20240407) スペースで区切って列挙可能")
        Me.TBoxDay.Size = New System.Drawing.Size(466, 27)
        Me.TBoxDay.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(252, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 19)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "毎週:"
        '
        'TBoxDayOfWeek
        '
        Me.TBoxDayOfWeek.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TBoxDayOfWeek.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TBoxDayOfWeek.Location = New System.Drawing.Point(302, 64)
        Me.TBoxDayOfWeek.Name = "TBoxDayOfWeek"
        Me.ToolTip1.SetToolTip(Me.TBoxDayOfWeek, "例: 月水金 (スペースで区切らずに列挙する)")
        Me.TBoxDayOfWeek.Size = New System.Drawing.Size(466, 27)
        Me.TBoxDayOfWeek.TabIndex = 11
        '
        'TBoxDayOfMonth
        '
        Me.TBoxDayOfMonth.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TBoxDayOfMonth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TBoxDayOfMonth.Location = New System.Drawing.Point(303, 97)
        Me.TBoxDayOfMonth.Name = "TBoxDayOfMonth"
        Me.ToolTip1.SetToolTip(Me.TBoxDayOfMonth, "DD (例: 15) スペースで区切って列挙可能 (32=末日)")
        Me.TBoxDayOfMonth.Size = New System.Drawing.Size(465, 27)
        Me.TBoxDayOfMonth.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(252, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 19)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "毎月:"
        '
        'TBoxDayOfYear
        '
        Me.TBoxDayOfYear.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TBoxDayOfYear.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TBoxDayOfYear.Location = New System.Drawing.Point(303, 130)
        Me.TBoxDayOfYear.Name = "TBoxDayOfYear"
        Me.ToolTip1.SetToolTip(Me.TBoxDayOfYear, "MMDD (例: 415 1025) スペースで区切って列挙可能")
        Me.TBoxDayOfYear.Size = New System.Drawing.Size(465, 27)
        Me.TBoxDayOfYear.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(252, 133)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 19)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "毎年:"
        '
        'TBoxAlarmAt
        '
        Me.TBoxAlarmAt.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TBoxAlarmAt.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TBoxAlarmAt.Location = New System.Drawing.Point(303, 163)
        Me.TBoxAlarmAt.Name = "TBoxAlarmAt"
        Me.ToolTip1.SetToolTip(Me.TBoxAlarmAt, "HHDD (例: 715 1530) スペースで区切って列挙可能")
        Me.TBoxAlarmAt.Size = New System.Drawing.Size(465, 27)
        Me.TBoxAlarmAt.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(252, 166)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 19)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "時刻:"
        '
        'TBoxAlarmSound
        '
        Me.TBoxAlarmSound.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TBoxAlarmSound.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TBoxAlarmSound.Location = New System.Drawing.Point(318, 196)
        Me.TBoxAlarmSound.Multiline = True
        Me.TBoxAlarmSound.Name = "TBoxAlarmSound"
        Me.ToolTip1.SetToolTip(Me.TBoxAlarmSound, "サウンドファイルのフルパス名 ブランクにすると音は鳴らない")
        Me.TBoxAlarmSound.Size = New System.Drawing.Size(407, 42)
        Me.TBoxAlarmSound.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(252, 199)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 19)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "サウンド:"
        '
        'btnBrowseSound
        '
        Me.btnBrowseSound.Location = New System.Drawing.Point(731, 193)
        Me.btnBrowseSound.Name = "btnBrowseSound"
        Me.btnBrowseSound.Size = New System.Drawing.Size(37, 32)
        Me.btnBrowseSound.TabIndex = 16
        Me.btnBrowseSound.Text = "…"
        Me.ToolTip1.SetToolTip(Me.btnBrowseSound, "サウンドファイルを選択する")
        Me.btnBrowseSound.UseVisualStyleBackColor = True
        '
        'TBoxAlarmMessage
        '
        Me.TBoxAlarmMessage.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TBoxAlarmMessage.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TBoxAlarmMessage.Location = New System.Drawing.Point(319, 244)
        Me.TBoxAlarmMessage.Multiline = True
        Me.TBoxAlarmMessage.Name = "TBoxAlarmMessage"
        Me.ToolTip1.SetToolTip(Me.TBoxAlarmMessage, "表示するメッセージ。改行は ""<br>""")
        Me.TBoxAlarmMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TBoxAlarmMessage.Size = New System.Drawing.Size(449, 50)
        Me.TBoxAlarmMessage.TabIndex = 17
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(243, 247)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(70, 19)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "メッセージ:"
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(141, 270)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(92, 32)
        Me.btnPreview.TabIndex = 9
        Me.btnPreview.Text = "テスト表示"
        Me.ToolTip1.SetToolTip(Me.btnPreview, "現在のアラームをテスト表示する")
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(101, 194)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(63, 32)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "保存"
        Me.ToolTip1.SetToolTip(Me.btnSave, "現在の設定を保存")
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(12, 193)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(83, 32)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "別名保存"
        Me.ToolTip1.SetToolTip(Me.btnSaveAs, "現在の設定に別の名前を付けて保存")
        Me.btnSaveAs.UseVisualStyleBackColor = True
        '
        'btnCancelChange
        '
        Me.btnCancelChange.Location = New System.Drawing.Point(101, 232)
        Me.btnCancelChange.Name = "btnCancelChange"
        Me.btnCancelChange.Size = New System.Drawing.Size(83, 32)
        Me.btnCancelChange.TabIndex = 5
        Me.btnCancelChange.Text = "変更取消"
        Me.ToolTip1.SetToolTip(Me.btnCancelChange, "変更を取り消す")
        Me.btnCancelChange.UseVisualStyleBackColor = True
        '
        'btnPause
        '
        Me.btnPause.Location = New System.Drawing.Point(12, 270)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Size = New System.Drawing.Size(53, 32)
        Me.btnPause.TabIndex = 7
        Me.btnPause.Text = "休止"
        Me.ToolTip1.SetToolTip(Me.btnPause, "現在のアラーム設定を一時的にオフにする")
        Me.btnPause.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(252, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 19)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "設定内容:"
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(170, 194)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(63, 32)
        Me.btnNew.TabIndex = 1
        Me.btnNew.Text = "新規"
        Me.ToolTip1.SetToolTip(Me.btnNew, "新規のアラーム設定を追加")
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(190, 232)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(43, 32)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "×"
        Me.ToolTip1.SetToolTip(Me.btnDelete, "現在の設定を削除する")
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnRename
        '
        Me.btnRename.Location = New System.Drawing.Point(12, 232)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(83, 32)
        Me.btnRename.TabIndex = 4
        Me.btnRename.Text = "名前変更"
        Me.ToolTip1.SetToolTip(Me.btnRename, "現在の設定の名前を変更")
        Me.btnRename.UseVisualStyleBackColor = True
        '
        'btnRestart
        '
        Me.btnRestart.Location = New System.Drawing.Point(71, 270)
        Me.btnRestart.Name = "btnRestart"
        Me.btnRestart.Size = New System.Drawing.Size(54, 32)
        Me.btnRestart.TabIndex = 8
        Me.btnRestart.Text = "再開"
        Me.ToolTip1.SetToolTip(Me.btnRestart, "現在のアラーム設定をオンに戻す")
        Me.btnRestart.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.nudAutoCloseTime)
        Me.GroupBox1.Controls.Add(Me.rbAutoClose)
        Me.GroupBox1.Controls.Add(Me.rbManualClose)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 424)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(399, 58)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "アラームメッセージを自動的に閉じるか"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(332, 30)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(39, 19)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "秒後"
        '
        'nudAutoCloseTime
        '
        Me.nudAutoCloseTime.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAutoCloseTime.Location = New System.Drawing.Point(281, 26)
        Me.nudAutoCloseTime.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudAutoCloseTime.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAutoCloseTime.Name = "nudAutoCloseTime"
        Me.nudAutoCloseTime.Size = New System.Drawing.Size(45, 27)
        Me.nudAutoCloseTime.TabIndex = 2
        Me.nudAutoCloseTime.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'rbAutoClose
        '
        Me.rbAutoClose.AutoSize = True
        Me.rbAutoClose.Location = New System.Drawing.Point(147, 26)
        Me.rbAutoClose.Name = "rbAutoClose"
        Me.rbAutoClose.Size = New System.Drawing.Size(136, 23)
        Me.rbAutoClose.TabIndex = 1
        Me.rbAutoClose.TabStop = True
        Me.rbAutoClose.Text = "自動的に閉じる："
        Me.rbAutoClose.UseVisualStyleBackColor = True
        '
        'rbManualClose
        '
        Me.rbManualClose.AutoSize = True
        Me.rbManualClose.Location = New System.Drawing.Point(24, 26)
        Me.rbManualClose.Name = "rbManualClose"
        Me.rbManualClose.Size = New System.Drawing.Size(106, 23)
        Me.rbManualClose.TabIndex = 0
        Me.rbManualClose.TabStop = True
        Me.rbManualClose.Text = "手動で閉じる"
        Me.rbManualClose.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(431, 442)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(76, 31)
        Me.btnHelp.TabIndex = 33
        Me.btnHelp.Text = "ヘルプ"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 494)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnRestart)
        Me.Controls.Add(Me.btnRename)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.btnPause)
        Me.Controls.Add(Me.btnCancelChange)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TBoxAlarmMessage)
        Me.Controls.Add(Me.btnBrowseSound)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TBoxAlarmSound)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TBoxAlarmAt)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TBoxDayOfYear)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TBoxDayOfMonth)
        Me.Controls.Add(Me.TBoxDayOfWeek)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TBoxDay)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LBoxInfoItemName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblCurDateTime)
        Me.Controls.Add(Me.TextBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TnAlarm - 柔軟に設定できるアラーム"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudAutoCloseTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents lblCurDateTime As Label
    Friend WithEvents AxWindowsMediaPlayer1 As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents Label1 As Label
    Friend WithEvents LBoxInfoItemName As ListBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TBoxDay As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TBoxDayOfWeek As TextBox
    Friend WithEvents TBoxDayOfMonth As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TBoxDayOfYear As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TBoxAlarmAt As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TBoxAlarmSound As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents btnBrowseSound As Button
    Friend WithEvents TBoxAlarmMessage As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents btnPreview As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnSaveAs As Button
    Friend WithEvents btnCancelChange As Button
    Friend WithEvents btnPause As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents btnNew As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnRename As Button
    Friend WithEvents AxWindowsMediaPlayer2 As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents btnRestart As Button
    Friend WithEvents AxWindowsMediaPlayer3 As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents nudAutoCloseTime As NumericUpDown
    Friend WithEvents rbAutoClose As RadioButton
    Friend WithEvents rbManualClose As RadioButton
    Friend WithEvents btnHelp As Button
End Class
