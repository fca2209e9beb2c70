Imports System.IO
Imports System.Linq

''' <summary>
''' Test helpers: the device stand-in started fresh with a data file in the working folder, the
''' main window started as the program starts it, and an answer for the message boxes and dialogs
''' a step shows (their texts, and a dialog's grid rows).
''' </summary>
Module Stand
    Public ReadOnly Log As New List(Of String)
    Private Serve As Process

    Sub Device(ByVal data As String)
        If Serve IsNot Nothing Then
            Process.Start("kill", "-TERM " & Serve.Id).WaitForExit()
            Serve.WaitForExit(5000)
        End If
        SyncLock Log
            Log.Clear()
        End SyncLock
        Dim root As String = Environment.GetEnvironmentVariable("HFW_ROOT")
        Dim info As New ProcessStartInfo("bash", String.Format("""{0}/stubs/serve.sh"" ""{0}/stubs/Device/{1}"" .", root, data))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Serve = Process.Start(info)
        AddHandler Serve.OutputDataReceived, Sub(s, e)
                                                 SyncLock Log
                                                     If e.Data IsNot Nothing Then Log.Add(e.Data)
                                                 End SyncLock
                                             End Sub
        Serve.BeginOutputReadLine()
        For i As Integer = 1 To 50
            If File.Exists(".USB.dev") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Threading.Thread.Sleep(1500)
        COM.Close()
        Com_Err = False
    End Sub

    ''' <summary>
    ''' The requests the device served since it started that contain the text.
    ''' </summary>
    Function Served(ByVal text As String) As List(Of String)
        Threading.Thread.Sleep(200)
        SyncLock Log
            Return Log.Where(Function(l) l.Contains(text)).ToList()
        End SyncLock
    End Function

    ''' <summary>
    ''' Shows a new main window for the model, as the program starts (settings, port, controller,
    ''' tree), and lets its cycle connect; its timer then stops, and a test runs it with Cycle.
    ''' </summary>
    Function StartMain(ByVal model As String, Optional ByVal port As String = "COM1") As HFW.FrmMain
        HFW.My.MyProject.Forms.FrmMain = Nothing
        WorkNum = 0
        ComCmd = New _ComCmd
        OperatePower = 0
        HFW.My.MySettings.Default.ModName = model
        HFW.My.MySettings.Default.COM = port
        HFW.My.MySettings.Default.Languange = "0"
        Dim f As HFW.FrmMain = HFW.My.MyProject.Forms.FrmMain
        f.Show()
        f.TmrMain.Enabled = False
        Cycle(f, Function() WorkNum >= 3)
        Return f
    End Function

    ''' <summary>
    ''' Runs the main window's timer, and so the cycle, until the condition holds (15 s at most).
    ''' </summary>
    Function Cycle(ByVal main As HFW.FrmMain, ByVal done As Func(Of Boolean), Optional ByVal password As String = Nothing) As List(Of String)
        Return Answering(Sub()
                             Dim until As Date = Now.AddSeconds(15)
                             main.TmrMain.Enabled = True
                             Do Until done() OrElse Now > until
                                 Application.DoEvents()
                                 Threading.Thread.Sleep(10)
                             Loop
                             main.TmrMain.Enabled = False
                         End Sub, password)
    End Function

    ''' <summary>
    ''' Runs an action and closes each modal window it opens (message boxes with their default
    ''' button, or with the result given); returns the windows' texts.
    ''' </summary>
    Function Answering(ByVal action As Action, Optional ByVal password As String = Nothing, Optional ByVal result As DialogResult = DialogResult.None) As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer
        t.Interval = 100
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If TypeOf f Is HFW.InPW AndAlso password IsNot Nothing Then
                                       CType(f, HFW.InPW).TextBox1.Text = password
                                       CType(f, HFW.InPW).Button1.PerformClick()
                                   ElseIf f.Modal Then
                                       Dim m = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       texts.Add(If(m Is Nothing, f.Text, CStr(m.GetValue(f))))
                                       For Each g As DataGridView In f.Controls.OfType(Of DataGridView)()
                                           For Each r As DataGridViewRow In g.Rows
                                               texts.Add(String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value))))
                                           Next
                                       Next
                                       If result = DialogResult.None Then f.Close() Else f.DialogResult = result
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
        End Try
        Return texts
    End Function
End Module
