Imports System.Linq

''' <summary>
''' The built-in cycle's jobs (MainF.HAT560_Main) through the main window against the BQ3H-like
''' stand-in.
''' </summary>
Public Class BuiltInTests
    Private ReadOnly Main As HFW.FrmMain

    Public Sub New()
        Stand.Device("bq3h.txt")
        Main = Stand.StartMain("BQ3H")
    End Sub

    ''' <summary>
    ''' Sets the read flag and runs the cycle until the cycle clears it; the result is the texts of
    ''' the message boxes shown meanwhile.
    ''' </summary>
    Private Function ReadConfig() As List(Of String)
        ComCmd.RConfig = True
        Return Stand.Cycle(Main, Function() Not ComCmd.RConfig)
    End Function

    <Fact>
    Public Sub ReadConfigShowsTheDeviceWords()
        Assert.Contains("读取配置完成", ReadConfig())
        ' Word 10 of the block read from the device lands in IndataConfig(10), and grid row 10
        ' shows the same 264 next to its label.
        Assert.Equal(264US, IndataConfig(10))
        Dim grid As DataGridView = CType(fr, HFW.FrmConfig).DataGridView1
        Assert.Equal("B电源过频值", grid.Rows(10).Cells(0).Value)
        Assert.Equal(264, CInt(grid.Rows(10).Cells(1).Value))
    End Sub

    ''' <summary>
    ''' Reading first fills the grid with the device's values; changing word 0 to 11 then gives the
    ''' config write exactly one word that differs.
    ''' </summary>
    Private Sub EditWord0()
        ReadConfig()
        CType(fr, HFW.FrmConfig).DataGridView1.Rows(0).Cells(1).Value = 11
    End Sub

    <Fact>
    Public Sub Technician1WritesConfigButNotCalibration()
        ' The password dialog opens after the edit, and the edit survives it.
        EditWord0()
        ' With password 1001 the served log shows register 60001 written with 26214 first, then
        ' word 0 with 11.
        ComCmd.WConfig = True
        Assert.Contains("模块配置写入完成", Stand.Cycle(Main, Function() Not ComCmd.WConfig, "1001"))
        Assert.Equal({"COM1 fun 6 write register 60001 value 26214", "COM1 fun 6 write register 0 value 11"}, Stand.Served("write register"))
        Assert.Equal(11, CInt(CType(fr, HFW.FrmConfig).DataGridView1.Rows(0).Cells(1).Value))

        ' (1 << 16) Or 305 = 65841 puts 1 in the upper half and 305 in the lower; the 2002 test
        ' shows this request becoming one write of JZDataBuf(0) to register 305.
        JZDataBuf(0) = 1111
        ComCmd.WriteJZData = (1 << 16) Or 305
        Stand.Cycle(Main, Function() ComCmd.WriteJZData = 0)
        ' No password is passed here, so the level entered for the config write still applies;
        ' under 1001 no write to register 305 reaches the device.
        Assert.Empty(Stand.Served("write register 305"))
    End Sub

    <Fact>
    Public Sub Technician2WritesCalibrationButNotConfig()
        EditWord0()
        ComCmd.WConfig = True
        ' Password 2002 is refused for the config write, and not even the 60001 write is sent.
        Assert.Contains("密码错误或无权操作", Stand.Cycle(Main, Function() Not ComCmd.WConfig, "2002"))
        Assert.Empty(Stand.Served("write register"))

        JZDataBuf(0) = 1111
        ComCmd.WriteJZData = (1 << 16) Or 305
        Stand.Cycle(Main, Function() ComCmd.WriteJZData = 0)
        Assert.Equal({"COM1 fun 6 write register 60001 value 26214", "COM1 fun 6 write register 305 value 1111"}, Stand.Served("write register"))
    End Sub

    <Fact>
    Public Sub RemoteControlSetsTheCoil()
        RemoteControlFlag = 1
        ComCmd.RemoteControl = 3
        Stand.Cycle(Main, Function() ComCmd.RemoteControl = 0, "3003")
        Assert.Single(Stand.Served("write coil 2 value FF00"))
    End Sub

    <Fact>
    Public Sub EventLogIsReadAndCleared()
        ComCmd.ReadEventLog = True
        Dim shown As List(Of String) = Stand.Cycle(Main, Function() Not ComCmd.ReadEventLog)
        ' Answering returns the success box's text, then the dialog's title, then one "|"-joined
        ' line per grid row, so Count - 2 is the number of records.
        Assert.Equal({"读历史记录成功", "历史记录"}, shown.Take(2))
        Assert.Equal(3, shown.Count - 2)
        Assert.StartsWith("2024/12/01" & vbCrLf & "08:30:15|UA1=230" & vbCrLf & "UB1=231", shown(2))
        Assert.Contains("|A电源缺相|", shown(2))
        Assert.Contains("2025/01/15" & vbCrLf & "17:05:00|", shown(4))
        Assert.Contains("|50.1|49.9|强制分断|", shown(4))

        ComCmd.ClrEventLog = True
        Assert.Contains("清除历史记录成功", Stand.Cycle(Main, Function() Not ComCmd.ClrEventLog, "1001"))
        ComCmd.ReadEventLog = True
        Assert.Equal({"读历史记录成功", "历史记录"}, Stand.Cycle(Main, Function() Not ComCmd.ReadEventLog))
    End Sub

    <Fact>
    Public Sub LiveAndCalibrationWordsShowByRegister()
        Dim grid As DataGridView = CType(fr, HFW.FrmConfig).DataGridView2
        ' The lambda rebuilds the register-to-text map on each call, so the cycle loop sees rows
        ' as they arrive, and it stops once row 434 reads 1000.
        Dim shown = Function() grid.Rows.Cast(Of DataGridViewRow)().ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) CStr(r.Cells(1).Value))
        ZJDataTime(3) = 0
        JZSJData(14) = 0
        ComCmd.ReadJZData = True
        Stand.Cycle(Main, Function() shown().ContainsKey("434") AndAlso shown()("434") = "1000")
        Assert.Equal("230", shown()("200"))
        Assert.Equal("0, 2, 3, 17, 33, 34, 60", shown()("线圈 0-63"))
        Assert.Equal("1002", shown()("303"))
    End Sub

    <Fact>
    Public Sub PictureGoesInChunksOf52Bytes()
        ' ReDim (9, 14) gives 10 × 15 = 150 bytes, sent as 52 + 52 + 46 at 00010000, 00010034
        ' (+52) and 00010068 (+104), with function 9 counts 0 and 1 before and 2 after.
        ReDim PicData(9, 14)
        PicData(9, 14) = &HAB
        ComCmd.WritePicture = True
        Stand.Cycle(Main, Function() Not ComCmd.WritePicture, "3003")
        Assert.Equal({"COM1 fun 9 picture address 00010000 count 0", "COM1 fun 9 picture address 00010000 count 1",
                      "COM1 fun 10 picture data address 00010000 bytes 52", "COM1 fun 10 picture data address 00010034 bytes 52",
                      "COM1 fun 10 picture data address 00010068 bytes 46", "COM1 fun 9 picture address 00010000 count 2"}, Stand.Served("picture"))
    End Sub

    <Fact>
    Public Sub PrintWritesTheConfigWithLabelsAndValueTexts()
        ' Reading the config first gives the print real values; the printed file holds label=value
        ' lines, with choice words written as their texts.
        ReadConfig()
        Assert.DoesNotContain("打印发生错误", Stand.Answering(AddressOf HFW.PrintConfig.CmdPrintClick))
        Dim file As String = IO.Path.Combine(Application.StartupPath, "PrintConfigTemp.hgm")
        Dim lines() As String = IO.File.ReadAllLines(file)
        Assert.Equal("A电源过压值=10", lines(0))
        Assert.Contains("系统设置=A电源-发电", lines)
        Assert.Contains("输入口=远程停机", lines)

        ' A temporary file that can't be opened is reported, and nothing is printed.
        IO.File.Delete(file)
        ' A directory under the file's name makes opening the temporary file fail; Finally removes
        ' it so later runs can write the file again.
        IO.Directory.CreateDirectory(file)
        Try
            Assert.Equal({"打印发生错误"}, Stand.Answering(AddressOf HFW.PrintConfig.CmdPrintClick))
        Finally
            IO.Directory.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub CancelStopsWriteConfig()
        ' Word 5 is made to differ so there is something to write; with CancelFlag 0 WriteConfig
        ' returns False before any register write, and the flag is set back to 1.
        IndataConfig(5) = ModConfig(5) + 1
        CancelFlag = 0
        Assert.False(HFW.MainF.WriteConfig())
        CancelFlag = 1
        Assert.Empty(Stand.Served("write register"))
    End Sub
End Class
