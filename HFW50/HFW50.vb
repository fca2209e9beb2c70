' Runs a controller-module screen. LoadTree fills a TreeView with configuration, monitoring and
' calibration nodes, and TreeViewEvents opens the matching form maximized inside the MDI parent,
' keeping it in the shared fr field. SaveFile and LoadFile store the BigConfig_1000 values as XML,
' and each sets ReadValueFlag and toggles fr.Enabled, so a form must already be open before either
' is called. Main_Cycle runs the base cycle before this module's own cycle.
Option Strict On
Option Explicit On

Imports System.Xml
Imports SmartGen

Public Class HFW50
    Inherits Common
    Public Sub New(ByVal _Name As String, Optional ByVal ifSetContrName As Boolean = True)
        If ifSetContrName Then
        End If
        ContrMonitorName = _Name

        Initvalue_HFW50.SetInitvalue()
    End Sub

    Public Overrides Sub LoadTree(ByRef TV As System.Windows.Forms.TreeView)
        TV.Nodes.Clear()
        ' Node keys stay the same Chinese strings in every language and only the display text
        ' changes, because TreeViewEvents picks the form by key.
        Select Case Language
            Case _Language.SimpChinese
                TV.Nodes.Add("模块配置", "模块配置")
                TV.Nodes.Add("模块监控", "模块监控")
                TV.Nodes.Add("模块校准", "模块校准")
            Case _Language.TradChinese
                TV.Nodes.Add("模块配置", "模塊配置")
                TV.Nodes.Add("模块监控", "模塊監控")
                TV.Nodes.Add("模块校准", "模块校准")
            Case Else
                TV.Nodes.Add("模块配置", "Module")
                TV.Nodes.Add("模块监控", "Module Monitoring")
                TV.Nodes.Add("模块校准", "Module Adjust")
        End Select

        If Not fr Is Nothing Then fr.Close()

        TV.ExpandAll()
        TV.SelectedNode = TV.Nodes.Item(0)
    End Sub

    Public Overrides Sub TreeViewEvents(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If Not fr Is Nothing Then
            fr.Close()
            fr = Nothing
        End If

        TopLabel.Text = e.Node.Text
        Dim strName As String = e.Node.Name
        If strName = "模块配置" Then
            fr = New Frm_Delay
        ElseIf strName = "模块监控" Then
            fr = New Frm_Monitor
        ElseIf strName = "模块校准" Then
            fr = New Frm_Adjust
        ElseIf strName = "数据校准" Then
            fr = New Frm_Ex_factory
        End If

        ' A node key with no matching form leaves fr as Nothing, so nothing is shown.
        If fr Is Nothing Then
        Else
            fr.Text = e.Node.Text
            fr.AutoScroll = True

            fr.MdiParent = Frm_MDI
            fr.ControlBox = False
            fr.WindowState = FormWindowState.Maximized
            fr.Show()
        End If
    End Sub

    Public Overrides Function SaveFile(ByVal FileName As String) As Boolean
        ' The name needs at least five characters and a case-insensitive ".hgm" ending, or the
        ' function returns False. For "a.HGM", the length is 5 and Mid from position 2 gives
        ' ".HGM", which passes.
        If Len(FileName) < 5 Then Exit Function
        If LCase(Mid(FileName, (Len(FileName) - 3), 4)) <> ".hgm" Then Exit Function

        ReadValueFlag = False
        ' ReadValueFlag is cleared before fr.Enabled is toggled. LoadFile sets the flag to True
        ' before the same toggle.
        fr.Enabled = False
        fr.Enabled = True

        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Indent = True
        Using writer As XmlWriter = XmlWriter.Create(FileName, settings)
            writer.WriteStartElement("Controller")
            writer.WriteStartElement("Info")
            writer.WriteElementString("Version", Application.ProductVersion)
            writer.WriteElementString("ConName", InitValue(0))
            writer.WriteElementString("IFWriteContrPassword", CStr(IIf(IFWriteContrPassword, 1, 0)))
            writer.WriteEndElement()
            writer.WriteStartElement("Config")
            writer.WriteStartElement(BigConfig_1000.Name)
            Dim TmpInt As Integer = 0
            For Each item As Config In BigConfig_1000.ConfigList
                TmpInt += 1
                ' Children are named N0001, N0002 and so on in list order. LoadBigConfig ignores
                ' these names and reads the children by position.
                writer.WriteStartElement("N" & Format(TmpInt, "0000"))
                writer.WriteAttributeString("Value", CStr(item.IndataValue))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.Flush()
            Return True
        End Using
    End Function

#Region "读取开关机数据控制"
    Public Overrides Function LoadFile(ByVal FileName As String) As Boolean
        Dim xmlDoc = New XmlDocument()
        xmlDoc.XmlResolver = Nothing
        Try
            xmlDoc.Load(FileName)
            Dim node As System.Xml.XmlNode = xmlDoc.SelectSingleNode("//IFWriteContrPassword")
            ' The value is saved as 1 or 0, and any text other than 1 reads as False. If the
            ' element is missing, the exception goes to the Catch and the function returns False.
            IFWriteContrPassword = Val(node.InnerText) = 1

            '大参数
            LoadBigConfig(BigConfig_1000, xmlDoc)

            '读 +校准
            ReadValueFlag = True
            fr.Enabled = False
            fr.Enabled = True

            Return True
        Catch ex As Exception
            ' Any failure returns False, but values assigned before the failure stay changed.
            Return False
        Finally
            xmlDoc = Nothing
        End Try
    End Function

    Private Sub LoadBigConfig(ByRef BigCon As BigConfig, ByVal xmlDoc As XmlDocument)
        Dim i As Integer = 0
        'Config
        Dim node As System.Xml.XmlNode = xmlDoc.SelectSingleNode("//" & BigCon.Name)
        ' A missing section leaves the values as they were, and LoadFile still returns True.
        If node Is Nothing Then Exit Sub

        For Each child As System.Xml.XmlNode In node.ChildNodes
            ' The i-th child fills the i-th config. A number outside 0 to 65535, or more children
            ' than ConfigList holds, throws, and LoadFile catches it.
            BigCon.ConfigList(i).IndataValue = CUShort(Val(child.Attributes("Value").Value))
            i += 1
        Next
    End Sub
#End Region

#Region "Main_Cycle"
    Public Overrides Sub Main_Cycle()
        ' The base class cycle runs first, then the module's big cycle.
        MyBase.Main_Cycle()
        Call WorkMain_HFW50.Main_BigCycle()
    End Sub

    Public Overrides Function ConvertConfigFile(ByVal Filename As String, ByVal tempStr As String) As Boolean
    End Function
#End Region

End Class
