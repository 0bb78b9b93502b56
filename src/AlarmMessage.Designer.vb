<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AlarmMessage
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
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.lblOrigin = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.nudReinformTime = New System.Windows.Forms.NumericUpDown()
        Me.btnSnooze = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.nudReinformTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDateTime
        '
        Me.lblDateTime.AutoSize = True
        Me.lblDateTime.Location = New System.Drawing.Point(12, 9)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.Size = New System.Drawing.Size(57, 19)
        Me.lblDateTime.TabIndex = 0
        Me.lblDateTime.Text = "Label1"
        '
        'lblOrigin
        '
        Me.lblOrigin.AutoSize = True
        Me.lblOrigin.Location = New System.Drawing.Point(12, 38)
        Me.lblOrigin.Name = "lblOrigin"
        Me.lblOrigin.Size = New System.Drawing.Size(57, 19)
        Me.lblOrigin.TabIndex = 1
        Me.lblOrigin.Text = "Label2"
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblMessage.Location = New System.Drawing.Point(12, 67)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(456, 140)
        Me.lblMessage.TabIndex = 2
        Me.lblMessage.Text = "Label3"
        '
        'nudReinformTime
        '
        Me.nudReinformTime.Location = New System.Drawing.Point(214, 221)
        Me.nudReinformTime.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudReinformTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudReinformTime.Name = "nudReinformTime"
        Me.nudReinformTime.Size = New System.Drawing.Size(50, 27)
        Me.nudReinformTime.TabIndex = 3
        Me.nudReinformTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'btnSnooze
        '
        Me.btnSnooze.Location = New System.Drawing.Point(270, 218)
        Me.btnSnooze.Name = "btnSnooze"
        Me.btnSnooze.Size = New System.Drawing.Size(92, 32)
        Me.btnSnooze.TabIndex = 4
        Me.btnSnooze.Text = "再通知"
        Me.btnSnooze.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(376, 218)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 32)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'AlarmMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 262)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSnooze)
        Me.Controls.Add(Me.nudReinformTime)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblOrigin)
        Me.Controls.Add(Me.lblDateTime)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AlarmMessage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TnAlarm - アラーム"
        CType(Me.nudReinformTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDateTime As Label
    Friend WithEvents lblOrigin As Label
    Friend WithEvents lblMessage As Label
    Friend WithEvents nudReinformTime As NumericUpDown
    Friend WithEvents btnSnooze As Button
    Friend WithEvents btnClose As Button
End Class
