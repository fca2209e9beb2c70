''' <summary>
''' The main window. A model starting with HFW50 is run by the controller in HFW50.dll, created by
''' name; any other model by the built-in cycle (MainF.HAT560_Main) with FrmConfig as its screen.
''' </summary>
Public Class FrmMain
    ''' <summary>
    ''' Stays Nothing for built-in models and is set only for HFW50 models. Whether it is Nothing
    ''' decides which cycle TmrMain runs, which menus are visible, and whether Linguister reads fr.
    ''' </summary>
    Dim controller As SmartGen.Common

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Frm_MDI = Me
        SmartGen.Common.TopLabel = Me.TopLabel
        SmartGen.Common.ProgressBar = ToolStripProgressBar1
        ' Works loads InitValue, so it must run before SetTitleName and the model test below read
        ' InitValue(0).
        Works()
        SetTitleName(InitValue(0))

        ' A model such as "HFW50A" matches, but "HFW5" does not. The controller is the type
        ' HFW50.HFW50 from HFW50.dll in the startup folder, created with the model name and True,
        ' and cast to SmartGen.Common.
        If InitValue(0) Like "HFW50*" Then
            Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(IO.Path.Combine(Application.StartupPath, "HFW50.dll"))
            controller = CType(Activator.CreateInstance(asm.GetType("HFW50.HFW50"), InitValue(0), True), SmartGen.Common)
        Else
            ' Step 2 of HAT560_Main compares against this value, and sets it to "XXX" when the
            ' module info read fails.
            ContrMonitorName = InitValue(0)
        End If

        ' Each kind shows only the commands its cycle serves.
        Dim builtIn As Boolean = controller Is Nothing
        TreeView1.Visible = Not builtIn
        MnuOpen.Visible = Not builtIn
        MnuSave.Visible = Not builtIn
        MnuPrint.Visible = builtIn
        MnuReadEvent.Visible = builtIn
        MnuClrEvent.Visible = builtIn
        MnuReadJZ.Visible = builtIn
        MnuWriteJZ.Visible = builtIn
        MnuRemote.Visible = builtIn
        MnuPicture.Visible = builtIn

        If builtIn Then
            ' fr must exist before Linguister runs at the end of Load, because Linguister reads
            ' fr.Text for built-in models. MainF's steps also toggle fr.Enabled to refresh its
            ' grid.
            fr = New FrmConfig
            fr.MdiParent = Me
            fr.ControlBox = False
            fr.WindowState = FormWindowState.Maximized
            fr.Show()
        Else
            controller.LoadTree(TreeView1)
        End If
        Linguister()
    End Sub

    Private Sub FrmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveConfig()
    End Sub

    ''' <summary>
    ''' The timer stays off while a step runs: ReadWriteData pumps messages and the steps open
    ''' dialogs, so a tick must not start another step inside it.
    ''' </summary>
    Private Sub TmrMain_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrMain.Tick
        TmrMain.Enabled = False
        ' Finally turns the timer back on even when a step throws, so the cycle resumes on the
        ' next tick.
        Try
            If controller Is Nothing Then
                HAT560_Main()
            Else
                controller.Main_Cycle()
            End If
        Finally
            TmrMain.Enabled = True
        End Try
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' The tree is visible only when controller is set, so this handler is not reached with
        ' controller Nothing.
        controller.TreeViewEvents(e)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' WriteConfig stops at its next word once CancelFlag is 0. Step 6 sets it back to 1.
        CancelFlag = 0
    End Sub

    Private Sub MnuRConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRConfig.Click
        ' Menu commands only raise flags, and the cycle serves each one at its own step: RConfig
        ' in step 5, WConfig in step 6.
        ComCmd.RConfig = True
    End Sub

    Private Sub MnuWConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuWConfig.Click
        ComCmd.WConfig = True
    End Sub

    Private Sub MnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOpen.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "*.hgm|*.hgm"
        If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        ToolStripTextBox4.Text = LoadConfigsName(dlg.FileName)
        ToolStripLabel4.Visible = True
        ToolStripTextBox4.Visible = True
        controller.LoadFile(dlg.FileName)
    End Sub

    Private Sub MnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSave.Click
        Dim dlg As New SaveFileDialog
        dlg.Filter = "*.hgm|*.hgm"
        If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        controller.SaveFile(dlg.FileName)
    End Sub

    Private Sub MnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrint.Click
        CmdPrintClick()
    End Sub

    Private Sub MnuReadEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuReadEvent.Click
        ComCmd.ReadEventLog = True
    End Sub

    Private Sub MnuClrEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuClrEvent.Click
        ComCmd.ClrEventLog = True
    End Sub

    Private Sub MnuReadJZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuReadJZ.Click
        ' The flag follows the check mark, so while it is checked step 9 rereads calibration on
        ' every pass and FrmConfig's timer lists those words.
        ComCmd.ReadJZData = MnuReadJZ.Checked
    End Sub

    Private Sub MnuWriteJZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuWriteJZ.Click
        Dim reg As Integer = AskNumber(Txt("寄存器地址", "Register"))
        If reg < 0 Then Exit Sub
        Dim value As Integer = AskNumber(Txt("数值", "Value"))
        If value < 0 Then Exit Sub
        ' Only buffer index 0 is set here, and step 10 writes each buffer word other than 65535
        ' from reg upward. With ModAddr 2 and reg 100 the packed value is &H20064.
        JZDataBuf(0) = value
        ' ModAddr is a Byte, and a Byte shifts by the count mod 8, so it is widened first.
        ComCmd.WriteJZData = (CInt(ModAddr) << 16) Or reg
    End Sub

    Private Sub MnuRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRemote.Click
        Dim coil As Integer = AskNumber(Txt("线圈号", "Coil number"))
        If coil < 0 Then Exit Sub
        Dim state As Integer = AskNumber(Txt("1 合 / 0 分", "1 on / 0 off"))
        ' AskNumber gives -1 or a value from 0 to 65535, so only values above 1 still need
        ' rejecting. Step 4 sends &HFF00 for 1 and 0 for 0.
        If state < 0 Or state > 1 Then Exit Sub
        RemoteControlFlag = state
        ComCmd.RemoteControl = coil + 1
    End Sub

    ''' <summary>
    ''' Each pixel becomes one byte, its gray level, row by row.
    ''' </summary>
    Private Sub MnuPicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPicture.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "*.bmp;*.png;*.jpg;*.gif|*.bmp;*.png;*.jpg;*.gif"
        If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        Using bmp As New Bitmap(dlg.FileName)
            ' PicData is indexed (row, column), matching the row-major hex string that step 11
            ' builds.
            ReDim PicData(bmp.Height - 1, bmp.Width - 1)
            For y As Integer = 0 To bmp.Height - 1
                For x As Integer = 0 To bmp.Width - 1
                    Dim c As Color = bmp.GetPixel(x, y)
                    ' The weights sum to 1000, so the result stays within 0 to 255. Pure red (255,
                    ' 0, 0) gives 76245 \ 1000 = 76.
                    PicData(y, x) = CByte((CInt(c.R) * 299 + CInt(c.G) * 587 + CInt(c.B) * 114) \ 1000)
                Next
            Next
        End Using
        ' The flag is raised only after PicData is complete, so step 11 never encodes a
        ' half-filled array.
        ComCmd.WritePicture = True
    End Sub

    Private Sub MnuChinese_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuChinese.Click
        SwitchLanguage("0")
    End Sub

    Private Sub MnuEnglish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEnglish.Click
        SwitchLanguage("1")
    End Sub

    Private Sub SwitchLanguage(ByVal lang As String)
        ' Txt compares InitValue(1) with 0, so storing "0" selects Chinese texts and "1" selects
        ' English.
        InitValue(1) = lang
        Language = IIf(lang = "0", SmartGen.Common._Language.SimpChinese, SmartGen.Common._Language.English)
        changeLanguage(IIf(lang = "0", "zh-CN", "en"), Me)
        Linguister()
        ' The tree is reloaded so the controller can rebuild its node texts in the new language.
        If controller IsNot Nothing Then controller.LoadTree(TreeView1)
    End Sub

    Private Function Txt(ByVal C As String, ByVal E As String) As String
        Return IIf(InitValue(1) = 0, C, E)
    End Function

    ''' <summary>
    ''' A whole number 0 to 65535 from an InputBox, or -1 for anything else, Cancel included.
    ''' </summary>
    Private Function AskNumber(ByVal prompt As String) As Integer
        Dim s As String = Trim(InputBox(prompt, Text))
        ' The Like test rejects any non-digit, including signs, dots and inner spaces. The Val
        ' test keeps CInt within range: "70000" and "-5" give -1, and "007" gives 7. Cancel
        ' returns an empty string, which also gives -1.
        If s = "" OrElse s Like "*[!0-9]*" OrElse Val(s) > 65535 Then Return -1
        Return CInt(s)
    End Function

    Private Sub Linguister()
        MnuFile.Text = Txt("文件", "File")
        MnuOpen.Text = Txt("打开配置文件", "Open Config File")
        MnuSave.Text = Txt("保存配置文件", "Save Config File")
        MnuPrint.Text = Txt("打印", "Print")
        MnuCom.Text = Txt("通讯", "Communication")
        MnuRConfig.Text = Txt("读取配置", "Read Config")
        MnuWConfig.Text = Txt("写入配置", "Write Config")
        MnuReadEvent.Text = Txt("读历史记录", "Read Event Log")
        MnuClrEvent.Text = Txt("清除历史记录", "Clear Event Log")
        MnuReadJZ.Text = Txt("读校准数据", "Read Calibration")
        MnuWriteJZ.Text = Txt("写校准数据", "Write Calibration")
        MnuRemote.Text = Txt("远程控制", "Remote Control")
        MnuPicture.Text = Txt("写入图片", "Write Picture")
        MnuLanguage.Text = Txt("语言", "Language")
        MnuChinese.Checked = InitValue(1) = 0
        MnuEnglish.Checked = Not MnuChinese.Checked
        ToolStripLabel4.Text = Txt("配置文件：", "Config File:")
        Button1.Text = Txt("取消", "Cancel")
        ' fr.Text is set by FrmConfig's Linguister on its Load and on each Enabled toggle, so the
        ' top label echoes the config screen's title.
        If controller Is Nothing Then TopLabel.Text = fr.Text
    End Sub
End Class
