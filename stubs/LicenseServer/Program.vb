' Runs the refusing licence service stand-in until Enter is pressed: LicenseServer.exe [port] (default 8090).
Module Program
    Sub Main(ByVal args As String())
        Using server As New LicenseServer(If(args.Length > 0, CInt(args(0)), 8090))
            Console.WriteLine("Licence service stand-in at {0} - press Enter to stop.", server.Url)
            Console.ReadLine()
        End Using
    End Sub
End Module
