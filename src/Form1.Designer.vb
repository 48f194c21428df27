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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btnScan = New System.Windows.Forms.Button()
        Me.panelProgress = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.grid = New System.Windows.Forms.DataGridView()
        Me.colHwaddr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colServerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSerial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFirmware = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lastupdate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.chkQCMode = New System.Windows.Forms.CheckBox()
        Me.grpQCControls = New System.Windows.Forms.GroupBox()
        Me.btnPowerOff = New System.Windows.Forms.Button()
        Me.btnEject = New System.Windows.Forms.Button()
        Me.btnReboot = New System.Windows.Forms.Button()
        Me.btnAllZonesStop = New System.Windows.Forms.Button()
        Me.btnAllZonesPlay = New System.Windows.Forms.Button()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.txtSerialSearch = New System.Windows.Forms.TextBox()
        Me.btnSerialSearch = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.panelProgress.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpQCControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnScan
        '
        Me.btnScan.Location = New System.Drawing.Point(103, 275)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(111, 23)
        Me.btnScan.TabIndex = 0
        Me.btnScan.Text = "Scan Network"
        Me.btnScan.UseVisualStyleBackColor = True
        '
        'panelProgress
        '
        Me.panelProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelProgress.Controls.Add(Me.Label1)
        Me.panelProgress.Controls.Add(Me.ProgressBar1)
        Me.panelProgress.Location = New System.Drawing.Point(120, 132)
        Me.panelProgress.Name = "panelProgress"
        Me.panelProgress.Size = New System.Drawing.Size(200, 43)
        Me.panelProgress.TabIndex = 1
        Me.panelProgress.Visible = False
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(198, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Scanning network..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 18)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(198, 23)
        Me.ProgressBar1.TabIndex = 0
        '
        'grid
        '
        Me.grid.AllowUserToAddRows = False
        Me.grid.AllowUserToDeleteRows = False
        Me.grid.AllowUserToResizeRows = False
        Me.grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colHwaddr, Me.colServerName, Me.colSerial, Me.colIP, Me.colFirmware, Me.lastupdate})
        Me.grid.Enabled = False
        Me.grid.Location = New System.Drawing.Point(12, 12)
        Me.grid.Name = "grid"
        Me.grid.ReadOnly = True
        Me.grid.RowHeadersVisible = False
        Me.grid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid.ShowCellErrors = False
        Me.grid.ShowCellToolTips = False
        Me.grid.ShowEditingIcon = False
        Me.grid.ShowRowErrors = False
        Me.grid.Size = New System.Drawing.Size(424, 257)
        Me.grid.TabIndex = 2
        '
        'colHwaddr
        '
        Me.colHwaddr.HeaderText = "Hardware Address"
        Me.colHwaddr.Name = "colHwaddr"
        Me.colHwaddr.ReadOnly = True
        Me.colHwaddr.Visible = False
        '
        'colServerName
        '
        Me.colServerName.HeaderText = "Server Name"
        Me.colServerName.Name = "colServerName"
        Me.colServerName.ReadOnly = True
        Me.colServerName.Visible = False
        Me.colServerName.Width = 150
        '
        'colSerial
        '
        Me.colSerial.HeaderText = "Serial"
        Me.colSerial.Name = "colSerial"
        Me.colSerial.ReadOnly = True
        Me.colSerial.Width = 80
        '
        'colIP
        '
        Me.colIP.HeaderText = "IP Address"
        Me.colIP.Name = "colIP"
        Me.colIP.ReadOnly = True
        Me.colIP.Width = 120
        '
        'colFirmware
        '
        Me.colFirmware.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFirmware.HeaderText = "Version"
        Me.colFirmware.Name = "colFirmware"
        Me.colFirmware.ReadOnly = True
        '
        'lastupdate
        '
        Me.lastupdate.HeaderText = "Last Update"
        Me.lastupdate.Name = "lastupdate"
        Me.lastupdate.ReadOnly = True
        Me.lastupdate.Visible = False
        '
        'btnConnect
        '
        Me.btnConnect.Enabled = False
        Me.btnConnect.Location = New System.Drawing.Point(231, 275)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(111, 23)
        Me.btnConnect.TabIndex = 3
        Me.btnConnect.Text = "Connect (Web)"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'chkQCMode
        '
        Me.chkQCMode.AutoSize = True
        Me.chkQCMode.Location = New System.Drawing.Point(372, 275)
        Me.chkQCMode.Name = "chkQCMode"
        Me.chkQCMode.Size = New System.Drawing.Size(64, 17)
        Me.chkQCMode.TabIndex = 4
        Me.chkQCMode.Text = "Controls"
        Me.chkQCMode.UseVisualStyleBackColor = True
        '
        'grpQCControls
        '
        Me.grpQCControls.Controls.Add(Me.btnPowerOff)
        Me.grpQCControls.Controls.Add(Me.btnEject)
        Me.grpQCControls.Controls.Add(Me.btnReboot)
        Me.grpQCControls.Controls.Add(Me.btnAllZonesStop)
        Me.grpQCControls.Controls.Add(Me.btnAllZonesPlay)
        Me.grpQCControls.Enabled = False
        Me.grpQCControls.Location = New System.Drawing.Point(469, 12)
        Me.grpQCControls.Name = "grpQCControls"
        Me.grpQCControls.Size = New System.Drawing.Size(167, 256)
        Me.grpQCControls.TabIndex = 5
        Me.grpQCControls.TabStop = False
        Me.grpQCControls.Text = "Controls"
        '
        'btnPowerOff
        '
        Me.btnPowerOff.Location = New System.Drawing.Point(35, 168)
        Me.btnPowerOff.Name = "btnPowerOff"
        Me.btnPowerOff.Size = New System.Drawing.Size(96, 23)
        Me.btnPowerOff.TabIndex = 4
        Me.btnPowerOff.Tag = "poweroff"
        Me.btnPowerOff.Text = "Poweroff"
        Me.btnPowerOff.UseVisualStyleBackColor = True
        '
        'btnEject
        '
        Me.btnEject.Location = New System.Drawing.Point(35, 77)
        Me.btnEject.Name = "btnEject"
        Me.btnEject.Size = New System.Drawing.Size(96, 23)
        Me.btnEject.TabIndex = 3
        Me.btnEject.Tag = "eject"
        Me.btnEject.Text = "Eject Tray"
        Me.btnEject.UseVisualStyleBackColor = True
        '
        'btnReboot
        '
        Me.btnReboot.Location = New System.Drawing.Point(35, 139)
        Me.btnReboot.Name = "btnReboot"
        Me.btnReboot.Size = New System.Drawing.Size(96, 23)
        Me.btnReboot.TabIndex = 2
        Me.btnReboot.Tag = "reboot"
        Me.btnReboot.Text = "Reboot"
        Me.btnReboot.UseVisualStyleBackColor = True
        '
        'btnAllZonesStop
        '
        Me.btnAllZonesStop.Location = New System.Drawing.Point(35, 48)
        Me.btnAllZonesStop.Name = "btnAllZonesStop"
        Me.btnAllZonesStop.Size = New System.Drawing.Size(96, 23)
        Me.btnAllZonesStop.TabIndex = 1
        Me.btnAllZonesStop.Tag = "stop"
        Me.btnAllZonesStop.Text = "All Zones Stop"
        Me.btnAllZonesStop.UseVisualStyleBackColor = True
        '
        'btnAllZonesPlay
        '
        Me.btnAllZonesPlay.Location = New System.Drawing.Point(35, 19)
        Me.btnAllZonesPlay.Name = "btnAllZonesPlay"
        Me.btnAllZonesPlay.Size = New System.Drawing.Size(96, 23)
        Me.btnAllZonesPlay.TabIndex = 0
        Me.btnAllZonesPlay.Tag = "play"
        Me.btnAllZonesPlay.Text = "All Zones Play"
        Me.btnAllZonesPlay.UseVisualStyleBackColor = True
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(469, 275)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(167, 49)
        Me.lblResult.TabIndex = 6
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(315, 311)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(121, 13)
        Me.LinkLabel1.TabIndex = 7
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Not finding any servers?"
        '
        'txtSerialSearch
        '
        Me.txtSerialSearch.Location = New System.Drawing.Point(142, 308)
        Me.txtSerialSearch.Name = "txtSerialSearch"
        Me.txtSerialSearch.Size = New System.Drawing.Size(100, 20)
        Me.txtSerialSearch.TabIndex = 8
        '
        'btnSerialSearch
        '
        Me.btnSerialSearch.Location = New System.Drawing.Point(247, 307)
        Me.btnSerialSearch.Name = "btnSerialSearch"
        Me.btnSerialSearch.Size = New System.Drawing.Size(49, 23)
        Me.btnSerialSearch.TabIndex = 9
        Me.btnSerialSearch.Text = "Search"
        Me.btnSerialSearch.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 312)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Serial Number Search"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(648, 333)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnSerialSearch)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.txtSerialSearch)
        Me.Controls.Add(Me.grpQCControls)
        Me.Controls.Add(Me.chkQCMode)
        Me.Controls.Add(Me.btnConnect)
        Me.Controls.Add(Me.panelProgress)
        Me.Controls.Add(Me.btnScan)
        Me.Controls.Add(Me.grid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Contoso Media LLC - FindMyServer"
        Me.panelProgress.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpQCControls.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents panelProgress As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents grid As System.Windows.Forms.DataGridView
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents chkQCMode As System.Windows.Forms.CheckBox
    Friend WithEvents grpQCControls As System.Windows.Forms.GroupBox
    Friend WithEvents btnAllZonesStop As System.Windows.Forms.Button
    Friend WithEvents btnAllZonesPlay As System.Windows.Forms.Button
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents btnReboot As System.Windows.Forms.Button
    Friend WithEvents btnEject As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents btnPowerOff As System.Windows.Forms.Button
    Friend WithEvents txtSerialSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnSerialSearch As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents colHwaddr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colServerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSerial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFirmware As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lastupdate As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
