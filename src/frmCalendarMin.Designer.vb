<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalendarMin
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmdTask = New System.Windows.Forms.Button()
        Me.lstToday = New System.Windows.Forms.ListBox()
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'cmdTask
        '
        Me.cmdTask.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdTask.Location = New System.Drawing.Point(5, 4)
        Me.cmdTask.Name = "cmdTask"
        Me.cmdTask.Size = New System.Drawing.Size(90, 30)
        Me.cmdTask.TabIndex = 0
        Me.cmdTask.Text = "タスク登録"
        Me.cmdTask.UseVisualStyleBackColor = False
        '
        'lstToday
        '
        Me.lstToday.FormattingEnabled = True
        Me.lstToday.Location = New System.Drawing.Point(5, 40)
        Me.lstToday.Name = "lstToday"
        Me.lstToday.Size = New System.Drawing.Size(350, 121)
        Me.lstToday.TabIndex = 1
        Me.lstToday.TabStop = False
        '
        'objTimer
        '
        Me.objTimer.Enabled = True
        Me.objTimer.Interval = 1000
        '
        'frmCalendarMin
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(360, 166)
        Me.Controls.Add(Me.lstToday)
        Me.Controls.Add(Me.cmdTask)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmCalendarMin"
        Me.Text = "valsaLio"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdTask As System.Windows.Forms.Button
    Friend WithEvents lstToday As System.Windows.Forms.ListBox
    Friend WithEvents objTimer As System.Windows.Forms.Timer
End Class
