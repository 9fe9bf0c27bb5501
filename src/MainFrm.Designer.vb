<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainFrm))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.debug_btn = New System.Windows.Forms.Button()
        Me.dt_lbl = New System.Windows.Forms.Label()
        Me.exit_lbl = New System.Windows.Forms.Label()
        Me.info_lbl = New System.Windows.Forms.Label()
        Me.instructor_panel = New System.Windows.Forms.Panel()
        Me.cancel_btn = New System.Windows.Forms.Button()
        Me.open_class_btn = New System.Windows.Forms.Button()
        Me.classes_list = New System.Windows.Forms.ComboBox()
        Me.update_panel = New System.Windows.Forms.Panel()
        Me.update_label = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.instructor_panel.SuspendLayout()
        Me.update_panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.debug_btn)
        Me.Panel1.Controls.Add(Me.dt_lbl)
        Me.Panel1.Controls.Add(Me.exit_lbl)
        Me.Panel1.Controls.Add(Me.info_lbl)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(600, 82)
        Me.Panel1.TabIndex = 0
        '
        'debug_btn
        '
        Me.debug_btn.Location = New System.Drawing.Point(388, 37)
        Me.debug_btn.Name = "debug_btn"
        Me.debug_btn.Size = New System.Drawing.Size(199, 23)
        Me.debug_btn.TabIndex = 3
        Me.debug_btn.Text = "Instructor Detected"
        Me.debug_btn.UseVisualStyleBackColor = True
        '
        'dt_lbl
        '
        Me.dt_lbl.AutoSize = True
        Me.dt_lbl.Dock = System.Windows.Forms.DockStyle.Left
        Me.dt_lbl.Font = New System.Drawing.Font("Calibri", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dt_lbl.ForeColor = System.Drawing.Color.RoyalBlue
        Me.dt_lbl.Location = New System.Drawing.Point(0, 0)
        Me.dt_lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.dt_lbl.Name = "dt_lbl"
        Me.dt_lbl.Size = New System.Drawing.Size(121, 45)
        Me.dt_lbl.TabIndex = 2
        Me.dt_lbl.Text = "Label1"
        '
        'exit_lbl
        '
        Me.exit_lbl.Dock = System.Windows.Forms.DockStyle.Right
        Me.exit_lbl.Location = New System.Drawing.Point(536, 0)
        Me.exit_lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.exit_lbl.Name = "exit_lbl"
        Me.exit_lbl.Size = New System.Drawing.Size(62, 80)
        Me.exit_lbl.TabIndex = 1
        '
        'info_lbl
        '
        Me.info_lbl.BackColor = System.Drawing.Color.White
        Me.info_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.info_lbl.Font = New System.Drawing.Font("Calibri", 28.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.info_lbl.ForeColor = System.Drawing.Color.RoyalBlue
        Me.info_lbl.Location = New System.Drawing.Point(0, 0)
        Me.info_lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.info_lbl.Name = "info_lbl"
        Me.info_lbl.Size = New System.Drawing.Size(598, 80)
        Me.info_lbl.TabIndex = 0
        Me.info_lbl.Text = "Label1"
        Me.info_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'instructor_panel
        '
        Me.instructor_panel.BackColor = System.Drawing.Color.Transparent
        Me.instructor_panel.Controls.Add(Me.cancel_btn)
        Me.instructor_panel.Controls.Add(Me.open_class_btn)
        Me.instructor_panel.Controls.Add(Me.classes_list)
        Me.instructor_panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.instructor_panel.Location = New System.Drawing.Point(0, 82)
        Me.instructor_panel.Margin = New System.Windows.Forms.Padding(2)
        Me.instructor_panel.Name = "instructor_panel"
        Me.instructor_panel.Size = New System.Drawing.Size(600, 284)
        Me.instructor_panel.TabIndex = 1
        '
        'cancel_btn
        '
        Me.cancel_btn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cancel_btn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cancel_btn.Font = New System.Drawing.Font("Calibri", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cancel_btn.ForeColor = System.Drawing.Color.RoyalBlue
        Me.cancel_btn.Location = New System.Drawing.Point(0, -16)
        Me.cancel_btn.Margin = New System.Windows.Forms.Padding(2)
        Me.cancel_btn.Name = "cancel_btn"
        Me.cancel_btn.Size = New System.Drawing.Size(600, 150)
        Me.cancel_btn.TabIndex = 2
        Me.cancel_btn.Text = "Cancel "
        Me.cancel_btn.UseVisualStyleBackColor = True
        '
        'open_class_btn
        '
        Me.open_class_btn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.open_class_btn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.open_class_btn.Font = New System.Drawing.Font("Calibri", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.open_class_btn.ForeColor = System.Drawing.Color.RoyalBlue
        Me.open_class_btn.Location = New System.Drawing.Point(0, 134)
        Me.open_class_btn.Margin = New System.Windows.Forms.Padding(2)
        Me.open_class_btn.Name = "open_class_btn"
        Me.open_class_btn.Size = New System.Drawing.Size(600, 150)
        Me.open_class_btn.TabIndex = 1
        Me.open_class_btn.Text = "Open Class"
        Me.open_class_btn.UseVisualStyleBackColor = True
        '
        'classes_list
        '
        Me.classes_list.BackColor = System.Drawing.Color.White
        Me.classes_list.Dock = System.Windows.Forms.DockStyle.Top
        Me.classes_list.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.classes_list.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.classes_list.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.classes_list.ForeColor = System.Drawing.Color.RoyalBlue
        Me.classes_list.FormattingEnabled = True
        Me.classes_list.Location = New System.Drawing.Point(0, 0)
        Me.classes_list.Margin = New System.Windows.Forms.Padding(2)
        Me.classes_list.Name = "classes_list"
        Me.classes_list.Size = New System.Drawing.Size(600, 63)
        Me.classes_list.TabIndex = 0
        '
        'update_panel
        '
        Me.update_panel.BackColor = System.Drawing.Color.Transparent
        Me.update_panel.Controls.Add(Me.update_label)
        Me.update_panel.Location = New System.Drawing.Point(200, 133)
        Me.update_panel.Name = "update_panel"
        Me.update_panel.Size = New System.Drawing.Size(200, 100)
        Me.update_panel.TabIndex = 4
        Me.update_panel.Visible = False
        '
        'update_label
        '
        Me.update_label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.update_label.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.update_label.Location = New System.Drawing.Point(0, 0)
        Me.update_label.Name = "update_label"
        Me.update_label.Size = New System.Drawing.Size(200, 100)
        Me.update_label.TabIndex = 0
        Me.update_label.Text = "Label1"
        Me.update_label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MainFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(600, 366)
        Me.Controls.Add(Me.update_panel)
        Me.Controls.Add(Me.instructor_panel)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "MainFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.instructor_panel.ResumeLayout(False)
        Me.update_panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents exit_lbl As Label
    Friend WithEvents info_lbl As Label
    Friend WithEvents dt_lbl As Label
    Friend WithEvents instructor_panel As Panel
    Friend WithEvents open_class_btn As Button
    Friend WithEvents classes_list As ComboBox
    Friend WithEvents cancel_btn As Button
    Friend WithEvents update_panel As Panel
    Friend WithEvents update_label As Label
    Friend WithEvents debug_btn As Button
End Class
