Namespace Exceptions.Schema

    ''' <summary>
    ''' Thrown when a schema fails validation, for example when it contains circular relationships.
    ''' </summary>
    Public Class SchemaInvalidException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
