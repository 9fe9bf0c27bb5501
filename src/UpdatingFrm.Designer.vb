<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdatingFrm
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
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.info_lbl = New System.Windows.Forms.Label()
        Me.message_lbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 414)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(800, 36)
        Me.ProgressBar1.TabIndex = 0
        '
        'info_lbl
        '
        Me.info_lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.info_lbl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.info_lbl.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.info_lbl.Location = New System.Drawing.Point(0, 383)
        Me.info_lbl.Name = "info_lbl"
        Me.info_lbl.Size = New System.Drawing.Size(800, 31)
        Me.info_lbl.TabIndex = 1
        Me.info_lbl.Text = "-"
        Me.info_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'message_lbl
        '
        Me.message_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.message_lbl.Font = New System.Drawing.Font("Calibri", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.message_lbl.Location = New System.Drawing.Point(0, 0)
        Me.message_lbl.Name = "message_lbl"
        Me.message_lbl.Size = New System.Drawing.Size(800, 383)
        Me.message_lbl.TabIndex = 2
        Me.message_lbl.Text = "-"
        Me.message_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UpdatingFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.message_lbl)
        Me.Controls.Add(Me.info_lbl)
        Me.Controls.Add(Me.ProgressBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "UpdatingFrm"
        Me.Text = "UpdatingFrm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents info_lbl As Label
    Friend WithEvents message_lbl As Label
End Class
