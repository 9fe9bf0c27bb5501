<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsFrm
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
        Me.update_btn = New System.Windows.Forms.Button()
        Me.close_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'update_btn
        '
        Me.update_btn.Location = New System.Drawing.Point(12, 85)
        Me.update_btn.Name = "update_btn"
        Me.update_btn.Size = New System.Drawing.Size(227, 126)
        Me.update_btn.TabIndex = 0
        Me.update_btn.Text = "Update on next run"
        Me.update_btn.UseVisualStyleBackColor = True
        '
        'close_btn
        '
        Me.close_btn.Location = New System.Drawing.Point(12, 232)
        Me.close_btn.Name = "close_btn"
        Me.close_btn.Size = New System.Drawing.Size(227, 126)
        Me.close_btn.TabIndex = 1
        Me.close_btn.Text = "Just Close"
        Me.close_btn.UseVisualStyleBackColor = True
        '
        'SettingsFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.close_btn)
        Me.Controls.Add(Me.update_btn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "SettingsFrm"
        Me.Text = "SettingsFrm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents update_btn As Button
    Friend WithEvents close_btn As Button
End Class
