Imports System.Linq
Imports HFW50

''' <summary>
''' The HFW50 module's jobs, run through the main window and its cycle against the HFW50-12V
''' stand-in.
''' </summary>
Public Class HFW50Tests
    Private ReadOnly Main As HFW.FrmMain

    Public Sub New()
        Stand.Device("hfw50-12v.txt")
        Main = Stand.StartMain("HFW50-12V")
    End Sub

    ''' <summary>
    ''' Selecting the node by its key and pumping messages once lets the selection handler swap the
    ''' screen held in fr, which is returned.
    ''' </summary>
    Private Function Node(ByVal name As String) As Form
        Main.TreeView1.SelectedNode = Main.TreeView1.Nodes(name)
        Application.DoEvents()
        Return fr
    End Function

    <Fact>
    Public Sub StartShowsTheModelTreeAndScreens()
        ' The title carries the model name, the tree has three nodes, and the first screen shown
        ' is the config screen.
        Assert.Contains("HFW50-12V", Main.Text)
        Assert.Equal({"模块配置", "模块监控", "模块校准"}, Main.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.IsType(Of Frm_Delay)(fr)
        Assert.IsType(Of Frm_Monitor)(Node("模块监控"))
        Assert.IsType(Of Frm_Adjust)(Node("模块校准"))
    End Sub

    <Fact>
    Public Sub UploadFillsTheConfigScreen()
        ComCmd.RConfig = True
        ' Besides the cleared read flag, WorkNum must pass 3, the value StartMain already waits
        ' for.
        Dim said = Stand.Cycle(Main, Function() Not ComCmd.RConfig AndAlso WorkNum > 3)
        Assert.Contains("读取配置完成", said)
        Dim screen As Frm_Delay = fr
        Assert.Equal(45L, screen.EditConfig_1.CValue)
        Assert.Equal(1, screen.ComboBox1.SelectedIndex)
    End Sub

    <Fact>
    Public Sub DownloadWritesOnlyTheEditedWordWithTheModulePassword()
        ComCmd.RConfig = True
        Stand.Cycle(Main, Function() Not ComCmd.RConfig AndAlso WorkNum > 3)
        Dim screen As Frm_Delay = fr
        ' Password 0000 is refused, so nothing is written; under 318 the only write is register
        ' 1005 with 70, the edited value.
        screen.EditConfig_4.CValue = 70
        ComCmd.WConfig = True
        Dim said = Stand.Cycle(Main, Function() Not ComCmd.WConfig, "0000")
        Assert.Empty(Stand.Served("write register"))

        ComCmd.WConfig = True
        said = Stand.Cycle(Main, Function() Not ComCmd.WConfig, "318")
        Assert.Contains("模块配置写入完成", said)
        Assert.Equal({"COM1 fun 6 write register 1005 value 70"}, Stand.Served("write register"))
    End Sub

    <Fact>
    Public Sub MonitorShowsValuesAndSendsCommands()
        Dim screen As Form = Node("模块监控")
        ' Waiting for the model word to read 5012 ensures the monitor block has been read before
        ' the battery voltage, 126, is checked.
        Stand.Cycle(Main, Function() RealTimeData(Monitor.型号) = 5012)
        Assert.Equal(126, RealTimeData(Monitor.电池电压))
        ' Coils 12 (电源电压过低) and 25, 26 (自动, 加热) are set in the stand-in.
        Assert.Equal({&H10, &H6}, RealTimeByteData.Select(Function(w) CInt(w)))

        screen.Controls.OfType(Of Button)().First(Function(b) b.Tag = Fun_05.手动泵油).PerformClick()
        Stand.Cycle(Main, Function() ComCmd.RemoteControl = 0)
        Assert.Single(Stand.Served("write coil 15003 value FF00"))
    End Sub

    <Fact>
    Public Sub CalibrationReadsAndWritesTheBatteryCoefficient()
        Dim screen As Form = Node("模块校准")
        ' The coefficient is first read as 1000; the first NumericUpDown's 1100, sent by the first
        ' button, is served as register 9000.
        Stand.Cycle(Main, Function() JZSJData(Adjust.电池电压系数) = 1000)
        screen.Controls.OfType(Of NumericUpDown)().First().Value = 1100
        screen.Controls.OfType(Of Button)().First().PerformClick()
        Stand.Cycle(Main, Function() ComCmd.WriteJZData = 0)
        Assert.Single(Stand.Served("write register 9000 value 1100"))
    End Sub

    <Fact>
    Public Sub SavedFileOpensAgain()
        ' The file is saved holding 55; the screen is then changed to 60, and loading restores 55,
        ' while LoadConfigsName finds the model name in the saved file.
        Dim file As String = IO.Path.GetTempFileName() & ".hgm"
        Dim screen As Frm_Delay = fr
        screen.EditConfig_1.CValue = 55
        Dim controller As New HFW50.HFW50("HFW50-12V")
        Assert.True(controller.SaveFile(file))
        Assert.Equal("HFW50-12V", HFW.Common.LoadConfigsName(file))
        screen.EditConfig_1.CValue = 60
        Assert.True(controller.LoadFile(file))
        Assert.Equal(55L, screen.EditConfig_1.CValue)
    End Sub

    <Fact>
    Public Sub SaveFileWritesOnlyHgm()
        Dim file As String = IO.Path.GetTempFileName() & ".txt"
        ' A path not ending in .hgm is refused, and no file is created.
        Assert.False(New HFW50.HFW50("HFW50-12V").SaveFile(file))
        Assert.False(IO.File.Exists(file))
    End Sub

    <Fact>
    Public Sub LoadFileRefusesAValueOutOfRange()
        Dim file As String = IO.Path.GetTempFileName()
        ' 70000 is above 65535, the most a 16-bit word holds, so the load returns False.
        IO.File.WriteAllText(file, "<Controller><Info><IFWriteContrPassword>0</IFWriteContrPassword></Info>" &
                             "<Config><Config_1000><N0001 Value=""1"" /><N0002 Value=""70000"" /></Config_1000></Config></Controller>")
        Assert.False(New HFW50.HFW50("HFW50-12V").LoadFile(file))
        Assert.Equal(1US, BigConfig_1000.ConfigList(Config_1000.语言).IndataValue)
    End Sub

    <Fact>
    Public Sub ResetTemperatureStaysFiveBelowCutOff()
        ' Reset 44 under cut-off 45 becomes 40 (45 - 5); lowering cut-off to 20 is pulled back to
        ' 45 (40 + 5), keeping the gap.
        Dim screen As Frm_Delay = fr
        screen.EditConfig_1.CValue = 45
        screen.EditConfig_2.CValue = 44
        Assert.Equal(40L, screen.EditConfig_2.CValue)
        screen.EditConfig_1.CValue = 20
        Assert.Equal(45L, screen.EditConfig_1.CValue)
    End Sub

    <Fact>
    Public Sub PasswordWordIsWrittenOnlyWhenAsked()
        ' Copying each ModValue into IndataValue leaves only the password word differing, so it
        ' alone is written, to register 1001, and only when IFWriteContrPassword is True.
        BigConfig_1000.ReadModValue()
        For Each c As Config In BigConfig_1000.ConfigList
            c.IndataValue = c.ModValue
        Next
        BigConfig_1000.ConfigList(Config_1000.密码).IndataValue = 1234
        IFWriteContrPassword = False
        Assert.True(BigConfig_1000.WriteConfig(50, 20))
        Assert.Empty(Stand.Served("write register"))
        IFWriteContrPassword = True
        Assert.True(BigConfig_1000.WriteConfig(50, 20))
        Assert.Equal({"COM1 fun 6 write register 1001 value 1234"}, Stand.Served("write register"))
    End Sub

    <Fact>
    Public Sub LanguageIsSwitchedAndKeptForTheNextStart()
        ' English renames the tree and labels; after the window closes, reloading the settings and
        ' the init values gives "1".
        Main.MnuEnglish.PerformClick()
        Assert.Equal("Module", Main.TreeView1.Nodes(0).Text)
        Assert.Equal("BreakTemp", CType(fr, Frm_Delay).EditConfig_1.CName)
        Main.Close()
        HFW.My.MySettings.Default.Reload()
        HFW.Common.ReadInitValue()
        Assert.Equal("1", InitValue(1))
    End Sub
End Class
