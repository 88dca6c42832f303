Imports System.IO
Imports Dalteno.License.ActivatorCore

''' <summary>
''' ActivatorExample.exe email licenceId serviceUrl [licenceFolder]: prints the offline request code
''' for the e-mail and licence id, then asks the licence service for a licence and prints what came back.
''' </summary>
Module Program
    Private Const SoftwareID As String = "SQLDesigner"

    Function Main(ByVal args As String()) As Integer
        If args.Length < 3 Then
            Console.WriteLine("usage: ActivatorExample.exe email licenceId serviceUrl [licenceFolder]")
            Return 2
        End If
        Dim folder As String = If(args.Length > 3, args(3), Directory.GetCurrentDirectory())
        Dim core As New Core(args(2))
        AddHandler core.DisplayMessage,
            Sub(message As String, details As String, isError As Boolean)
                Console.WriteLine("{0}{1}", If(isError, "ERROR: ", String.Empty), message)
                If details.Length > 0 Then Console.WriteLine("  " & details)
            End Sub

        Console.WriteLine("Offline request code:")
        Console.WriteLine(core.GetOfflineLicenseRequest(args(0), args(1), SoftwareID, False))
        Dim licensed As Boolean = core.GetLicense(args(0), args(1), SoftwareID, False, folder)
        Console.WriteLine("Licence obtained: {0}", licensed)
        Return If(licensed, 0, 1)
    End Function
End Module
