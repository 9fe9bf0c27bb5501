<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PromptInstructor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.yes_btn = New System.Windows.Forms.Button()
        Me.cancel_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(728, 198)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Close Class ?"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'yes_btn
        '
        Me.yes_btn.BackColor = System.Drawing.Color.ForestGreen
        Me.yes_btn.Dock = System.Windows.Forms.DockStyle.Left
        Me.yes_btn.ForeColor = System.Drawing.Color.White
        Me.yes_btn.Location = New System.Drawing.Point(0, 198)
        Me.yes_btn.Name = "yes_btn"
        Me.yes_btn.Size = New System.Drawing.Size(233, 85)
        Me.yes_btn.TabIndex = 1
        Me.yes_btn.Text = "YES"
        Me.yes_btn.UseVisualStyleBackColor = False
        '
        'cancel_btn
        '
        Me.cancel_btn.BackColor = System.Drawing.Color.Crimson
        Me.cancel_btn.Dock = System.Windows.Forms.DockStyle.Right
        Me.cancel_btn.ForeColor = System.Drawing.Color.White
        Me.cancel_btn.Location = New System.Drawing.Point(506, 198)
        Me.cancel_btn.Name = "cancel_btn"
        Me.cancel_btn.Size = New System.Drawing.Size(222, 85)
        Me.cancel_btn.TabIndex = 2
        Me.cancel_btn.Text = "NO"
        Me.cancel_btn.UseVisualStyleBackColor = False
        '
        'PromptInstructor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(20.0!, 46.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(728, 283)
        Me.Controls.Add(Me.cancel_btn)
        Me.Controls.Add(Me.yes_btn)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Calibri", 28.2!, System.Drawing.FontStyle.Bold)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(9, 11, 9, 11)
        Me.Name = "PromptInstructor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PromptInstructor"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents yes_btn As Button
    Friend WithEvents cancel_btn As Button
End Class
