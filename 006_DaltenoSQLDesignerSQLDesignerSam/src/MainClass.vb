''' <summary>
''' Entry point that runs the fSample form's message loop on a single-threaded apartment thread.
''' </summary>
Module MainClass
    <STAThread()> _
    Public Sub Main()
        ' Run blocks here until fSample closes, then Main returns.
        System.Windows.Forms.Application.Run(New fSample)
    End Sub
End Module
