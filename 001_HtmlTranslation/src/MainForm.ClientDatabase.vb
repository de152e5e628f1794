Imports System.IO
Imports System.Text.RegularExpressions
Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data.Isql

Partial Public Class MainForm

    ''' <summary>
    ''' Brings the client database up to the schema script at sourceDatabasePath. On a first run
    ''' (isUpgrade False) the database file is created and every statement runs; on an upgrade the
    ''' tables that already exist are kept with their rows, and the rest of the script (missing
    ''' tables, the procedures) runs over them.
    ''' </summary>
    Public Shared Sub UpdateClientDB(ByVal clientDatabasePath As String, ByVal sourceDatabasePath As String, ByVal isUpgrade As Boolean)
        Dim connectionString As String = DatabaseManager.ConnectionString(clientDatabasePath)
        If Not isUpgrade Then
            FbConnection.CreateDatabase(connectionString)
        End If

        Dim script As New FbScript(File.ReadAllText(sourceDatabasePath))
        script.Parse()

        Using connection As New FbConnection(connectionString)
            connection.Open()
            For Each statement As FbStatement In script.Results
                If isUpgrade AndAlso statement.StatementType = SqlStatementType.CreateTable AndAlso TableExists(connection, Regex.Match(statement.Text, "CREATE\s+TABLE\s+(\w+)", RegexOptions.IgnoreCase).Groups(1).Value) Then
                    Continue For
                End If
                Using command As New FbCommand(statement.Text, connection)
                    command.ExecuteNonQuery()
                End Using
            Next
            connection.Close()
        End Using
    End Sub

    Private Shared Function TableExists(ByVal connection As FbConnection, ByVal tableName As String) As Boolean
        Using command As New FbCommand("SELECT COUNT(*) FROM RDB$RELATIONS WHERE RDB$RELATION_NAME = @TableName", connection)
            command.Parameters.AddWithValue("@TableName", tableName.ToUpperInvariant())
            Return CInt(command.ExecuteScalar()) > 0
        End Using
    End Function
End Class
