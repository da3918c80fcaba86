<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExploreSendForm
    Inherits System.Windows.Forms.Form

    'Le formulaire remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExploreSendForm))
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.ListRecentFolders = New System.Windows.Forms.ListBox()
        Me.LabelRecent = New System.Windows.Forms.Label()
        Me.FolderList = New System.Windows.Forms.ListBox()
        Me.PathBox = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.RecentClearBTN = New System.Windows.Forms.Button()
        Me.recentFolderSelect = New System.Windows.Forms.Button()
        Me.BackBTN = New System.Windows.Forms.Button()
        Me.selectBTN = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 52.09205!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 47.90795!))
        Me.TableLayoutPanel2.Controls.Add(Me.ListRecentFolders, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelRecent, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.FolderList, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PathBox, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 15)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.250825!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 91.74918!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(407, 293)
        Me.TableLayoutPanel2.TabIndex = 12
        '
        'ListRecentFolders
        '
        Me.ListRecentFolders.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListRecentFolders.BackColor = System.Drawing.SystemColors.Control
        Me.ListRecentFolders.FormattingEnabled = True
        Me.ListRecentFolders.Location = New System.Drawing.Point(215, 27)
        Me.ListRecentFolders.Name = "ListRecentFolders"
        Me.ListRecentFolders.Size = New System.Drawing.Size(189, 251)
        Me.ListRecentFolders.Sorted = True
        Me.ListRecentFolders.TabIndex = 0
        '
        'LabelRecent
        '
        Me.LabelRecent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelRecent.AutoSize = True
        Me.LabelRecent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.LabelRecent.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LabelRecent.Location = New System.Drawing.Point(215, 8)
        Me.LabelRecent.Name = "LabelRecent"
        Me.LabelRecent.Size = New System.Drawing.Size(189, 16)
        Me.LabelRecent.TabIndex = 9
        Me.LabelRecent.Text = "Recent folders"
        '
        'FolderList
        '
        Me.FolderList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderList.BackColor = System.Drawing.SystemColors.Control
        Me.FolderList.FormattingEnabled = True
        Me.FolderList.Location = New System.Drawing.Point(3, 27)
        Me.FolderList.Name = "FolderList"
        Me.FolderList.Size = New System.Drawing.Size(206, 251)
        Me.FolderList.Sorted = True
        Me.FolderList.TabIndex = 0
        '
        'PathBox
        '
        Me.PathBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PathBox.Location = New System.Drawing.Point(3, 3)
        Me.PathBox.Name = "PathBox"
        Me.PathBox.ReadOnly = True
        Me.PathBox.Size = New System.Drawing.Size(206, 20)
        Me.PathBox.TabIndex = 6
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.375!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17.44472!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 32.18673!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.625!))
        Me.TableLayoutPanel1.Controls.Add(Me.RecentClearBTN, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.recentFolderSelect, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.BackBTN, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.selectBTN, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 314)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(407, 31)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'RecentClearBTN
        '
        Me.RecentClearBTN.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecentClearBTN.Location = New System.Drawing.Point(345, 3)
        Me.RecentClearBTN.Name = "RecentClearBTN"
        Me.RecentClearBTN.Size = New System.Drawing.Size(59, 25)
        Me.RecentClearBTN.TabIndex = 13
        Me.RecentClearBTN.TabStop = False
        Me.RecentClearBTN.Text = "Clear"
        Me.RecentClearBTN.UseVisualStyleBackColor = True
        '
        'recentFolderSelect
        '
        Me.recentFolderSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.recentFolderSelect.Enabled = False
        Me.recentFolderSelect.Location = New System.Drawing.Point(214, 3)
        Me.recentFolderSelect.Name = "recentFolderSelect"
        Me.recentFolderSelect.Size = New System.Drawing.Size(125, 25)
        Me.recentFolderSelect.TabIndex = 11
        Me.recentFolderSelect.TabStop = False
        Me.recentFolderSelect.Text = "Select"
        Me.recentFolderSelect.UseVisualStyleBackColor = True
        '
        'BackBTN
        '
        Me.BackBTN.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BackBTN.Location = New System.Drawing.Point(143, 3)
        Me.BackBTN.Name = "BackBTN"
        Me.BackBTN.Size = New System.Drawing.Size(65, 25)
        Me.BackBTN.TabIndex = 1
        Me.BackBTN.TabStop = False
        Me.BackBTN.Text = "&Back"
        Me.BackBTN.UseVisualStyleBackColor = True
        '
        'selectBTN
        '
        Me.selectBTN.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.selectBTN.Enabled = False
        Me.selectBTN.Location = New System.Drawing.Point(3, 3)
        Me.selectBTN.Name = "selectBTN"
        Me.selectBTN.Size = New System.Drawing.Size(134, 25)
        Me.selectBTN.TabIndex = 0
        Me.selectBTN.TabStop = False
        Me.selectBTN.Text = "Select"
        Me.selectBTN.UseVisualStyleBackColor = True
        '
        'ExploreSendForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 361)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ExploreSendForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FastPush"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ListRecentFolders As System.Windows.Forms.ListBox
    Friend WithEvents LabelRecent As System.Windows.Forms.Label
    Friend WithEvents FolderList As System.Windows.Forms.ListBox
    Friend WithEvents PathBox As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents recentFolderSelect As System.Windows.Forms.Button
    Friend WithEvents BackBTN As System.Windows.Forms.Button
    Friend WithEvents selectBTN As System.Windows.Forms.Button
    Friend WithEvents RecentClearBTN As System.Windows.Forms.Button
End Class
