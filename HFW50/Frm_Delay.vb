''' <summary>
''' Keeps a set of module settings in step between the shared Define_HFW50.BigConfig_1000.ConfigList
''' entries and this form's editors, combo boxes and password box. Load fills the combo boxes, sets
''' the captions and then reads the stored values in. Each later enable change, and each time the
''' form becomes visible, either reads or writes depending on NorleNix.Common.ReadValueFlag, and
''' closing always writes back. The two CValueChange handlers keep EditConfig_1 at least 5 above
''' EditConfig_2, each guarded by its own flag so its own assignment does not re-run it.
''' </summary>
Public Class Frm_Delay
    Const charSet As String = "0123456789"

    ''' <summary>
    ''' True while the password is shown unmasked; it decides which way the picture click toggles.
    ''' </summary>
    Dim isOpen1 As Boolean = False

    Dim EditConfig_2_Change = False
    Dim EditConfig_1_Change = False

    ''' <summary>
    ''' Runs on both enabling and disabling, so captions are refreshed and a read or write happens
    ''' either way.
    ''' </summary>
    Private Sub Frm_Delay_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        Linguister()

        If NorleNix.Common.ReadValueFlag Then
            ReadValue()
        Else
            WriteValue()
        End If
    End Sub

    Private Sub Frm_Delay_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Writing on close keeps edits made since the last sync, because nothing else copies them
        ' back when the form goes away.
        WriteValue()
    End Sub

    Private Sub Frm_Delay_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The combo boxes must be filled before ReadValue, because setting SelectedIndex beyond
        ' the item count throws and ReadValue would stop at that point.
        NorleNix.SharedFun.AddComboItem(ComboBox1, ParaSet_HFW50.WorkMode_C, ParaSet_HFW50.WorkMode_TW, ParaSet_HFW50.WorkMode_E)
        NorleNix.SharedFun.AddComboItem(ComboBox2, ParaSet_HFW50.SDMode_C, ParaSet_HFW50.SDMode_TW, ParaSet_HFW50.SDMode_E)
        NorleNix.SharedFun.AddComboItem(ComboBox3, ParaSet_HFW50.Language_C, ParaSet_HFW50.Language_TW, ParaSet_HFW50.Language_E)

        NorleNix.SharedFun.AddComboItem(ComboBox4, ParaSet_HFW50.InputAV_C, ParaSet_HFW50.InputAV_TW, ParaSet_HFW50.InputAV_E)
        NorleNix.SharedFun.AddComboItem(ComboBox5, ParaSet_HFW50.Input_C, ParaSet_HFW50.Input_TW, ParaSet_HFW50.Input_E)
        NorleNix.SharedFun.AddComboItem(ComboBox6, ParaSet_HFW50.OutputAV_C, ParaSet_HFW50.OutputAV_TW, ParaSet_HFW50.OutputAV_E)
        NorleNix.SharedFun.AddComboItem(ComboBox7, ParaSet_HFW50.Output_C, ParaSet_HFW50.Output_TW, ParaSet_HFW50.Output_E)
        ' Disabling the input method editor keeps composed characters out of the password box,
        ' which ReadValue fills with digits.
        TextBox1.ImeMode = Windows.Forms.ImeMode.Disable

        ' Captions are set before values so the editors show their names when the numbers arrive.
        Linguister()
        ReadValue()
    End Sub

    ''' <summary>
    ''' Copies each stored IndataValue into its control, and a combo box takes the stored number as
    ''' its item index. An exception ends the copying at that entry, so earlier controls keep their
    ''' new values and later ones keep their old ones, and one message is shown.
    ''' </summary>
    Private Sub ReadValue()
        Try
            ' The cut-off goes in without its change handler, which would clamp it against the
            ' reset value still shown; setting the reset next checks the two from the table.
            EditConfig_1_Change = True
            EditConfig_1.CValue = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.断开温度).IndataValue
            EditConfig_1_Change = False
            EditConfig_2.CValue = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.复位温度).IndataValue
            EditConfig_3.CValue = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.工作温度).IndataValue
            EditConfig_4.CValue = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.工作时间).IndataValue
            EditConfig_5.CValue = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.模块地址).IndataValue
            ComboBox1.SelectedIndex = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.工作模式).IndataValue
            ComboBox2.SelectedIndex = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.上电模式).IndataValue
            ComboBox3.SelectedIndex = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.语言).IndataValue
            ' Pads the stored number to four digits, so 42 shows as 0042.
            TextBox1.Text = Format(Define_HFW50.BigConfig_1000.ConfigList(Config_1000.密码).IndataValue, "0000")
            ComboBox4.SelectedIndex = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.输入口有效类型).IndataValue
            ComboBox5.SelectedIndex = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.输入口输入类型).IndataValue
            ComboBox6.SelectedIndex = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.输出口有效类型).IndataValue
            ComboBox7.SelectedIndex = Define_HFW50.BigConfig_1000.ConfigList(Config_1000.输出口输出类型).IndataValue
        Catch ex As Exception
            MsgBox(Text & " - ReadValue() Error!", MsgBoxStyle.Information, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the controls back into the same entries that ReadValue reads. A combo box with
    ''' nothing selected stores -1. A failure leaves the entries before it updated.
    ''' </summary>
    Private Sub WriteValue()
        Try
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.断开温度).IndataValue = EditConfig_1.CValue
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.复位温度).IndataValue = EditConfig_2.CValue
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.工作温度).IndataValue = EditConfig_3.CValue
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.工作时间).IndataValue = EditConfig_4.CValue
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.模块地址).IndataValue = EditConfig_5.CValue
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.工作模式).IndataValue = ComboBox1.SelectedIndex
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.上电模式).IndataValue = ComboBox2.SelectedIndex
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.语言).IndataValue = ComboBox3.SelectedIndex
            ' Val reads leading digits and stops at the first other character, so "12a" stores 12
            ' and an empty box stores 0.
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.密码).IndataValue = Val(TextBox1.Text)

            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.输入口有效类型).IndataValue = ComboBox4.SelectedIndex
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.输入口输入类型).IndataValue = ComboBox5.SelectedIndex
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.输出口有效类型).IndataValue = ComboBox6.SelectedIndex
            Define_HFW50.BigConfig_1000.ConfigList(Config_1000.输出口输出类型).IndataValue = ComboBox7.SelectedIndex
        Catch ex As Exception
            MsgBox(Text & " - WriteValue() Error!", MsgBoxStyle.Information, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' The check box decides whether the password can be edited and sets
    ''' Define_HFW50.IFWriteContrPassword to match. Unchecking also forces the text back to masked
    ''' and resets isOpen1, so the next picture click unmasks again.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        TextBox1.Enabled = CheckBox1.Checked
        Label19.Enabled = CheckBox1.Checked
        PictureBox1.Enabled = CheckBox1.Checked
        If CheckBox1.Checked Then
            PictureBox1.BackColor = TextBox1.BackColor
            Define_HFW50.IFWriteContrPassword = True
        Else
            isOpen1 = False
            PictureBox1.Image = My.Resources.闭眼                     '闭眼图片
            TextBox1.PasswordChar = "*"
            PictureBox1.BackColor = Me.BackColor
            Define_HFW50.IFWriteContrPassword = False
        End If
    End Sub

    ''' <summary>
    ''' Toggles masking: a PasswordChar of Nothing is character zero, which shows the text plainly,
    ''' and "*" hides it.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        If isOpen1 Then
            isOpen1 = False
            PictureBox1.Image = My.Resources.闭眼                     '闭眼图片
            TextBox1.PasswordChar = "*"
        Else
            isOpen1 = True
            PictureBox1.Image = My.Resources.睁眼                      '睁眼图片
            TextBox1.PasswordChar = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Picks caption texts by NorleNix.Common.Language, and any language other than the two Chinese
    ''' values gets English. The TradChinese branch gives editors 3 and 4 longer captions than the
    ''' SimpChinese branch.
    ''' </summary>
    Private Sub Linguister()

        If NorleNix.Common.Language = NorleNix.Common._Language.SimpChinese Then
            GroupBox1.Text = "模块设置"
            Me.EditConfig_1.CName = "断开温度"
            Me.EditConfig_2.CName = "复位温度"
            Me.EditConfig_3.CName = "工作温度"
            Me.EditConfig_4.CName = "工作时间"
            Me.EditConfig_5.CName = "模块地址"
            Label1.Text = "工作模式"
            Label2.Text = "上电模式"
            Label3.Text = "语言"
            CheckBox1.Text = "密码"
            Label4.Text = "输入口"
            Label5.Text = "输出口"
        ElseIf NorleNix.Common.Language = NorleNix.Common._Language.TradChinese Then
            GroupBox1.Text = "模塊設置"
            Me.EditConfig_1.CName = "断开温度"
            Me.EditConfig_2.CName = "复位温度"
            Me.EditConfig_3.CName = "模式0的工作温度"
            Me.EditConfig_4.CName = "模式0的工作时间"
            Me.EditConfig_5.CName = "模块地址"
            Label1.Text = "工作模式"
            Label2.Text = "上电模式"
            Label3.Text = "语言"
            CheckBox1.Text = "密码"
            Label4.Text = "输入口"
            Label5.Text = "输出口"
        Else
            GroupBox1.Text = "Module Set"
            Me.EditConfig_1.CName = "BreakTemp"
            Me.EditConfig_2.CName = "RestTemp"
            Me.EditConfig_3.CName = "WorkTemp"
            Me.EditConfig_4.CName = "WorkTime"
            Me.EditConfig_5.CName = "Address"
            Label1.Text = "WorkMode"
            Label2.Text = "PoweronMode"
            Label3.Text = "Language"
            CheckBox1.Text = "PassWord"
            Label4.Text = "Input"
            Label5.Text = "Output"
        End If
    End Sub

    Private Sub Frm_Delay_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Only becoming visible triggers a sync; hiding the form does nothing here.
        If Me.Visible Then
            If NorleNix.Common.ReadValueFlag Then
                ReadValue()
            Else
                WriteValue()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the reset value at most the cut-off minus 5. The flag makes any CValueChange raised by
    ''' the clamping assignment return at once.
    ''' </summary>
    Private Sub EditConfig_2_CValueChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditConfig_2.CValueChange
        If EditConfig_2_Change Then
            Exit Sub
        End If
        EditConfig_2_Change = True

        ' For example, a cut-off of 60 and an entered reset of 58 gives 60 - 5 = 55 < 58, so the
        ' reset becomes 55; a reset of 50 is left alone.
        If EditConfig_1.CValue - 5 < EditConfig_2.CValue Then
            EditConfig_2.CValue = EditConfig_1.CValue - 5
        End If

        EditConfig_2_Change = False
    End Sub

    ''' <summary>
    ''' Mirrors the other handler from the cut-off side: it raises the cut-off rather than lowering
    ''' the reset, so the editor being changed is the one that moves.
    ''' </summary>
    Private Sub EditConfig_1_CValueChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditConfig_1.CValueChange
        If EditConfig_1_Change Then
            Exit Sub
        End If
        EditConfig_1_Change = True

        ' For example, a reset of 50 and an entered cut-off of 52 gives 52 < 55, so the cut-off
        ' becomes 55.
        If EditConfig_1.CValue < EditConfig_2.CValue + 5 Then
            EditConfig_1.CValue = EditConfig_2.CValue + 5
        End If

        EditConfig_1_Change = False
    End Sub
End Class
