<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingForm))
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.GeneralPanel = New System.Windows.Forms.Panel()
        Me.killADBCheck = New System.Windows.Forms.CheckBox()
        Me.changeLogBTN = New System.Windows.Forms.Button()
        Me.WifiPanel = New System.Windows.Forms.Panel()
        Me.autoConnectCheck = New System.Windows.Forms.CheckBox()
        Me.deviceIPBox = New System.Windows.Forms.TextBox()
        Me.connectBTN = New System.Windows.Forms.Button()
        Me.disconnectBTN = New System.Windows.Forms.Button()
        Me.DevicesPanel = New System.Windows.Forms.Panel()
        Me.DevicesGrid = New System.Windows.Forms.DataGridView()
        Me.serialColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ExtensionsPanel = New System.Windows.Forms.Panel()
        Me.ExtensionsGrid = New System.Windows.Forms.DataGridView()
        Me.pathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.extensionsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LogPanel = New System.Windows.Forms.Panel()
        Me.DebugCMD = New System.Windows.Forms.TextBox()
        Me.GeneralPanel.SuspendLayout()
        Me.WifiPanel.SuspendLayout()
        Me.DevicesPanel.SuspendLayout()
        CType(Me.DevicesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExtensionsPanel.SuspendLayout()
        CType(Me.ExtensionsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LogPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Items.AddRange(New Object() {"General", "Wi-Fi", "Devices", "Extensions", "Log"})
        Me.ComboBox1.Location = New System.Drawing.Point(12, 12)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(260, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'GeneralPanel
        '
        Me.GeneralPanel.Controls.Add(Me.killADBCheck)
        Me.GeneralPanel.Controls.Add(Me.changeLogBTN)
        Me.GeneralPanel.Location = New System.Drawing.Point(12, 39)
        Me.GeneralPanel.Name = "GeneralPanel"
        Me.GeneralPanel.Size = New System.Drawing.Size(260, 210)
        Me.GeneralPanel.TabIndex = 1
        '
        'killADBCheck
        '
        Me.killADBCheck.Location = New System.Drawing.Point(3, 3)
        Me.killADBCheck.Name = "killADBCheck"
        Me.killADBCheck.Size = New System.Drawing.Size(254, 24)
        Me.killADBCheck.TabIndex = 0
        Me.killADBCheck.Text = "Stop the adb server on exit"
        Me.killADBCheck.UseVisualStyleBackColor = True
        '
        'changeLogBTN
        '
        Me.changeLogBTN.Location = New System.Drawing.Point(3, 33)
        Me.changeLogBTN.Name = "changeLogBTN"
        Me.changeLogBTN.Size = New System.Drawing.Size(254, 23)
        Me.changeLogBTN.TabIndex = 1
        Me.changeLogBTN.Text = "Change log"
        Me.changeLogBTN.UseVisualStyleBackColor = True
        '
        'WifiPanel
        '
        Me.WifiPanel.Controls.Add(Me.autoConnectCheck)
        Me.WifiPanel.Controls.Add(Me.deviceIPBox)
        Me.WifiPanel.Controls.Add(Me.connectBTN)
        Me.WifiPanel.Controls.Add(Me.disconnectBTN)
        Me.WifiPanel.Location = New System.Drawing.Point(12, 39)
        Me.WifiPanel.Name = "WifiPanel"
        Me.WifiPanel.Size = New System.Drawing.Size(260, 210)
        Me.WifiPanel.TabIndex = 2
        '
        'autoConnectCheck
        '
        Me.autoConnectCheck.Location = New System.Drawing.Point(3, 3)
        Me.autoConnectCheck.Name = "autoConnectCheck"
        Me.autoConnectCheck.Size = New System.Drawing.Size(254, 24)
        Me.autoConnectCheck.TabIndex = 0
        Me.autoConnectCheck.Text = "Connect before each transfer"
        Me.autoConnectCheck.UseVisualStyleBackColor = True
        '
        'deviceIPBox
        '
        Me.deviceIPBox.Location = New System.Drawing.Point(3, 33)
        Me.deviceIPBox.Name = "deviceIPBox"
        Me.deviceIPBox.Size = New System.Drawing.Size(254, 20)
        Me.deviceIPBox.TabIndex = 1
        '
        'connectBTN
        '
        Me.connectBTN.Location = New System.Drawing.Point(3, 59)
        Me.connectBTN.Name = "connectBTN"
        Me.connectBTN.Size = New System.Drawing.Size(124, 23)
        Me.connectBTN.TabIndex = 2
        Me.connectBTN.Text = "Connect"
        Me.connectBTN.UseVisualStyleBackColor = True
        '
        'disconnectBTN
        '
        Me.disconnectBTN.Location = New System.Drawing.Point(133, 59)
        Me.disconnectBTN.Name = "disconnectBTN"
        Me.disconnectBTN.Size = New System.Drawing.Size(124, 23)
        Me.disconnectBTN.TabIndex = 3
        Me.disconnectBTN.Text = "Disconnect"
        Me.disconnectBTN.UseVisualStyleBackColor = True
        '
        'DevicesPanel
        '
        Me.DevicesPanel.Controls.Add(Me.DevicesGrid)
        Me.DevicesPanel.Location = New System.Drawing.Point(12, 39)
        Me.DevicesPanel.Name = "DevicesPanel"
        Me.DevicesPanel.Size = New System.Drawing.Size(260, 210)
        Me.DevicesPanel.TabIndex = 3
        '
        'DevicesGrid
        '
        Me.DevicesGrid.AllowUserToAddRows = False
        Me.DevicesGrid.AllowUserToDeleteRows = False
        Me.DevicesGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DevicesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.serialColumn, Me.nameColumn})
        Me.DevicesGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DevicesGrid.Name = "DevicesGrid"
        Me.DevicesGrid.RowHeadersVisible = False
        Me.DevicesGrid.TabIndex = 0
        '
        'serialColumn
        '
        Me.serialColumn.HeaderText = "Device"
        Me.serialColumn.Name = "serialColumn"
        Me.serialColumn.ReadOnly = True
        '
        'nameColumn
        '
        Me.nameColumn.HeaderText = "Name"
        Me.nameColumn.Name = "nameColumn"
        '
        'ExtensionsPanel
        '
        Me.ExtensionsPanel.Controls.Add(Me.ExtensionsGrid)
        Me.ExtensionsPanel.Location = New System.Drawing.Point(12, 39)
        Me.ExtensionsPanel.Name = "ExtensionsPanel"
        Me.ExtensionsPanel.Size = New System.Drawing.Size(260, 210)
        Me.ExtensionsPanel.TabIndex = 4
        '
        'ExtensionsGrid
        '
        Me.ExtensionsGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ExtensionsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.pathColumn, Me.extensionsColumn})
        Me.ExtensionsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtensionsGrid.Name = "ExtensionsGrid"
        Me.ExtensionsGrid.RowHeadersVisible = False
        Me.ExtensionsGrid.TabIndex = 0
        '
        'pathColumn
        '
        Me.pathColumn.HeaderText = "Device folder"
        Me.pathColumn.Name = "pathColumn"
        '
        'extensionsColumn
        '
        Me.extensionsColumn.HeaderText = "Extensions"
        Me.extensionsColumn.Name = "extensionsColumn"
        '
        'LogPanel
        '
        Me.LogPanel.Controls.Add(Me.DebugCMD)
        Me.LogPanel.Location = New System.Drawing.Point(12, 39)
        Me.LogPanel.Name = "LogPanel"
        Me.LogPanel.Size = New System.Drawing.Size(260, 210)
        Me.LogPanel.TabIndex = 5
        '
        'DebugCMD
        '
        Me.DebugCMD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DebugCMD.Multiline = True
        Me.DebugCMD.Name = "DebugCMD"
        Me.DebugCMD.ReadOnly = True
        Me.DebugCMD.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.DebugCMD.TabIndex = 0
        '
        'SettingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.GeneralPanel)
        Me.Controls.Add(Me.WifiPanel)
        Me.Controls.Add(Me.DevicesPanel)
        Me.Controls.Add(Me.ExtensionsPanel)
        Me.Controls.Add(Me.LogPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SettingForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FastPush settings"
        Me.GeneralPanel.ResumeLayout(False)
        Me.WifiPanel.ResumeLayout(False)
        Me.WifiPanel.PerformLayout()
        Me.DevicesPanel.ResumeLayout(False)
        CType(Me.DevicesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExtensionsPanel.ResumeLayout(False)
        CType(Me.ExtensionsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LogPanel.ResumeLayout(False)
        Me.LogPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents GeneralPanel As System.Windows.Forms.Panel
    Friend WithEvents killADBCheck As System.Windows.Forms.CheckBox
    Friend WithEvents changeLogBTN As System.Windows.Forms.Button
    Friend WithEvents WifiPanel As System.Windows.Forms.Panel
    Friend WithEvents autoConnectCheck As System.Windows.Forms.CheckBox
    Friend WithEvents deviceIPBox As System.Windows.Forms.TextBox
    Friend WithEvents connectBTN As System.Windows.Forms.Button
    Friend WithEvents disconnectBTN As System.Windows.Forms.Button
    Friend WithEvents DevicesPanel As System.Windows.Forms.Panel
    Friend WithEvents DevicesGrid As System.Windows.Forms.DataGridView
    Friend WithEvents serialColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents nameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExtensionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ExtensionsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents pathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents extensionsColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LogPanel As System.Windows.Forms.Panel
    Friend WithEvents DebugCMD As System.Windows.Forms.TextBox
End Class
