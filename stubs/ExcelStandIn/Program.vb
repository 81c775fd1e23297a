' Stand-in for the Excel/VSTO host: the start program (placeholder until the host is written).
Namespace StandIn.Host
    Public Module Program
        Public Sub Main(args As String())
        End Sub
    End Module
End Namespace
