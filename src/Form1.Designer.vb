<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.picMap = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadmetxtRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.cboBackImage = New System.Windows.Forms.ComboBox()
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'picMap
        '
        Me.picMap.BackColor = System.Drawing.Color.White
        Me.picMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picMap.Location = New System.Drawing.Point(0, 28)
        Me.picMap.Margin = New System.Windows.Forms.Padding(4)
        Me.picMap.Name = "picMap"
        Me.picMap.Size = New System.Drawing.Size(1013, 660)
        Me.picMap.TabIndex = 4
        Me.picMap.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuImage, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(5, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1013, 28)
        Me.MenuStrip1.TabIndex = 7
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFolder, Me.mnuClearData, Me.mnuClose})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(86, 24)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuFolder
        '
        Me.mnuFolder.Name = "mnuFolder"
        Me.mnuFolder.Size = New System.Drawing.Size(200, 24)
        Me.mnuFolder.Text = "フォルダ読み込み(&F)"
        '
        'mnuClearData
        '
        Me.mnuClearData.Name = "mnuClearData"
        Me.mnuClearData.Size = New System.Drawing.Size(200, 24)
        Me.mnuClearData.Text = "データクリア(&C)"
        '
        'mnuClose
        '
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(200, 24)
        Me.mnuClose.Text = "終了(&X)"
        '
        'mnuImage
        '
        Me.mnuImage.Name = "mnuImage"
        Me.mnuImage.Size = New System.Drawing.Size(104, 24)
        Me.mnuImage.Text = "画像情報(&P)"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWeb, Me.ReadmetxtRToolStripMenuItem, Me.mnuVersion})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(81, 24)
        Me.mnuHelp.Text = "ヘルプ(&H)"
        '
        'mnuWeb
        '
        Me.mnuWeb.Name = "mnuWeb"
        Me.mnuWeb.Size = New System.Drawing.Size(188, 24)
        Me.mnuWeb.Text = "Webサイト(&W)"
        '
        'ReadmetxtRToolStripMenuItem
        '
        Me.ReadmetxtRToolStripMenuItem.Name = "ReadmetxtRToolStripMenuItem"
        Me.ReadmetxtRToolStripMenuItem.Size = New System.Drawing.Size(188, 24)
        Me.ReadmetxtRToolStripMenuItem.Text = "Readme.txt(&R)"
        '
        'mnuVersion
        '
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(188, 24)
        Me.mnuVersion.Text = "バージョン情報(V)"
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(0, 40)
        Me.ProgressBar.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(199, 18)
        Me.ProgressBar.TabIndex = 8
        Me.ProgressBar.Visible = False
        '
        'cboBackImage
        '
        Me.cboBackImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBackImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBackImage.FormattingEnabled = True
        Me.cboBackImage.Location = New System.Drawing.Point(773, 40)
        Me.cboBackImage.Margin = New System.Windows.Forms.Padding(4)
        Me.cboBackImage.Name = "cboBackImage"
        Me.cboBackImage.Size = New System.Drawing.Size(223, 23)
        Me.cboBackImage.TabIndex = 9
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 688)
        Me.Controls.Add(Me.cboBackImage)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.picMap)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "写真地図"
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picMap As System.Windows.Forms.PictureBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClearData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents mnuWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboBackImage As System.Windows.Forms.ComboBox
    Friend WithEvents ReadmetxtRToolStripMenuItem As ToolStripMenuItem
End Class
