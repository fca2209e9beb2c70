Namespace My.Resources
    ''' <summary>
    ''' The images embedded from the Resources folder.
    ''' </summary>
    Friend Module Resources
        Private Function GetImage(ByVal name As String) As Bitmap
            Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("HFW50." & name & ".png"))
        End Function

        Friend ReadOnly Property 闭眼() As Bitmap
            Get
                Return GetImage("闭眼")
            End Get
        End Property

        Friend ReadOnly Property 睁眼() As Bitmap
            Get
                Return GetImage("睁眼")
            End Get
        End Property
    End Module
End Namespace
