<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TransferForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TransferForm))
        Me.statusLBL = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.cancelBTN = New System.Windows.Forms.Button()
        Me.skipBTN = New System.Windows.Forms.Button()
        Me.SendTimer = New System.Windows.Forms.Timer(Me.components)
        Me.DGV1 = New System.Windows.Forms.DataGridView()
        Me.list = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.connectStatusLBL = New System.Windows.Forms.Label()
        Me.SendWorker = New System.ComponentModel.BackgroundWorker()
        Me.countPorgressLBL = New System.Windows.Forms.Label()
        Me.ReceiveWorker = New System.ComponentModel.BackgroundWorker()
        Me.ReceiveTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'statusLBL
        '
        Me.statusLBL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.statusLBL.ForeColor = System.Drawing.Color.Black
        Me.statusLBL.Location = New System.Drawing.Point(12, 50)
        Me.statusLBL.Name = "statusLBL"
        Me.statusLBL.Size = New System.Drawing.Size(268, 40)
        Me.statusLBL.TabIndex = 14
        Me.statusLBL.Text = "Label1"
        Me.statusLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar2.Location = New System.Drawing.Point(15, 29)
        Me.ProgressBar2.Maximum = 0
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(260, 17)
        Me.ProgressBar2.TabIndex = 12
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 5)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(260, 17)
        Me.ProgressBar1.TabIndex = 13
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cancelBTN, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.skipBTN, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 174)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(268, 30)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'cancelBTN
        '
        Me.cancelBTN.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cancelBTN.Location = New System.Drawing.Point(137, 3)
        Me.cancelBTN.Name = "cancelBTN"
        Me.cancelBTN.Size = New System.Drawing.Size(128, 24)
        Me.cancelBTN.TabIndex = 1
        Me.cancelBTN.Text = "Cancel"
        Me.cancelBTN.UseVisualStyleBackColor = True
        '
        'skipBTN
        '
        Me.skipBTN.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.skipBTN.Location = New System.Drawing.Point(3, 3)
        Me.skipBTN.Name = "skipBTN"
        Me.skipBTN.Size = New System.Drawing.Size(128, 24)
        Me.skipBTN.TabIndex = 0
        Me.skipBTN.Text = "Skip"
        Me.skipBTN.UseVisualStyleBackColor = True
        '
        'SendTimer
        '
        Me.SendTimer.Interval = 500
        '
        'DGV1
        '
        Me.DGV1.AllowDrop = True
        Me.DGV1.AllowUserToAddRows = False
        Me.DGV1.AllowUserToResizeColumns = False
        Me.DGV1.AllowUserToResizeRows = False
        Me.DGV1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGV1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DGV1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.DGV1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGV1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.list})
        Me.DGV1.EnableHeadersVisualStyles = False
        Me.DGV1.Location = New System.Drawing.Point(15, 98)
        Me.DGV1.Name = "DGV1"
        Me.DGV1.ReadOnly = True
        Me.DGV1.RowHeadersVisible = False
        Me.DGV1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV1.Size = New System.Drawing.Size(260, 70)
        Me.DGV1.TabIndex = 0
        '
        'list
        '
        Me.list.FillWeight = 50.0!
        Me.list.HeaderText = "Remaining files"
        Me.list.Name = "list"
        Me.list.ReadOnly = True
        '
        'connectStatusLBL
        '
        Me.connectStatusLBL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.connectStatusLBL.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.connectStatusLBL.ForeColor = System.Drawing.Color.Black
        Me.connectStatusLBL.Location = New System.Drawing.Point(149, 207)
        Me.connectStatusLBL.Name = "connectStatusLBL"
        Me.connectStatusLBL.Size = New System.Drawing.Size(126, 11)
        Me.connectStatusLBL.TabIndex = 14
        Me.connectStatusLBL.Text = "Not connected"
        Me.connectStatusLBL.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SendWorker
        '
        '
        'countPorgressLBL
        '
        Me.countPorgressLBL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.countPorgressLBL.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.countPorgressLBL.ForeColor = System.Drawing.Color.Black
        Me.countPorgressLBL.Location = New System.Drawing.Point(13, 207)
        Me.countPorgressLBL.Name = "countPorgressLBL"
        Me.countPorgressLBL.Size = New System.Drawing.Size(126, 11)
        Me.countPorgressLBL.TabIndex = 14
        Me.countPorgressLBL.Text = "0"
        '
        'ReceiveWorker
        '
        '
        'ReceiveTimer
        '
        Me.ReceiveTimer.Interval = 500
        '
        'TransferForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(293, 220)
        Me.Controls.Add(Me.DGV1)
        Me.Controls.Add(Me.countPorgressLBL)
        Me.Controls.Add(Me.connectStatusLBL)
        Me.Controls.Add(Me.statusLBL)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "TransferForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FastPush"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents statusLBL As System.Windows.Forms.Label
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cancelBTN As System.Windows.Forms.Button
    Friend WithEvents skipBTN As System.Windows.Forms.Button
    Friend WithEvents SendTimer As System.Windows.Forms.Timer
    Friend WithEvents DGV1 As System.Windows.Forms.DataGridView
    Friend WithEvents connectStatusLBL As System.Windows.Forms.Label
    Friend WithEvents SendWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents list As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents countPorgressLBL As System.Windows.Forms.Label
    Friend WithEvents ReceiveWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ReceiveTimer As System.Windows.Forms.Timer
End Class
