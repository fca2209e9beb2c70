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
        Assert.True(HFW.Common.ReadModuleInfo())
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
        ' A later chunk keeps what the first one stored past word 54 (register 1005 holds 60).
        Assert.True(HFW.Common.ReadWriteData(1, 3, 950, 130))
        Assert.Equal(60US, InData(55))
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

    ''' <summary>
    ''' A Modbus reply: the bytes with their CRC, low byte first.
    ''' </summary>
    Private Function Framed(ByVal body() As Byte) As Byte()
        CRCH = &HFF
        CRCL = &HFF
        For Each b As Byte In body
            HFW.Common.Calc_CRC(b)
        Next
        Return body.Concat({CRCL, CRCH}).ToArray()
    End Function

    Private Function BadCrc(ByVal reply() As Byte) As Byte()
        Dim bad() As Byte = CType(reply.Clone(), Byte())
        bad(bad.Length - 1) = bad(bad.Length - 1) Xor &HFF
        Return bad
    End Function

    ''' <summary>
    ''' Runs the action on COM9, a pty pair of the test's own, whose other end answers each 8-byte
    ''' request with the next reply in turn; returns how many requests came.
    ''' </summary>
    Private Function OnOwnPort(ByVal replies()() As Byte, ByVal action As Action) As Integer
        Dim socat As Process = Process.Start("socat", "pty,raw,echo=0,link=COM9 pty,raw,echo=0,link=COM9.dev")
        Threading.Thread.Sleep(500)
        Dim requests As Integer = 0
        Try
            Using dev As New IO.Ports.SerialPort("COM9.dev")
                dev.Open()
                dev.ReadTimeout = 2000
                Dim answer As New Threading.Thread(Sub()
                                                       Try
                                                           For Each r As Byte() In replies
                                                               Dim request(7) As Byte, got As Integer = 0
                                                               Do While got < 8
                                                                   got += dev.Read(request, got, 8 - got)
                                                               Loop
                                                               requests += 1
                                                               dev.Write(r, 0, r.Length)
                                                           Next
                                                       Catch ex As Exception ' no further request
                                                       End Try
                                                   End Sub)
                answer.Start()
                COM.Close()
                InitValue(2) = "COM9"
                HFW.Common.OpenCom()
                action()
                answer.Join()
            End Using
        Finally
            socat.Kill()
        End Try
        Return requests
    End Function

    <Fact>
    Public Sub AReplyWithABadCrcIsAskedForAgain()
        Dim reply() As Byte = Framed({1, 3, 2, 0, 42})
        Assert.Equal(2, OnOwnPort({BadCrc(reply), reply}, Sub() Assert.True(HFW.Common.ReadWriteData(1, 3, 0, 1))))
        Assert.Equal(42US, InData(0))

        ' A chunk that fails its three attempts fails the read; the next chunk is not asked for.
        Dim chunk() As Byte = BadCrc(Framed(New Byte() {1, 3, 240}.Concat(New Byte(239) {}).ToArray()))
        Assert.Equal(3, OnOwnPort({chunk, chunk, chunk, Framed({1, 3, 2, 0, 7})}, Sub() Assert.False(HFW.Common.ReadWriteData(1, 3, 0, 121))))
    End Sub

    <Fact>
    Public Sub AFailedConfigWriteIsRetried()
        ' Word 0 differs; its write fails three times, the user chooses Retry, and it is answered.
        Dim reply() As Byte = Framed({0, 6, 3, &HE8, 0, 5})
        Array.Clear(ModConfig, 0, ModConfig.Length)
        Array.Clear(IndataConfig, 0, IndataConfig.Length)
        IndataConfig(0) = 5
        ContrMonitorName = "HAT520"
        Dim written As Boolean
        Dim shown As List(Of String) = Nothing
        Assert.Equal(4, OnOwnPort({BadCrc(reply), BadCrc(reply), BadCrc(reply), reply}, Sub() shown = Stand.Answering(Sub() written = HFW.MainF.WriteConfig(), result:=DialogResult.Retry)))
        Assert.Equal({"写入数据失败"}, shown)
        Assert.True(written)
    End Sub
End Class
