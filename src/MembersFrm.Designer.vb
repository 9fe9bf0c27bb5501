<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MembersFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MembersFrm))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.close_class = New System.Windows.Forms.Button()
        Me.members_info_lbl = New System.Windows.Forms.Label()
        Me.members_access_lstbox = New System.Windows.Forms.ListBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.auto_panel = New System.Windows.Forms.Panel()
        Me.count_class_lbl = New System.Windows.Forms.Label()
        Me.validity_info = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.isvalid_lbl = New System.Windows.Forms.Label()
        Me.manual_lbl = New System.Windows.Forms.Label()
        Me.member_fullname = New System.Windows.Forms.Label()
        Me.member_id = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.member_picture = New System.Windows.Forms.PictureBox()
        Me.manual_panel = New System.Windows.Forms.Panel()
        Me.auto_lbl = New System.Windows.Forms.Label()
        Me.Confirm_btn = New System.Windows.Forms.Button()
        Me.members_cmbx = New System.Windows.Forms.ComboBox()
        Me.name_txt = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.auto_panel.SuspendLayout()
        CType(Me.member_picture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.manual_panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.close_class)
        Me.Panel1.Controls.Add(Me.members_info_lbl)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(995, 93)
        Me.Panel1.TabIndex = 0
        '
        'close_class
        '
        Me.close_class.Dock = System.Windows.Forms.DockStyle.Right
        Me.close_class.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.close_class.Font = New System.Drawing.Font("Calibri", 16.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.close_class.ForeColor = System.Drawing.Color.RoyalBlue
        Me.close_class.Location = New System.Drawing.Point(907, 0)
        Me.close_class.Margin = New System.Windows.Forms.Padding(2)
        Me.close_class.Name = "close_class"
        Me.close_class.Size = New System.Drawing.Size(88, 93)
        Me.close_class.TabIndex = 3
        Me.close_class.Text = "Close Class"
        Me.close_class.UseVisualStyleBackColor = True
        '
        'members_info_lbl
        '
        Me.members_info_lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.members_info_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.members_info_lbl.Font = New System.Drawing.Font("Calibri", 28.2!, System.Drawing.FontStyle.Bold)
        Me.members_info_lbl.ForeColor = System.Drawing.Color.RoyalBlue
        Me.members_info_lbl.Location = New System.Drawing.Point(0, 0)
        Me.members_info_lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.members_info_lbl.Name = "members_info_lbl"
        Me.members_info_lbl.Size = New System.Drawing.Size(995, 93)
        Me.members_info_lbl.TabIndex = 0
        Me.members_info_lbl.Text = "Label1"
        Me.members_info_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'members_access_lstbox
        '
        Me.members_access_lstbox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.members_access_lstbox.Font = New System.Drawing.Font("Calibri", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.members_access_lstbox.ForeColor = System.Drawing.Color.RoyalBlue
        Me.members_access_lstbox.FormattingEnabled = True
        Me.members_access_lstbox.ItemHeight = 39
        Me.members_access_lstbox.Location = New System.Drawing.Point(0, 445)
        Me.members_access_lstbox.Margin = New System.Windows.Forms.Padding(2)
        Me.members_access_lstbox.Name = "members_access_lstbox"
        Me.members_access_lstbox.Size = New System.Drawing.Size(995, 238)
        Me.members_access_lstbox.TabIndex = 11
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.auto_panel)
        Me.Panel2.Controls.Add(Me.manual_panel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 93)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(995, 352)
        Me.Panel2.TabIndex = 13
        '
        'auto_panel
        '
        Me.auto_panel.BackColor = System.Drawing.Color.Transparent
        Me.auto_panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.auto_panel.Controls.Add(Me.Label5)
        Me.auto_panel.Controls.Add(Me.count_class_lbl)
        Me.auto_panel.Controls.Add(Me.validity_info)
        Me.auto_panel.Controls.Add(Me.Label6)
        Me.auto_panel.Controls.Add(Me.isvalid_lbl)
        Me.auto_panel.Controls.Add(Me.manual_lbl)
        Me.auto_panel.Controls.Add(Me.member_fullname)
        Me.auto_panel.Controls.Add(Me.member_id)
        Me.auto_panel.Controls.Add(Me.Label2)
        Me.auto_panel.Controls.Add(Me.Label1)
        Me.auto_panel.Controls.Add(Me.member_picture)
        Me.auto_panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.auto_panel.ForeColor = System.Drawing.Color.Black
        Me.auto_panel.Location = New System.Drawing.Point(0, 0)
        Me.auto_panel.Margin = New System.Windows.Forms.Padding(2)
        Me.auto_panel.Name = "auto_panel"
        Me.auto_panel.Size = New System.Drawing.Size(995, 352)
        Me.auto_panel.TabIndex = 15
        '
        'count_class_lbl
        '
        Me.count_class_lbl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.count_class_lbl.Font = New System.Drawing.Font("Calibri", 72.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.count_class_lbl.ForeColor = System.Drawing.Color.RoyalBlue
        Me.count_class_lbl.Location = New System.Drawing.Point(0, 236)
        Me.count_class_lbl.Name = "count_class_lbl"
        Me.count_class_lbl.Size = New System.Drawing.Size(905, 112)
        Me.count_class_lbl.TabIndex = 11
        Me.count_class_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'validity_info
        '
        Me.validity_info.AutoSize = True
        Me.validity_info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.validity_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.validity_info.ForeColor = System.Drawing.Color.RoyalBlue
        Me.validity_info.Location = New System.Drawing.Point(527, 166)
        Me.validity_info.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.validity_info.Name = "validity_info"
        Me.validity_info.Size = New System.Drawing.Size(2, 41)
        Me.validity_info.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label6.Location = New System.Drawing.Point(232, 166)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(149, 39)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Validity:"
        '
        'isvalid_lbl
        '
        Me.isvalid_lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.isvalid_lbl.Dock = System.Windows.Forms.DockStyle.Right
        Me.isvalid_lbl.Location = New System.Drawing.Point(905, 0)
        Me.isvalid_lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.isvalid_lbl.Name = "isvalid_lbl"
        Me.isvalid_lbl.Size = New System.Drawing.Size(86, 348)
        Me.isvalid_lbl.TabIndex = 8
        '
        'manual_lbl
        '
        Me.manual_lbl.AutoSize = True
        Me.manual_lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.manual_lbl.Font = New System.Drawing.Font("Calibri", 21.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.manual_lbl.ForeColor = System.Drawing.Color.RoyalBlue
        Me.manual_lbl.Location = New System.Drawing.Point(223, 228)
        Me.manual_lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.manual_lbl.Name = "manual_lbl"
        Me.manual_lbl.Size = New System.Drawing.Size(453, 38)
        Me.manual_lbl.TabIndex = 6
        Me.manual_lbl.Text = "Not found? Try manual input instead"
        '
        'member_fullname
        '
        Me.member_fullname.AutoSize = True
        Me.member_fullname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.member_fullname.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.member_fullname.ForeColor = System.Drawing.Color.RoyalBlue
        Me.member_fullname.Location = New System.Drawing.Point(527, 109)
        Me.member_fullname.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.member_fullname.Name = "member_fullname"
        Me.member_fullname.Size = New System.Drawing.Size(2, 41)
        Me.member_fullname.TabIndex = 5
        '
        'member_id
        '
        Me.member_id.AutoSize = True
        Me.member_id.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.member_id.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.member_id.ForeColor = System.Drawing.Color.RoyalBlue
        Me.member_id.Location = New System.Drawing.Point(527, 45)
        Me.member_id.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.member_id.Name = "member_id"
        Me.member_id.Size = New System.Drawing.Size(2, 41)
        Me.member_id.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label2.Location = New System.Drawing.Point(232, 111)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(269, 39)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Member Name:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label1.Location = New System.Drawing.Point(232, 47)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 39)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Member ID:"
        '
        'member_picture
        '
        Me.member_picture.Location = New System.Drawing.Point(8, 32)
        Me.member_picture.Margin = New System.Windows.Forms.Padding(2)
        Me.member_picture.Name = "member_picture"
        Me.member_picture.Size = New System.Drawing.Size(211, 216)
        Me.member_picture.TabIndex = 0
        Me.member_picture.TabStop = False
        '
        'manual_panel
        '
        Me.manual_panel.BackColor = System.Drawing.Color.Transparent
        Me.manual_panel.BackgroundImage = CType(resources.GetObject("manual_panel.BackgroundImage"), System.Drawing.Image)
        Me.manual_panel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.manual_panel.Controls.Add(Me.auto_lbl)
        Me.manual_panel.Controls.Add(Me.Confirm_btn)
        Me.manual_panel.Controls.Add(Me.members_cmbx)
        Me.manual_panel.Controls.Add(Me.name_txt)
        Me.manual_panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.manual_panel.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.manual_panel.ForeColor = System.Drawing.Color.RoyalBlue
        Me.manual_panel.Location = New System.Drawing.Point(0, 0)
        Me.manual_panel.Margin = New System.Windows.Forms.Padding(2)
        Me.manual_panel.Name = "manual_panel"
        Me.manual_panel.Size = New System.Drawing.Size(995, 352)
        Me.manual_panel.TabIndex = 12
        '
        'auto_lbl
        '
        Me.auto_lbl.AutoSize = True
        Me.auto_lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.auto_lbl.Font = New System.Drawing.Font("Calibri", 24.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.auto_lbl.ForeColor = System.Drawing.Color.RoyalBlue
        Me.auto_lbl.Location = New System.Drawing.Point(380, 227)
        Me.auto_lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.auto_lbl.Name = "auto_lbl"
        Me.auto_lbl.Size = New System.Drawing.Size(298, 41)
        Me.auto_lbl.TabIndex = 8
        Me.auto_lbl.Text = "Go Back to Automatic"
        '
        'Confirm_btn
        '
        Me.Confirm_btn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Confirm_btn.Font = New System.Drawing.Font("Calibri", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Confirm_btn.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Confirm_btn.Location = New System.Drawing.Point(272, 274)
        Me.Confirm_btn.Margin = New System.Windows.Forms.Padding(2)
        Me.Confirm_btn.Name = "Confirm_btn"
        Me.Confirm_btn.Size = New System.Drawing.Size(502, 150)
        Me.Confirm_btn.TabIndex = 2
        Me.Confirm_btn.Text = "Confirm"
        Me.Confirm_btn.UseVisualStyleBackColor = True
        '
        'members_cmbx
        '
        Me.members_cmbx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.members_cmbx.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.members_cmbx.Font = New System.Drawing.Font("Calibri", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.members_cmbx.ForeColor = System.Drawing.Color.RoyalBlue
        Me.members_cmbx.FormattingEnabled = True
        Me.members_cmbx.Location = New System.Drawing.Point(272, 123)
        Me.members_cmbx.Margin = New System.Windows.Forms.Padding(2)
        Me.members_cmbx.Name = "members_cmbx"
        Me.members_cmbx.Size = New System.Drawing.Size(502, 50)
        Me.members_cmbx.TabIndex = 1
        '
        'name_txt
        '
        Me.name_txt.Font = New System.Drawing.Font("Calibri", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.name_txt.ForeColor = System.Drawing.Color.ForestGreen
        Me.name_txt.Location = New System.Drawing.Point(271, 61)
        Me.name_txt.Margin = New System.Windows.Forms.Padding(2)
        Me.name_txt.Name = "name_txt"
        Me.name_txt.Size = New System.Drawing.Size(503, 50)
        Me.name_txt.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label5.Font = New System.Drawing.Font("Calibri", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label5.Location = New System.Drawing.Point(0, 181)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(905, 55)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Participants"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MembersFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(995, 683)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.members_access_lstbox)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "MembersFrm"
        Me.Text = "MembersFrm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.auto_panel.ResumeLayout(False)
        Me.auto_panel.PerformLayout()
        CType(Me.member_picture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.manual_panel.ResumeLayout(False)
        Me.manual_panel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents members_info_lbl As Label
    Friend WithEvents close_class As Button
    Friend WithEvents members_access_lstbox As ListBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents manual_panel As Panel
    Friend WithEvents auto_lbl As Label
    Friend WithEvents Confirm_btn As Button
    Friend WithEvents members_cmbx As ComboBox
    Friend WithEvents name_txt As TextBox
    Friend WithEvents auto_panel As Panel
    Friend WithEvents validity_info As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents isvalid_lbl As Label
    Friend WithEvents manual_lbl As Label
    Friend WithEvents member_fullname As Label
    Friend WithEvents member_id As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents member_picture As PictureBox
    Friend WithEvents count_class_lbl As Label
    Friend WithEvents Label5 As Label
End Class
