Imports System.Data.Common
Imports System.Globalization
Imports System.Threading

Namespace Languages

    ''' <summary>
    ''' The languages the program translates, kept in the LANGUAGES table of the client database,
    ''' and the languages that the Bing translation service answers for.
    ''' </summary>
    Public Class Language

        ''' <summary>
        ''' Bing language codes by language name; filled by InitializeLanguagesSupportedByBingAsync.
        ''' </summary>
        Private Shared _bingLanguageCodes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Adds the language, or updates the stored row of the language with the same id.
        ''' </summary>
        Public Shared Sub Add(ByVal info As LanguageInfo)
            Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
            Using connection As DbConnection = providerFactory.CreateConnection()
                connection.ConnectionString = DatabaseManager.ConnectionString
                Using command As DbCommand = providerFactory.CreateCommand()
                    command.CommandText = "UPDATE OR INSERT INTO LANGUAGES (ID, LANGUAGENAME, LANGUAGECODE, ISPURCHASED, ISEXPIRED) " &
                                          "VALUES (@Id, @LanguageName, @LanguageCode, @IsPurchased, @IsExpired) MATCHING (ID)"
                    command.Connection = connection
                    AddParameter(command, providerFactory, "@Id", DbType.Int32, info.Id)
                    AddParameter(command, providerFactory, "@LanguageName", DbType.String, info.Name)
                    AddParameter(command, providerFactory, "@LanguageCode", DbType.String, info.Code)
                    AddParameter(command, providerFactory, "@IsPurchased", DbType.Boolean, info.IsPurchased)
                    AddParameter(command, providerFactory, "@IsExpired", DbType.Boolean, info.IsExpired)

                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using
        End Sub

        Public Shared Function RetrieveLanguagesCount() As Integer
            Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
            Using connection As DbConnection = providerFactory.CreateConnection()
                connection.ConnectionString = DatabaseManager.ConnectionString
                Using command As DbCommand = providerFactory.CreateCommand()
                    command.CommandText = "SELECT COUNT(*) FROM LANGUAGES"
                    command.Connection = connection

                    connection.Open()
                    Dim count As Integer = CInt(command.ExecuteScalar())
                    connection.Close()
                    Return count
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Every stored language, by name, in the columns that the callers read: id, name, code,
        ''' purchased, expired, and whether it can be used now (purchased and not expired).
        ''' </summary>
        Public Shared Function RetrieveAllLanguages() As DataTable
            Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
            Using connection As DbConnection = providerFactory.CreateConnection()
                connection.ConnectionString = DatabaseManager.ConnectionString
                Using command As DbCommand = providerFactory.CreateCommand()
                    command.CommandText = String.Format("SELECT ID AS ""{0}"", LANGUAGENAME AS ""{1}"", LANGUAGECODE AS ""{2}"", ISPURCHASED AS ""{3}"", ISEXPIRED AS ""{4}"", " &
                                                        "(ISPURCHASED AND NOT ISEXPIRED) AS ""{5}"", LANGUAGENAME AS ""{6}"" FROM LANGUAGES ORDER BY LANGUAGENAME",
                                                        STR_ID, STR_LANGUAGENAME, STR_LANGUAGECODE, STR_ISPURCHASED, STR_IS_EXPIRED,
                                                        AppText.ImageResources.IsSupportedColumn(), AppText.ImageResources.NameColumn())
                    command.Connection = connection
                    Dim languagesTable As New DataTable()
                    languagesTable.Locale = CultureInfo.InvariantCulture
                    Dim adapter As DbDataAdapter = providerFactory.CreateDataAdapter()
                    adapter.SelectCommand = command
                    adapter.Fill(languagesTable)
                    Return languagesTable
                End Using
            End Using
        End Function

        ''' <summary>
        ''' The name of the stored language with this code; a code that no stored language has is
        ''' returned as it is.
        ''' </summary>
        Public Shared Function GetLanguageNameFromCode(ByVal code As String) As String
            Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
            Using connection As DbConnection = providerFactory.CreateConnection()
                connection.ConnectionString = DatabaseManager.ConnectionString
                Using command As DbCommand = providerFactory.CreateCommand()
                    command.CommandText = "SELECT LANGUAGENAME FROM LANGUAGES WHERE UPPER(LANGUAGECODE) = UPPER(@LanguageCode)"
                    command.Connection = connection
                    AddParameter(command, providerFactory, "@LanguageCode", DbType.String, code)

                    connection.Open()
                    Dim name As Object = command.ExecuteScalar()
                    connection.Close()
                    If IsNothing(name) OrElse IsDBNull(name) Then
                        Return code
                    End If
                    Return CStr(name)
                End Using
            End Using
        End Function

        ''' <summary>
        ''' The stored language with this name (case-insensitive); an empty LanguageInfo when none.
        ''' </summary>
        Public Shared Function GetLanguageInfoFromName(ByVal name As String) As LanguageInfo
            Dim info As New LanguageInfo
            Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
            Using connection As DbConnection = providerFactory.CreateConnection()
                connection.ConnectionString = DatabaseManager.ConnectionString
                Using command As DbCommand = providerFactory.CreateCommand()
                    command.CommandText = "SELECT ID, LANGUAGENAME, LANGUAGECODE, ISPURCHASED, ISEXPIRED FROM LANGUAGES WHERE UPPER(LANGUAGENAME) = UPPER(@LanguageName)"
                    command.Connection = connection
                    AddParameter(command, providerFactory, "@LanguageName", DbType.String, name)

                    connection.Open()
                    Using reader As DbDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            info.Initialize(CInt(reader(0)), CStr(reader(1)), CStr(reader(2)), CBool(reader(3)), CBool(reader(4)))
                        End If
                    End Using
                    connection.Close()
                End Using
            End Using
            Return info
        End Function

        ''' <summary>
        ''' True when a stored language has this name and is purchased and not expired; info
        ''' receives the stored language.
        ''' </summary>
        Public Shared Function IsLanguageSupported(ByVal name As String, ByVal type As LanguageType, Optional ByRef info As LanguageInfo = Nothing) As Boolean
            info = GetLanguageInfoFromName(name)
            Return Not String.IsNullOrEmpty(info.Name) AndAlso info.IsPurchased AndAlso Not info.IsExpired
        End Function

        ''' <summary>
        ''' Bing is preferred for the languages that it serves.
        ''' </summary>
        Public Shared Function IsBingPreferredForLanguage(ByVal name As String) As Boolean
            Return IsLanguageSupportedByBingTranslationService(name)
        End Function

        Public Shared Function IsLanguageSupportedByBingTranslationService(ByVal name As String) As Boolean
            SyncLock _bingLanguageCodes
                Return _bingLanguageCodes.ContainsKey(name)
            End SyncLock
        End Function

        ''' <summary>
        ''' The Bing code of the language with this name; an empty string when Bing has none.
        ''' </summary>
        Public Shared Function GetLanguageCodeForBing(ByVal name As String) As String
            SyncLock _bingLanguageCodes
                If _bingLanguageCodes.ContainsKey(name) Then
                    Return _bingLanguageCodes(name)
                End If
            End SyncLock
            Return String.Empty
        End Function

        ''' <summary>
        ''' The name of the language with this Bing code; an empty string when Bing has none.
        ''' </summary>
        Public Shared Function GetLanguageNameFromBingLangCode(ByVal code As String) As String
            SyncLock _bingLanguageCodes
                For Each entry As KeyValuePair(Of String, String) In _bingLanguageCodes
                    If String.Compare(entry.Value, code, True) = 0 Then
                        Return entry.Key
                    End If
                Next
            End SyncLock
            Return String.Empty
        End Function

        ''' <summary>
        ''' Asks the Bing translation service for its languages on a pool thread, so the start is
        ''' not held up; until the answer is in, no language counts as supported by Bing.
        ''' </summary>
        Public Shared Sub InitializeLanguagesSupportedByBingAsync()
            ThreadPool.QueueUserWorkItem(AddressOf InitializeLanguagesSupportedByBing)
        End Sub

        Private Shared Sub InitializeLanguagesSupportedByBing(ByVal state As Object)
            Try
                Dim translator As New BingTranslationService.SoapService
                Dim codes As String() = translator.GetLanguagesForTranslate(String.Empty)
                Dim names As String() = translator.GetLanguageNames(String.Empty, "en", codes)
                SyncLock _bingLanguageCodes
                    _bingLanguageCodes.Clear()
                    For i As Integer = 0 To codes.Length - 1
                        _bingLanguageCodes(names(i)) = codes(i)
                    Next
                End SyncLock
            Catch ex As Exception
                ' An exception left on a pool thread would end the program.
                Globals.WriteLog("The languages of the Bing translation service could not be read: " & ex.ToString())
            End Try
        End Sub

        Private Shared Sub AddParameter(ByVal command As DbCommand, ByVal providerFactory As DbProviderFactory, ByVal name As String, ByVal type As DbType, ByVal value As Object)
            Dim parameter As DbParameter = providerFactory.CreateParameter()
            parameter.ParameterName = name
            parameter.DbType = type
            parameter.Value = value
            command.Parameters.Add(parameter)
        End Sub
    End Class
End Namespace
