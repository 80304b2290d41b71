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
        Me.cmdTask = New System.Windows.Forms.Button()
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
        'frmCalendarMin
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(300, 40)
        Me.Controls.Add(Me.cmdTask)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmCalendarMin"
        Me.Text = "valsaLio"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdTask As System.Windows.Forms.Button
End Class
