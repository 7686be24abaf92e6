<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.devices_grid = New System.Windows.Forms.DataGridView()
        Me.scan_button = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.gateway4 = New System.Windows.Forms.TextBox()
        Me.gateway3 = New System.Windows.Forms.TextBox()
        Me.gateway2 = New System.Windows.Forms.TextBox()
        Me.gateway1 = New System.Windows.Forms.TextBox()
        Me.subnet4 = New System.Windows.Forms.TextBox()
        Me.subnet3 = New System.Windows.Forms.TextBox()
        Me.subnet2 = New System.Windows.Forms.TextBox()
        Me.subnet1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.write_button = New System.Windows.Forms.Button()
        Me.ip_addr4 = New System.Windows.Forms.TextBox()
        Me.ip_addr3 = New System.Windows.Forms.TextBox()
        Me.ip_addr2 = New System.Windows.Forms.TextBox()
        Me.ip_addr1 = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CheckedListBox2 = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.devices_grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.devices_grid)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 184)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1086, 354)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Devices"
        '
        'devices_grid
        '
        Me.devices_grid.AllowUserToAddRows = False
        Me.devices_grid.AllowUserToDeleteRows = False
        Me.devices_grid.AllowUserToResizeColumns = False
        Me.devices_grid.AllowUserToResizeRows = False
        Me.devices_grid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.devices_grid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.ControlDark
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.devices_grid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.devices_grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.NullValue = Nothing
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.devices_grid.DefaultCellStyle = DataGridViewCellStyle2
        Me.devices_grid.Enabled = False
        Me.devices_grid.Location = New System.Drawing.Point(7, 21)
        Me.devices_grid.MultiSelect = False
        Me.devices_grid.Name = "devices_grid"
        Me.devices_grid.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.devices_grid.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.devices_grid.RowHeadersVisible = False
        Me.devices_grid.RowHeadersWidth = 51
        Me.devices_grid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.devices_grid.RowTemplate.Height = 24
        Me.devices_grid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.devices_grid.Size = New System.Drawing.Size(1071, 322)
        Me.devices_grid.TabIndex = 0
        '
        'scan_button
        '
        Me.scan_button.Location = New System.Drawing.Point(20, 43)
        Me.scan_button.Name = "scan_button"
        Me.scan_button.Size = New System.Drawing.Size(118, 90)
        Me.scan_button.TabIndex = 5
        Me.scan_button.Text = "Scan"
        Me.scan_button.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.scan_button)
        Me.GroupBox3.Location = New System.Drawing.Point(509, 9)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(156, 172)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Command"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.gateway4)
        Me.GroupBox2.Controls.Add(Me.gateway3)
        Me.GroupBox2.Controls.Add(Me.gateway2)
        Me.GroupBox2.Controls.Add(Me.gateway1)
        Me.GroupBox2.Controls.Add(Me.subnet4)
        Me.GroupBox2.Controls.Add(Me.subnet3)
        Me.GroupBox2.Controls.Add(Me.subnet2)
        Me.GroupBox2.Controls.Add(Me.subnet1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.write_button)
        Me.GroupBox2.Controls.Add(Me.ip_addr4)
        Me.GroupBox2.Controls.Add(Me.ip_addr3)
        Me.GroupBox2.Controls.Add(Me.ip_addr2)
        Me.GroupBox2.Controls.Add(Me.ip_addr1)
        Me.GroupBox2.Location = New System.Drawing.Point(671, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(427, 172)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Settings"
        '
        'gateway4
        '
        Me.gateway4.Enabled = False
        Me.gateway4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gateway4.Location = New System.Drawing.Point(240, 116)
        Me.gateway4.Name = "gateway4"
        Me.gateway4.Size = New System.Drawing.Size(40, 22)
        Me.gateway4.TabIndex = 15
        Me.gateway4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'gateway3
        '
        Me.gateway3.Enabled = False
        Me.gateway3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gateway3.Location = New System.Drawing.Point(194, 116)
        Me.gateway3.Name = "gateway3"
        Me.gateway3.Size = New System.Drawing.Size(40, 22)
        Me.gateway3.TabIndex = 14
        Me.gateway3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'gateway2
        '
        Me.gateway2.Enabled = False
        Me.gateway2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gateway2.Location = New System.Drawing.Point(146, 116)
        Me.gateway2.Name = "gateway2"
        Me.gateway2.Size = New System.Drawing.Size(40, 22)
        Me.gateway2.TabIndex = 13
        Me.gateway2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'gateway1
        '
        Me.gateway1.Enabled = False
        Me.gateway1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gateway1.Location = New System.Drawing.Point(100, 116)
        Me.gateway1.Name = "gateway1"
        Me.gateway1.Size = New System.Drawing.Size(40, 22)
        Me.gateway1.TabIndex = 12
        Me.gateway1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'subnet4
        '
        Me.subnet4.Enabled = False
        Me.subnet4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.subnet4.Location = New System.Drawing.Point(240, 77)
        Me.subnet4.Name = "subnet4"
        Me.subnet4.Size = New System.Drawing.Size(40, 22)
        Me.subnet4.TabIndex = 11
        Me.subnet4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'subnet3
        '
        Me.subnet3.Enabled = False
        Me.subnet3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.subnet3.Location = New System.Drawing.Point(194, 77)
        Me.subnet3.Name = "subnet3"
        Me.subnet3.Size = New System.Drawing.Size(40, 22)
        Me.subnet3.TabIndex = 10
        Me.subnet3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'subnet2
        '
        Me.subnet2.Enabled = False
        Me.subnet2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.subnet2.Location = New System.Drawing.Point(146, 77)
        Me.subnet2.Name = "subnet2"
        Me.subnet2.Size = New System.Drawing.Size(40, 22)
        Me.subnet2.TabIndex = 9
        Me.subnet2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'subnet1
        '
        Me.subnet1.Enabled = False
        Me.subnet1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.subnet1.Location = New System.Drawing.Point(100, 77)
        Me.subnet1.Name = "subnet1"
        Me.subnet1.Size = New System.Drawing.Size(40, 22)
        Me.subnet1.TabIndex = 8
        Me.subnet1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 119)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 17)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Gateway:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Subnet Mask:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 17)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "IP-Address:"
        '
        'write_button
        '
        Me.write_button.Enabled = False
        Me.write_button.Location = New System.Drawing.Point(297, 70)
        Me.write_button.Name = "write_button"
        Me.write_button.Size = New System.Drawing.Size(122, 37)
        Me.write_button.TabIndex = 4
        Me.write_button.Text = "Send to Device"
        Me.write_button.UseVisualStyleBackColor = True
        '
        'ip_addr4
        '
        Me.ip_addr4.Enabled = False
        Me.ip_addr4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ip_addr4.Location = New System.Drawing.Point(240, 41)
        Me.ip_addr4.Name = "ip_addr4"
        Me.ip_addr4.Size = New System.Drawing.Size(40, 22)
        Me.ip_addr4.TabIndex = 3
        Me.ip_addr4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ip_addr3
        '
        Me.ip_addr3.Enabled = False
        Me.ip_addr3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ip_addr3.Location = New System.Drawing.Point(194, 41)
        Me.ip_addr3.Name = "ip_addr3"
        Me.ip_addr3.Size = New System.Drawing.Size(40, 22)
        Me.ip_addr3.TabIndex = 2
        Me.ip_addr3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ip_addr2
        '
        Me.ip_addr2.Enabled = False
        Me.ip_addr2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ip_addr2.Location = New System.Drawing.Point(146, 41)
        Me.ip_addr2.Name = "ip_addr2"
        Me.ip_addr2.Size = New System.Drawing.Size(40, 22)
        Me.ip_addr2.TabIndex = 1
        Me.ip_addr2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ip_addr1
        '
        Me.ip_addr1.Enabled = False
        Me.ip_addr1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ip_addr1.Location = New System.Drawing.Point(100, 41)
        Me.ip_addr1.Name = "ip_addr1"
        Me.ip_addr1.Size = New System.Drawing.Size(40, 22)
        Me.ip_addr1.TabIndex = 0
        Me.ip_addr1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckedListBox1)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 9)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(288, 172)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Network Adapters"
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(7, 21)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(275, 140)
        Me.CheckedListBox1.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CheckedListBox2)
        Me.GroupBox5.Location = New System.Drawing.Point(306, 9)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(197, 172)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Active Local IP-Addresses"
        '
        'CheckedListBox2
        '
        Me.CheckedListBox2.CheckOnClick = True
        Me.CheckedListBox2.FormattingEnabled = True
        Me.CheckedListBox2.Location = New System.Drawing.Point(6, 22)
        Me.CheckedListBox2.Name = "CheckedListBox2"
        Me.CheckedListBox2.Size = New System.Drawing.Size(185, 140)
        Me.CheckedListBox2.TabIndex = 0
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1111, 550)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "IP-Config V1.00"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.devices_grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents devices_grid As DataGridView
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents scan_button As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ip_addr1 As TextBox
    Friend WithEvents ip_addr4 As TextBox
    Friend WithEvents ip_addr3 As TextBox
    Friend WithEvents ip_addr2 As TextBox
    Friend WithEvents write_button As Button
    Friend WithEvents gateway4 As TextBox
    Friend WithEvents gateway3 As TextBox
    Friend WithEvents gateway2 As TextBox
    Friend WithEvents gateway1 As TextBox
    Friend WithEvents subnet4 As TextBox
    Friend WithEvents subnet3 As TextBox
    Friend WithEvents subnet2 As TextBox
    Friend WithEvents subnet1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents CheckedListBox1 As CheckedListBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents CheckedListBox2 As CheckedListBox
End Class
