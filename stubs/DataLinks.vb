' Stand-in for the Windows Data Link dialog (the ADODB and MSDASC COM classes), which this machine
' lacks. It offers only what fDBSelector's Build "..." button uses, and asks for the connection
' string through the designer library's own text prompt, fInput.
Imports Dalteno.SQLDesigner.WinUI

Namespace Global.ADODB
    Friend Class Connection
        Public Property ConnectionString As String = String.Empty
    End Class
End Namespace

Namespace Global.MSDASC
    Friend Class DataLinks
        ''' <summary>
        ''' Asks for a connection string; returns a Connection holding it, or Nothing on cancel.
        ''' </summary>
        Public Function PromptNew() As ADODB.Connection
            Dim connection As New ADODB.Connection
            If PromptEdit(connection) Then Return connection
            Return Nothing
        End Function

        ''' <summary>
        ''' Lets the user change the connection's string; returns whether it was confirmed.
        ''' </summary>
        Public Function PromptEdit(ByRef connection As Object) As Boolean
            Dim text As String = CType(connection, ADODB.Connection).ConnectionString
            If fInput.GetTextInput("Connection string:", String.Empty, text, "Data Link Properties") <> DialogResult.OK Then Return False
            CType(connection, ADODB.Connection).ConnectionString = text
            Return True
        End Function
    End Class
End Namespace
