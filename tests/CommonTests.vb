Imports System.Linq

''' <summary>
''' The Modbus layer and the file-name reader (Common.vb) against the HFW50-12V stand-in, and the
''' built-in cycle's block offsets against the HAT520-like one.
''' </summary>
Public Class CommonTests
    Public Sub New()
        Stand.Device("hfw50-12v.txt")
        ComCmd = New _ComCmd
        ModAddr = 1
    End Sub

    <Theory>
    <InlineData("COM1")>
    <InlineData("USB")>
    Public Sub ConnectsAndIdentifiesTheModule(ByVal port As String)
        InitValue(2) = port
        ContrMonitorName = ""
        Assert.True(HFW.Common.OpenCom())
        Assert.True(HFW.Common.ReadMoudleInfo())
        Assert.Equal("HFW50-12V", ContrMonitorName)
        Assert.Single(Stand.Served(port & " fun 3 read registers 0 count 14"))
    End Sub

    <Fact>
    Public Sub LongReadsGoIn120RegisterChunks()
        InitValue(2) = "COM1"
        HFW.Common.OpenCom()
        Assert.True(HFW.Common.ReadWriteData(1, 3, 0, 250))
        Assert.Equal(5012US, InData(13))
        Assert.Equal({"COM1 fun 3 read registers 0 count 120", "COM1 fun 3 read registers 120 count 120", "COM1 fun 3 read registers 240 count 10"}, Stand.Served("read registers"))
    End Sub

    <Fact>
    Public Sub ConfigNameIsReadFromXmlOrText()
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, "<Controller><Info><ConName> BQ3H </ConName></Info></Controller>")
        Assert.Equal("BQ3H", HFW.Common.LoadConfigsName(file))
        IO.File.WriteAllText(file, "VERSION=1" & vbCrLf & "CONNAME=HAT520" & vbCrLf)
        Assert.Equal("HAT520", HFW.Common.LoadConfigsName(file))
    End Sub

    <Fact>
    Public Sub BuiltInConfigBlocksLandAtTheirOffsets()
        Stand.Device("hat520.txt")
        Dim main As HFW.FrmMain = Stand.StartMain("HAT520")
        ComCmd.RConfig = True
        Stand.Cycle(main, Function() Not ComCmd.RConfig)
        Assert.Equal({5US, 1US, 264US, 1US, 1US, 0US}, {IndataConfig(0), IndataConfig(PY_System), IndataConfig(PY_System + 1), IndataConfig(PY_Output), IndataConfig(PY_Module), IndataConfig(PY_Module + 3)})
        IndataConfig(PY_System + 1) = 230
        OperatePower = 4
        Stand.Answering(Sub() HFW.MainF.WriteConfig())
        Assert.Equal({"COM1 fun 6 write register 1101 value 230"}, Stand.Served("write register"))
    End Sub

    <Fact>
    Public Sub AReplyWithABadCrcIsAskedForAgain()
        ' The test answers on a pty pair of its own: first with a bad CRC, then right.
        Dim reply() As Byte = {1, 3, 2, 0, 42, 0, 0}
        CRCH = &HFF
        CRCL = &HFF
        For i As Integer = 0 To 4
            HFW.Common.Calc_CRC(reply(i))
        Next
        reply(5) = CRCL
        reply(6) = CRCH
        Dim bad() As Byte = CType(reply.Clone(), Byte())
        bad(6) = bad(6) Xor &HFF
        Dim socat As Process = Process.Start("socat", "pty,raw,echo=0,link=COM9 pty,raw,echo=0,link=COM9.dev")
        Threading.Thread.Sleep(500)
        Dim requests As Integer = 0
        Using dev As New IO.Ports.SerialPort("COM9.dev")
            dev.Open()
            Dim answer As New Threading.Thread(Sub()
                                                   For Each r As Byte() In {bad, reply}
                                                       Dim request(7) As Byte, got As Integer = 0
                                                       Do While got < 8
                                                           got += dev.Read(request, got, 8 - got)
                                                       Loop
                                                       requests += 1
                                                       dev.Write(r, 0, 7)
                                                   Next
                                               End Sub)
            answer.Start()
            InitValue(2) = "COM9"
            HFW.Common.OpenCom()
            Assert.True(HFW.Common.ReadWriteData(1, 3, 0, 1))
            Assert.Equal(42US, InData(0))
            Assert.Equal(2, requests)
        End Using
        socat.Kill()
    End Sub
End Class
