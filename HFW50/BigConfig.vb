''' <summary>
''' A block of Count config words starting at register Addr, one Config per word, in register
''' order.
''' </summary>
Public Class BigConfig
    Public Name As String
    Public ConfigList As New List(Of Config)
    Private Addr As UShort
    Private Count As Integer

    Public Sub New(ByVal InitValue() As UShort, ByVal Addr As UShort, ByVal Count As Integer, ByVal Name As String)
        Me.Name = Name
        Me.Addr = Addr
        Me.Count = Count
        For i As Integer = 0 To Count - 1
            ConfigList.Add(New Config(InitValue(i)))
        Next
    End Sub

    ''' <summary>
    ''' Reads the block into IndataValue.
    ''' </summary>
    Public Function ReadConfig() As Boolean
        If ReadWriteData(ModAddr, 3, Addr, Count) = False Then Return False
        For i As Integer = 0 To Count - 1
            ConfigList(i).IndataValue = InData(i)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reads the block into ModValue: what the module holds now.
    ''' </summary>
    Public Function ReadModValue() As Boolean
        If ReadWriteData(ModAddr, 3, Addr, Count) = False Then Return False
        For i As Integer = 0 To Count - 1
            ConfigList(i).ModValue = InData(i)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes (function 6) each word whose IndataValue differs from ModValue; the password word
    ''' only while IFWriteContrPassword is set. Stops with False at the first failed write.
    ''' </summary>
    Public Function WriteConfig(ByVal ProgressStart As Integer, ByVal ProgressSpan As Integer) As Boolean
        For i As Integer = 0 To Count - 1
            ProgressBarShow(ProgressStart + i * ProgressSpan \ Count)
            If i = Config_1000.密码 And Not IFWriteContrPassword Then Continue For
            If ConfigList(i).IndataValue = ConfigList(i).ModValue Then Continue For
            If ReadWriteData(ModAddr, 6, Addr + i, ConfigList(i).IndataValue) = False Then Return False
        Next
        Return True
    End Function
End Class

Public Class Config
    Public InitValue As UShort
    Public IndataValue As UShort
    Public ModValue As UShort

    Public Sub New(ByVal InitValue As UShort)
        Me.InitValue = InitValue
        IndataValue = InitValue
    End Sub
End Class
