' Static data-access helpers, each of which opens a fresh connection from DatabaseManager's
' provider factory and connection string, runs one stored procedure and closes it. Three of them
' keep a URL history (add, count, clear), and three keep the mapping between a URL, a language
' pair and a translated file name (add, look up, clear). Because the factory is provider-neutral,
' parameters are built by name and DbType rather than through a specific client type. Nothing is
' shared between calls except DatabaseManager's two settings, so the methods can be called in any
' order, and database exceptions pass straight to the caller.
Imports ErrorReporter
Imports HtmlTranslation
Imports TranslationData
Imports System.Data.Common

Public Class UrlTranslation

    ''' <summary>
    ''' Records one history entry for a URL and language pair through AddToHistory. The timestamp
    ''' comes from the local clock at the moment of the call, not from the database.
    ''' </summary>
    Public Shared Sub AddHistoryRecordInDB(url As String, sourceLanguageId As Integer, targetLanguageId As Integer)
        Dim objDbProviderFactory As DbProviderFactory = DatabaseManager.DBProviderFactory

        Using oDbConnection As DbConnection = objDbProviderFactory.CreateConnection()

            ' Each method repeats this setup, so a change to DatabaseManager's values takes effect
            ' on every later call.
            oDbConnection.ConnectionString = DatabaseManager.ConnectionString
            Using oDbCommand As DbCommand = objDbProviderFactory.CreateCommand()
                oDbCommand.CommandType = CommandType.StoredProcedure
                oDbCommand.CommandText = "AddToHistory"
                oDbCommand.Connection = oDbConnection

                ' Parameters are created through the factory so this code works with whatever
                ' provider DatabaseManager supplies. The names carry the @ prefix and must match
                ' the procedure's parameter names.
                Dim oDbParameter As DbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@SourceLanguageId"
                oDbParameter.DbType = DbType.Int32
                oDbParameter.Value = sourceLanguageId
                oDbCommand.Parameters.Add(oDbParameter)

                oDbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@TargetLanguageId"
                oDbParameter.DbType = DbType.Int32
                oDbParameter.Value = targetLanguageId
                oDbCommand.Parameters.Add(oDbParameter)

                oDbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@Url"
                oDbParameter.DbType = DbType.String
                oDbParameter.Value = url
                oDbCommand.Parameters.Add(oDbParameter)

                oDbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@TranslatedOn"
                oDbParameter.DbType = DbType.DateTime
                oDbParameter.Value = Now
                oDbCommand.Parameters.Add(oDbParameter)

                ' The connection is opened only after the command is fully built, so it stays open
                ' just for the execution.
                oDbConnection.Open()
                oDbCommand.ExecuteNonQuery()

                ' Close runs only when execution succeeds. On an exception, the enclosing Using
                ' blocks still dispose the command and the connection.
                oDbConnection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs DeleteHistory with no parameters, so the procedure alone decides which rows are
    ''' removed.
    ''' </summary>
    Public Shared Sub DeleteBrowsingHistory()
        Dim objDbProviderFactory As DbProviderFactory = DatabaseManager.DBProviderFactory

        Using oDbConnection As DbConnection = objDbProviderFactory.CreateConnection()

            oDbConnection.ConnectionString = DatabaseManager.ConnectionString
            Using oDbCommand As DbCommand = objDbProviderFactory.CreateCommand()
                oDbCommand.CommandType = CommandType.StoredProcedure
                oDbCommand.CommandText = "DeleteHistory"
                oDbCommand.Connection = oDbConnection

                oDbConnection.Open()
                oDbCommand.ExecuteNonQuery()

                oDbConnection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Stores a URL against a translated file name and language pair through AddUrlFileNameMapping.
    ''' No check for an existing mapping is made here, so any handling of duplicates rests with the
    ''' procedure.
    ''' </summary>
    Public Shared Sub AddMapping(url As String, translatedFileName As String, sourceLanguageId As Integer, targetLanguageId As Integer)

        Dim objDbProviderFactory As DbProviderFactory = DatabaseManager.DBProviderFactory

        Using oDbConnection As DbConnection = objDbProviderFactory.CreateConnection()

            oDbConnection.ConnectionString = DatabaseManager.ConnectionString
            Using oDbCommand As DbCommand = objDbProviderFactory.CreateCommand()
                oDbCommand.CommandType = CommandType.StoredProcedure
                oDbCommand.CommandText = "AddUrlFileNameMapping"
                oDbCommand.Connection = oDbConnection

                Dim oDbParameter As DbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@SourceLanguageId"
                oDbParameter.DbType = DbType.Int32
                oDbParameter.Value = sourceLanguageId
                oDbCommand.Parameters.Add(oDbParameter)

                oDbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@TargetLanguageId"
                oDbParameter.DbType = DbType.Int32
                oDbParameter.Value = targetLanguageId
                oDbCommand.Parameters.Add(oDbParameter)

                oDbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@Url"
                oDbParameter.DbType = DbType.String
                oDbParameter.Value = url
                oDbCommand.Parameters.Add(oDbParameter)

                oDbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@TranslatedFileName"
                oDbParameter.DbType = DbType.String
                oDbParameter.Value = translatedFileName
                oDbCommand.Parameters.Add(oDbParameter)

                oDbConnection.Open()
                oDbCommand.ExecuteNonQuery()

                oDbConnection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Looks up the URL for a translated file name and language pair, the reverse of what
    ''' AddMapping stores. The URL comes back through an output parameter rather than a result set.
    ''' </summary>
    Public Shared Function GetMappedUrl(
        fileName As String,
        fromLanguageId As Integer,
        toLanguageId As Integer
    ) As String

        Dim objDbProviderFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
        Dim url As String

        Using oDbConnection As DbConnection = objDbProviderFactory.CreateConnection()

            oDbConnection.ConnectionString = DatabaseManager.ConnectionString
            Using oDbCommand As DbCommand = objDbProviderFactory.CreateCommand()
                oDbCommand.CommandType = CommandType.StoredProcedure
                oDbCommand.CommandText = "GetUrlMapping"
                oDbCommand.Connection = oDbConnection

                Dim oDbParameter As DbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@SourceLanguageId"
                oDbParameter.DbType = DbType.Int32
                oDbParameter.Value = fromLanguageId
                oDbCommand.Parameters.Add(oDbParameter)

                oDbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@TargetLanguageId"
                oDbParameter.DbType = DbType.Int32
                oDbParameter.Value = toLanguageId
                oDbCommand.Parameters.Add(oDbParameter)

                oDbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@TranslatedFileName"
                oDbParameter.DbType = DbType.String
                oDbParameter.Value = fileName
                oDbCommand.Parameters.Add(oDbParameter)

                ' From here oDbParameter refers to this output parameter, which is the one read
                ' after execution below.
                oDbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@Url"
                oDbParameter.DbType = DbType.String
                oDbParameter.Direction = ParameterDirection.Output
                oDbCommand.Parameters.Add(oDbParameter)

                oDbConnection.Open()
                oDbCommand.ExecuteNonQuery()

                oDbConnection.Close()

                ' Output values are set once ExecuteNonQuery returns, so reading after Close
                ' works. DBNull, meaning no URL was found, becomes an empty string, so callers
                ' should test for an empty string rather than Nothing.
                If (IsDBNull(oDbParameter.Value)) Then
                    url = ""
                Else
                    url = CStr(oDbParameter.Value)
                End If
            End Using
        End Using

        Return url
    End Function

    ''' <summary>
    ''' Runs DeleteUrlFileNameMapping with no parameters; as with DeleteBrowsingHistory, the
    ''' procedure sets the scope of the delete.
    ''' </summary>
    Public Shared Sub DeleteFileUrlMappings()
        Dim objDbProviderFactory As DbProviderFactory = DatabaseManager.DBProviderFactory

        Using oDbConnection As DbConnection = objDbProviderFactory.CreateConnection()

            oDbConnection.ConnectionString = DatabaseManager.ConnectionString
            Using oDbCommand As DbCommand = objDbProviderFactory.CreateCommand()
                oDbCommand.CommandType = CommandType.StoredProcedure
                oDbCommand.CommandText = "DeleteUrlFileNameMapping"
                oDbCommand.Connection = oDbConnection

                oDbConnection.Open()
                oDbCommand.ExecuteNonQuery()

                oDbConnection.Close()
            End Using
        End Using
    End Sub

    Public Shared Function GetHistoryCount() As Integer
        Dim objDbProviderFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
        Dim count As Integer

        Using oDbConnection As DbConnection = objDbProviderFactory.CreateConnection()

            oDbConnection.ConnectionString = DatabaseManager.ConnectionString
            Using oDbCommand As DbCommand = objDbProviderFactory.CreateCommand()
                oDbCommand.CommandType = CommandType.StoredProcedure
                oDbCommand.CommandText = "GetHistoryCount"
                oDbCommand.Connection = oDbConnection

                Dim oDbParameter As DbParameter = objDbProviderFactory.CreateParameter()
                oDbParameter.ParameterName = "@Count"
                oDbParameter.DbType = DbType.Int32
                oDbParameter.Direction = ParameterDirection.Output
                oDbCommand.Parameters.Add(oDbParameter)

                oDbConnection.Open()
                oDbCommand.ExecuteNonQuery()

                oDbConnection.Close()
                ' The value is converted after Close. Unlike GetMappedUrl there is no DBNull check
                ' here, so a DBNull count makes CType throw InvalidCastException.
                count = CType(oDbParameter.Value, Integer)
            End Using
        End Using

        Return count
    End Function
End Class
