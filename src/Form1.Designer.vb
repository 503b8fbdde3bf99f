<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 12)
        Me.Label7.Text = "Alt + Tab blocked:"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(160, 12)
        Me.Label3.Text = "0"
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 37)
        Me.Label8.Text = "Alt + Escape blocked:"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(160, 37)
        Me.Label2.Text = "0"
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 62)
        Me.Label9.Text = "Alt + F4 blocked:"
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(160, 62)
        Me.Label1.Text = "0"
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 87)
        Me.Label10.Text = "Ctrl + Esc blocked:"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(160, 87)
        Me.Label4.Text = "0"
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 112)
        Me.Label11.Text = "Start Menu blocked:"
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(160, 112)
        Me.Label6.Text = "0"
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 137)
        Me.ClientSize = New System.Drawing.Size(220, 165)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
End Class
