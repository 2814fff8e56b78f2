<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class console
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the form with its single scan button through the designer-generated
    ''' InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.startscan = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'startscan
        '
        Me.startscan.Location = New System.Drawing.Point(33, 30)
        Me.startscan.Name = "startscan"
        Me.startscan.Size = New System.Drawing.Size(150, 25)
        Me.startscan.TabIndex = 0
        Me.startscan.Text = "Start threat scan"
        Me.startscan.UseVisualStyleBackColor = True
        '
        'console
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(216, 85)
        Me.Controls.Add(Me.startscan)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "console"
        Me.Text = "RProtect S7"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents startscan As System.Windows.Forms.Button

    Private Sub startscan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles startscan.Click
        ' Shows the default threatscan instance and only hides this form, so the same console
        ' instance can be shown again later.
        threatscan.Show()
        Me.Hide()
    End Sub
End Class
