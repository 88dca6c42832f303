' Runs the RoboHelp server stand-in until Enter is pressed: RoboHelpServer.exe [port] (default 8089).
Module Program
    Sub Main(ByVal args As String())
        Using server As New RoboHelpServer(If(args.Length > 0, CInt(args(0)), 8089))
            Console.WriteLine("RoboHelp server stand-in on http://{0}/ - press Enter to stop.", server.Server)
            Console.ReadLine()
        End Using
    End Sub
End Module
