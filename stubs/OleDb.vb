' Stand-in for the OLE DB classes (System.Data.OleDb) that the designer library and the sample
' program call; Mono's throw NotImplementedException, even from their finalizers. A connection
' string whose Provider is MySQLProv reaches MariaDB or MySQL through MySqlConnector, with the rest
' of the string handed on as it is; any other provider fails to open, as an unregistered OLE DB
' provider does.
Imports System.Data.Common
Imports MySqlConnector

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Procedures As New Guid("c8b522b5-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Procedure_Parameters As New Guid("c8b522b8-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Friend Class OleDbConnection
        Implements IDisposable

        Private Const Provider As String = "MySQLProv"
        Private ReadOnly _provider As String
        Friend ReadOnly Connection As MySqlConnection

        Public Sub New(ByVal connectionString As String)
            Dim builder As New DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Dim value As Object = Nothing
            If builder.TryGetValue("Provider", value) Then _provider = CStr(value)
            builder.Remove("Provider")
            Connection = New MySqlConnection(builder.ConnectionString)
        End Sub

        Public Sub Open()
            If Not String.Equals(_provider, Provider, StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException(String.Format("The '{0}' provider is not registered on the local machine.", _provider))
            End If
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub

        ''' <summary>
        ''' Tables: TABLE_SCHEMA, TABLE_NAME and TABLE_TYPE ('TABLE' or 'VIEW') of the connected
        ''' database. Procedure_Parameters: the parameters of the procedure named by the third
        ''' restriction, with the OLE DB column names.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            Dim sql As String
            If schema = OleDbSchemaGuid.Tables Then
                sql = "SELECT TABLE_SCHEMA, TABLE_NAME, CASE TABLE_TYPE WHEN 'VIEW' THEN 'VIEW' ELSE 'TABLE' END AS TABLE_TYPE " &
                      "FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE()"
            ElseIf schema = OleDbSchemaGuid.Procedures Then
                sql = "SELECT ROUTINE_SCHEMA AS PROCEDURE_SCHEMA, ROUTINE_NAME AS PROCEDURE_NAME FROM information_schema.ROUTINES " &
                      "WHERE ROUTINE_SCHEMA = DATABASE() AND ROUTINE_TYPE = 'PROCEDURE'"
            ElseIf schema = OleDbSchemaGuid.Procedure_Parameters Then
                ' IS_NULLABLE is a fixed TRUE for every parameter here, whereas the real OLE DB
                ' schema rowset reports what the provider knows about each parameter.
                sql = "SELECT SPECIFIC_SCHEMA AS PROCEDURE_SCHEMA, SPECIFIC_NAME AS PROCEDURE_NAME, PARAMETER_NAME, ORDINAL_POSITION, " &
                      "DATA_TYPE, TRUE AS IS_NULLABLE FROM information_schema.PARAMETERS " &
                      "WHERE SPECIFIC_SCHEMA = DATABASE() AND SPECIFIC_NAME = @name AND ORDINAL_POSITION > 0 ORDER BY ORDINAL_POSITION"
            Else
                Throw New ArgumentException("Schema not supported: " & schema.ToString)
            End If
            Using command As New MySqlCommand(sql, Connection)
                ' Only the third restriction is read, and only the Procedure_Parameters query uses
                ' it; the real GetOleDbSchemaTable filters each schema by all the restrictions
                ' given and returns more columns than are selected here.
                command.Parameters.AddWithValue("@name", If(restrictions IsNot Nothing AndAlso restrictions.Length > 2, restrictions(2), DBNull.Value))
                Dim table As New DataTable
                Using adapter As New MySqlDataAdapter(command)
                    adapter.Fill(table)
                End Using
                Return table
            End Using
        End Function
    End Class

    Friend Class OleDbCommand
        Implements IDisposable
        Friend ReadOnly Command As MySqlCommand

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            Command = New MySqlCommand(sql, connection.Connection)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Command.Dispose()
        End Sub
    End Class

    Friend Class OleDbDataAdapter
        Implements IDisposable
        Private ReadOnly _adapter As MySqlDataAdapter

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            _adapter = New MySqlDataAdapter(sql, connection.Connection)
        End Sub

        Public Sub New(ByVal command As OleDbCommand)
            _adapter = New MySqlDataAdapter(command.Command)
        End Sub

        Public Function Fill(ByVal table As DataTable) As Integer
            Return _adapter.Fill(table)
        End Function

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return _adapter.Fill(dataSet)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _adapter.Dispose()
        End Sub
    End Class

End Namespace
