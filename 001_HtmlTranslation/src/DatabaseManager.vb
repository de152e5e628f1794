Imports System.Configuration
Imports System.Data.Common
Imports System.IO
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' The local client database: a Firebird database file in the data store, reached through the
''' server, port, user and password that the application settings name.
''' </summary>
Public Class DatabaseManager

    Public Shared ReadOnly Property DBProviderFactory As DbProviderFactory
        Get
            Return FirebirdClientFactory.Instance
        End Get
    End Property

    Public Shared Function ConnectionString() As String
        Return ConnectionString(Path.Combine(Globals.GetDataStorePath(), STR_CLIENTDB_NAME))
    End Function

    ''' <summary>
    ''' Connection string of the database file at databasePath on the configured server.
    ''' </summary>
    Public Shared Function ConnectionString(ByVal databasePath As String) As String
        Dim builder As New FbConnectionStringBuilder()
        builder.DataSource = ConfigurationManager.AppSettings("DatabaseServer")
        builder.Port = CInt(ConfigurationManager.AppSettings("DatabasePort"))
        builder.UserID = ConfigurationManager.AppSettings("DatabaseUser")
        builder.Password = ConfigurationManager.AppSettings("DatabasePassword")
        builder.Database = databasePath
        builder.Charset = "UTF8"
        Return builder.ToString()
    End Function
End Class
