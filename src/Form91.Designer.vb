<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form91
    Inherits Form11

    'Windows フォーム デザイナーで必要です。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Button9.Location = New System.Drawing.Point(828, 316)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(76, 26)
        Me.Button9.TabIndex = 11
        Me.Button9.Text = "選択印刷"
        Me.Button9.UseVisualStyleBackColor = True
        Me.Controls.Add(Me.Button9)
        Me.Name = "Form91"
        Me.Text = "Form91"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button9 As Button
End Class
