<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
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
        Me.components = New System.ComponentModel.Container
        Me.TmrMain = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuCom = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuRConfig = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuWConfig = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuReadEvent = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuClrEvent = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuReadJZ = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuWriteJZ = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPicture = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuLanguage = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuChinese = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuEnglish = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripTextBox4 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.TopLabel = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TopLabel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TmrMain
        '
        Me.TmrMain.Interval = 100
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.MnuCom, Me.MnuLanguage})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 25)
        Me.MenuStrip1.TabIndex = 0
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuOpen, Me.MnuSave, Me.MnuPrint})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Text = "文件"
        '
        'MnuOpen
        '
        Me.MnuOpen.Name = "MnuOpen"
        Me.MnuOpen.Text = "打开配置文件"
        '
        'MnuSave
        '
        Me.MnuSave.Name = "MnuSave"
        Me.MnuSave.Text = "保存配置文件"
        '
        'MnuPrint
        '
        Me.MnuPrint.Name = "MnuPrint"
        Me.MnuPrint.Text = "打印"
        '
        'MnuCom
        '
        Me.MnuCom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuRConfig, Me.MnuWConfig, Me.MnuReadEvent, Me.MnuClrEvent, Me.MnuReadJZ, Me.MnuWriteJZ, Me.MnuRemote, Me.MnuPicture})
        Me.MnuCom.Name = "MnuCom"
        Me.MnuCom.Text = "通讯"
        '
        'MnuRConfig
        '
        Me.MnuRConfig.Name = "MnuRConfig"
        Me.MnuRConfig.Text = "读取配置"
        '
        'MnuWConfig
        '
        Me.MnuWConfig.Name = "MnuWConfig"
        Me.MnuWConfig.Text = "写入配置"
        '
        'MnuReadEvent
        '
        Me.MnuReadEvent.Name = "MnuReadEvent"
        Me.MnuReadEvent.Text = "读历史记录"
        '
        'MnuClrEvent
        '
        Me.MnuClrEvent.Name = "MnuClrEvent"
        Me.MnuClrEvent.Text = "清除历史记录"
        '
        'MnuReadJZ
        '
        Me.MnuReadJZ.CheckOnClick = True
        Me.MnuReadJZ.Name = "MnuReadJZ"
        Me.MnuReadJZ.Text = "读校准数据"
        '
        'MnuWriteJZ
        '
        Me.MnuWriteJZ.Name = "MnuWriteJZ"
        Me.MnuWriteJZ.Text = "写校准数据"
        '
        'MnuRemote
        '
        Me.MnuRemote.Name = "MnuRemote"
        Me.MnuRemote.Text = "远程控制"
        '
        'MnuPicture
        '
        Me.MnuPicture.Name = "MnuPicture"
        Me.MnuPicture.Text = "写入图片"
        '
        'MnuLanguage
        '
        Me.MnuLanguage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuChinese, Me.MnuEnglish})
        Me.MnuLanguage.Name = "MnuLanguage"
        Me.MnuLanguage.Text = "语言"
        '
        'MnuChinese
        '
        Me.MnuChinese.Name = "MnuChinese"
        Me.MnuChinese.Text = "中文"
        '
        'MnuEnglish
        '
        Me.MnuEnglish.Name = "MnuEnglish"
        Me.MnuEnglish.Text = "English"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel4, Me.ToolStripTextBox4, Me.ToolStripProgressBar1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 705)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1008, 25)
        Me.ToolStrip1.TabIndex = 1
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Text = "配置文件："
        Me.ToolStripLabel4.Visible = False
        '
        'ToolStripTextBox4
        '
        Me.ToolStripTextBox4.Name = "ToolStripTextBox4"
        Me.ToolStripTextBox4.ReadOnly = True
        Me.ToolStripTextBox4.Size = New System.Drawing.Size(150, 25)
        Me.ToolStripTextBox4.Visible = False
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripProgressBar1.Visible = False
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(0, 25)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(180, 680)
        Me.TreeView1.TabIndex = 2
        '
        'TopLabel
        '
        Me.TopLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TopLabel.Controls.Add(Me.Button1)
        Me.TopLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopLabel.Font = New System.Drawing.Font("宋体", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TopLabel.ForeColor = System.Drawing.Color.Blue
        Me.TopLabel.Location = New System.Drawing.Point(180, 25)
        Me.TopLabel.Name = "TopLabel"
        Me.TopLabel.Size = New System.Drawing.Size(828, 34)
        Me.TopLabel.TabIndex = 3
        Me.TopLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button1.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 30)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "取消"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 730)
        Me.Controls.Add(Me.TopLabel)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HFW"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TopLabel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TmrMain As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuCom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuWConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuReadEvent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuClrEvent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuReadJZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuWriteJZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPicture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuChinese As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEnglish As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripTextBox4 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents TopLabel As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
