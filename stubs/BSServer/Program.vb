' Stand-in for the BS ("BackStage") server and the telephone system that it commands: no UI, text files in one
' data folder. Start: SolvoLioBSServer.exe <data folder>
Module Program
    Sub Main(ByVal args() As String)
        Dim dataDir As String = If(args.Length > 0, args(0), ".")
        Console.WriteLine("BS server stand-in, data in " & IO.Path.GetFullPath(dataDir))
        PhoneSystem.Start(args)
        ' optional: TCP port, discovery address (/tsapiport=<port> for the telephone system may stand anywhere)
        BSServer.Start(dataDir, If(args.Length > 1 AndAlso IsNumeric(args(1)), CInt(args(1)), 2620), If(args.Length > 2 AndAlso Not args(2).StartsWith("/"), args(2), "0.0.0.0"))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
