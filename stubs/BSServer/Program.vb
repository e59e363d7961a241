' Stand-in for the BS ("BackStage") server and the telephone system that it commands: no UI, text files in one
' data folder. Start: SolvoLioBSServer.exe <data folder>
Module Program
    Sub Main(ByVal args() As String)
        Dim dataDir As String = If(args.Length > 0, args(0), ".")
        Console.WriteLine("BS server stand-in, data in " & IO.Path.GetFullPath(dataDir))
        PhoneSystem.Start(args)
        BSServer.Start(dataDir, If(args.Length > 1 AndAlso IsNumeric(args(1)), CInt(args(1)), 2620)) ' optional: the TCP port
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
