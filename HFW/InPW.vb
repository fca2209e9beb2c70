''' <summary>
''' Password dialog: OK with a known password sets OperatePower and returns OK; anything else,
''' or Cancel, returns Cancel and leaves OperatePower as it was.
''' </summary>
Public Class InPW

    ''' <summary>
    ''' The module password (ContrPassword, with or without leading zeros to four digits) gives 1,
    ''' Technician1 2, Technician2 3, Engineer 4.
    ''' </summary>
    Friend Shared Function CheckPassword(ByVal pw As String) As Boolean
        If pw = "" Then Return False
        If pw = CStr(ContrPassword) Or pw = Format(ContrPassword, "0000") Then
            OperatePower = 1
        ElseIf pw = OperatePW(0, 0) Then
            OperatePower = 2
        ElseIf pw = OperatePW(0, 1) Then
            OperatePower = 3
        ElseIf pw = OperatePW(1, 0) Then
            OperatePower = 4
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The default instance is shown again and again, so the box is cleared each time.
    ''' </summary>
    Private Sub InPW_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        TextBox1.Clear()
        ActiveControl = TextBox1
        Dim cn As Boolean = InitValue(1) = 0
        Text = IIf(cn, "密码", "Password")
        Label1.Text = IIf(cn, "请输入密码：", "Enter password:")
        Button1.Text = IIf(cn, "确定", "OK")
        Button2.Text = IIf(cn, "取消", "Cancel")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = IIf(CheckPassword(TextBox1.Text), Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Cancel)
    End Sub
End Class
