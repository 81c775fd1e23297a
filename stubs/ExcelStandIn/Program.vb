' Stand-in for starting Excel on a workbook with a document-level customization:
' ExcelStandIn.exe <workbook.xlsx> [customization.dll]
Namespace StandIn.Host
    Public Module Program
        <System.STAThread>
        Public Sub Main(args As String())
            If args.Length < 1 Then
                System.Console.Error.WriteLine("usage: ExcelStandIn.exe <workbook.xlsx> [customization.dll]")
                System.Environment.ExitCode = 2
                Return
            End If
            Dim session = HostStart.Open(args(0), If(args.Length > 1, args(1), Nothing))
            If Not session.IsClosed Then System.Windows.Forms.Application.Run(session.Window)
        End Sub
    End Module
End Namespace
