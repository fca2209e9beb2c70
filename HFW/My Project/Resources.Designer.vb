Namespace My.Resources
    ''' <summary>
    ''' The images embedded from the Resources folder.
    ''' </summary>
    Friend Module Resources
        Private Function GetImage(ByVal name As String) As Bitmap
            Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("HFW." & name & ".png"))
        End Function

        Friend ReadOnly Property LED亮() As Bitmap
            Get
                Return GetImage("LED亮")
            End Get
        End Property

        Friend ReadOnly Property Green_Ulight() As Bitmap
            Get
                Return GetImage("Green_Ulight")
            End Get
        End Property

        Friend ReadOnly Property 开关_合() As Bitmap
            Get
                Return GetImage("开关_合")
            End Get
        End Property

        Friend ReadOnly Property 开关_断() As Bitmap
            Get
                Return GetImage("开关_断")
            End Get
        End Property
    End Module
End Namespace
