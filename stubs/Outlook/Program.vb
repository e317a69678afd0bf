Namespace OutlookHost
    Public Module Program
        Public Sub Main(args As String())
        End Sub
    End Module
End Namespace
