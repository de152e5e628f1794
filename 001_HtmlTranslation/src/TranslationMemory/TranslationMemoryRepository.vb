Imports System.ComponentModel

Namespace TranslationMemory
''' <summary>
''' Every member is Shared, so callers use the class without creating instances. Each database
''' method builds its own connection and command from DatabaseManager's provider factory and
''' connection string, so no two calls share an open connection or a transaction. Procedure and
''' parameter names are resolved at call time through StringEncryption.Decrypt or StringLookup.
''' </summary>
Friend Class TranslationMemoryRepository

    ''' <summary>
    ''' Holds the most recently started worker. WithEvents ties the DoWork and RunWorkerCompleted
    ''' handlers below to whatever instance is assigned here. Assigning a new instance detaches
    ''' those handlers from the previous one and attaches them to the new one.
    ''' </summary>
    Private Shared WithEvents WorkerTranslate As BackgroundWorker

    ''' <summary>
    ''' Runs one stored procedure once for each StringBuilder, in list order, with no surrounding
    ''' transaction. A failure partway through leaves the earlier items already written and
    ''' propagates the exception. An empty list opens and closes the connection without executing
    ''' anything.
    ''' </summary>
    Public Shared Sub SaveTexts(ByVal TranslationMemories As List(Of Text.StringBuilder))
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringEncryption.Decrypt("h85XBXJNqr6P2oaiFo/5gQ==")
                    .Connection = ParentDBConnection
                    ' The connection is opened before the parameter is built. Only the open state
                    ' at ExecuteNonQuery matters, because ExecuteNonQuery needs an open
                    ' connection, while the adapter-based readers below let Fill open it.
                    ParentDBConnection.Open()

                    ' One parameter object is created once and reused. Only its Value changes on
                    ' each pass, so the command always carries exactly one parameter.
                    Dim DBParameterTranslationMemory As Data.Common.DbParameter
                    DBParameterTranslationMemory = ParentDBProviderFactory.CreateParameter()
                    DBParameterTranslationMemory.ParameterName = StringEncryption.Decrypt("DhA8CamtQtjPNOceC8G5wgivSm/bPOIQ")
                    DBParameterTranslationMemory.DbType = System.Data.DbType.String
                    .Parameters.Add(DBParameterTranslationMemory)

                    Dim stTranslationMemory As Text.StringBuilder
                    For i As Integer = 0 To TranslationMemories.Count - 1
                        stTranslationMemory = TranslationMemories(i)
                        ' ToString takes the builder's content at this moment, so changing the
                        ' builder after the loop does not affect what was sent.
                        DBParameterTranslationMemory.Value = stTranslationMemory.ToString()
                        .ExecuteNonQuery()
                    Next
                End With
                ParentDBConnection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns whatever rows the procedure yields for a language pair, as a DataTable that outlives
    ''' the connection and belongs to the caller.
    ''' </summary>
    Public Shared Function LoadTranslationTable(ByVal SourceLanguageId As Integer, ByVal TargetLanguageId As Integer) As DataTable
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringEncryption.Decrypt("OjWNoQgI42c8NecpJsrINBgqMN+y8jrI")
                    .Connection = ParentDBConnection

                    Dim DBParameterSourceLanguageId As Data.Common.DbParameter
                    DBParameterSourceLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceLanguageId.ParameterName = StringEncryption.Decrypt("xk81F994d/HkxJlI+cB9SA==")
                    ' The Integer id is sent as Int64. The widening conversion loses nothing.
                    DBParameterSourceLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterSourceLanguageId.Value = SourceLanguageId
                    .Parameters.Add(DBParameterSourceLanguageId)

                    Dim DBParameterTargetLanguageId As Data.Common.DbParameter
                    DBParameterTargetLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetLanguageId.ParameterName = StringEncryption.Decrypt("HzbLhXLOsb4kMHm+ddvxrQ==")
                    DBParameterTargetLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterTargetLanguageId.Value = TargetLanguageId
                    .Parameters.Add(DBParameterTargetLanguageId)

                    Dim DataTableTranslationMemories As DataTable
                    DataTableTranslationMemories = New DataTable
                    ' The invariant locale makes the table's sorting, filtering and string
                    ' comparisons behave the same whatever the user's culture is.
                    DataTableTranslationMemories.Locale = System.Globalization.CultureInfo.InvariantCulture
                    Dim DBDataAdapterTranslationMemories As Data.Common.DbDataAdapter
                    DBDataAdapterTranslationMemories = ParentDBProviderFactory.CreateDataAdapter()
                    DBDataAdapterTranslationMemories.SelectCommand = ParentDBCommand
                    ' Fill opens the closed connection itself and closes it again, so no explicit
                    ' Open is needed. The filled table stays usable after the Using blocks dispose
                    ' the command and connection.
                    DBDataAdapterTranslationMemories.Fill(DataTableTranslationMemories)

                    Return DataTableTranslationMemories
                End With
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Same retrieval pattern as LoadTranslationTable, but it calls a different procedure that also
    ''' receives the source text and a frequency. How those two narrow the result is decided inside
    ''' the procedure.
    ''' </summary>
    Public Shared Function SearchTranslationTable(ByVal SourceLanguageId As Integer, ByVal TargetLanguageId As Integer, ByVal SourceText As String, ByVal Frequency As Integer) As DataTable
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringEncryption.Decrypt("OjWNoQgI42c8NecpJsrINGJ/YzxL69Ills1ymdsxhuJcpR9Yl4yKXwUgVhz3ZlrO")
                    .Connection = ParentDBConnection

                    Dim DBParameterSourceLanguageId As Data.Common.DbParameter
                    DBParameterSourceLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceLanguageId.ParameterName = StringEncryption.Decrypt("xk81F994d/HkxJlI+cB9SA==")
                    DBParameterSourceLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterSourceLanguageId.Value = SourceLanguageId
                    .Parameters.Add(DBParameterSourceLanguageId)

                    Dim DBParameterTargetLanguageId As Data.Common.DbParameter
                    DBParameterTargetLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetLanguageId.ParameterName = StringEncryption.Decrypt("HzbLhXLOsb4kMHm+ddvxrQ==")
                    DBParameterTargetLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterTargetLanguageId.Value = TargetLanguageId
                    .Parameters.Add(DBParameterTargetLanguageId)

                    Dim DBParameterSourceText As Data.Common.DbParameter
                    DBParameterSourceText = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceText.ParameterName = StringEncryption.Decrypt("Ndqf2s5VVHr89AP0/bNyCA==")
                    DBParameterSourceText.DbType = System.Data.DbType.String
                    DBParameterSourceText.Value = SourceText
                    .Parameters.Add(DBParameterSourceText)

                    Dim DBParameterFrequency As Data.Common.DbParameter
                    DBParameterFrequency = ParentDBProviderFactory.CreateParameter()
                    DBParameterFrequency.ParameterName = StringEncryption.Decrypt("Ht8FA8bloZTp3DrlpD/d+w==")
                    ' Frequency is typed Int32 here, matching SaveTranslationRecord.
                    DBParameterFrequency.DbType = System.Data.DbType.Int32
                    DBParameterFrequency.Value = Frequency
                    .Parameters.Add(DBParameterFrequency)

                    Dim DataTableTranslationMemories As DataTable
                    DataTableTranslationMemories = New DataTable
                    ' The invariant locale is set as in LoadTranslationTable, so callers get
                    ' consistent comparisons on either result table.
                    DataTableTranslationMemories.Locale = System.Globalization.CultureInfo.InvariantCulture
                    Dim DBDataAdapterTranslationMemories As Data.Common.DbDataAdapter
                    DBDataAdapterTranslationMemories = ParentDBProviderFactory.CreateDataAdapter()
                    DBDataAdapterTranslationMemories.SelectCommand = ParentDBCommand
                    DBDataAdapterTranslationMemories.Fill(DataTableTranslationMemories)

                    Return DataTableTranslationMemories
                End With
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Inserts a new entry and returns the identity value that the procedure writes into an output
    ''' parameter.
    ''' </summary>
    Public Shared Function AddTranslationEntry(ByVal SourceLanguageId As Integer, _
                                               ByVal TargetLanguageId As Integer, _
                                               ByVal SourceTextHash As String, _
                                               ByVal SourceText As String) As Int64
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringEncryption.Decrypt("Cdy8hufnoODuV739PoC1O4IlFG22OBB+")
                    .Connection = ParentDBConnection

                    Dim DBParameterSourceLanguageId As Data.Common.DbParameter
                    DBParameterSourceLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceLanguageId.ParameterName = StringEncryption.Decrypt("xk81F994d/HkxJlI+cB9SA==")
                    DBParameterSourceLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterSourceLanguageId.Value = SourceLanguageId
                    .Parameters.Add(DBParameterSourceLanguageId)

                    Dim DBParameterTargetLanguageId As Data.Common.DbParameter
                    DBParameterTargetLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetLanguageId.ParameterName = StringEncryption.Decrypt("HzbLhXLOsb4kMHm+ddvxrQ==")
                    DBParameterTargetLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterTargetLanguageId.Value = TargetLanguageId
                    .Parameters.Add(DBParameterTargetLanguageId)

                    Dim DBParameterSourceTextHash As Data.Common.DbParameter
                    DBParameterSourceTextHash = ParentDBProviderFactory.CreateParameter()
                    ' The hash and text parameters get no DbType, so the provider infers their
                    ' type from the assigned String values.
                    DBParameterSourceTextHash.ParameterName = StringEncryption.Decrypt("RQGRVkctDr2hGS3IQ53tkw==")
                    DBParameterSourceTextHash.Value = SourceTextHash
                    .Parameters.Add(DBParameterSourceTextHash)

                    Dim DBParameterSourceText As Data.Common.DbParameter
                    DBParameterSourceText = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceText.ParameterName = StringEncryption.Decrypt("Ndqf2s5VVHr89AP0/bNyCA==")
                    DBParameterSourceText.Value = SourceText
                    .Parameters.Add(DBParameterSourceText)

                    Dim DBParameterIdentity As Data.Common.DbParameter
                    DBParameterIdentity = ParentDBProviderFactory.CreateParameter()
                    DBParameterIdentity.ParameterName = StringEncryption.Decrypt("t1gMciU+UhZUKKMsTjhqoA==")
                    ' This output parameter's Value is filled in only after ExecuteNonQuery
                    ' returns. Reading it earlier yields no identity.
                    DBParameterIdentity.Direction = System.Data.ParameterDirection.Output
                    .Parameters.Add(DBParameterIdentity)

                    ' All parameters, including the output one, must be attached before execution.
                    ' The connection is opened only now because ExecuteNonQuery needs it open.
                    ParentDBConnection.Open()
                    .ExecuteNonQuery()
                    ParentDBConnection.Close()

                    ' CLng converts the provider's boxed value to Int64. If the procedure leaves
                    ' the output as DBNull, this conversion throws InvalidCastException.
                    Return CLng(DBParameterIdentity.Value)
                End With
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Looks up the stored translation of one text within a language pair and copies the matching
    ''' row into a new TranslationMemoryInfo.
    ''' </summary>
    Public Shared Function FindTranslation(ByVal SourceLanguageId As Integer, ByVal TargetLanguageId As Integer, ByVal SourceText As String) As TranslationMemoryInfo
        ' HTML entities are decoded first, for example "&amp;" becomes "&". The lookup and the
        ' SourceText placed in the result therefore both use the decoded form, not the markup form
        ' the caller passed.
        SourceText = HtmlAgilityPack.HtmlEntity.DeEntitize(SourceText)
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringEncryption.Decrypt("8NbFuVyPx8D7bwZFc5DGBoIlFG22OBB+")
                    .Connection = ParentDBConnection

                    Dim DBParameterSourceLanguageId As Data.Common.DbParameter
                    DBParameterSourceLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceLanguageId.ParameterName = StringEncryption.Decrypt("xk81F994d/HkxJlI+cB9SA==")
                    DBParameterSourceLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterSourceLanguageId.Value = SourceLanguageId
                    .Parameters.Add(DBParameterSourceLanguageId)

                    Dim DBParameterTargetLanguageId As Data.Common.DbParameter
                    DBParameterTargetLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetLanguageId.ParameterName = StringEncryption.Decrypt("HzbLhXLOsb4kMHm+ddvxrQ==")
                    DBParameterTargetLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterTargetLanguageId.Value = TargetLanguageId
                    .Parameters.Add(DBParameterTargetLanguageId)

                    Dim DBParameterSourceText As Data.Common.DbParameter
                    DBParameterSourceText = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceText.ParameterName = StringEncryption.Decrypt("Ndqf2s5VVHr89AP0/bNyCA==")
                    DBParameterSourceText.DbType = System.Data.DbType.String
                    DBParameterSourceText.Value = SourceText
                    .Parameters.Add(DBParameterSourceText)

                    Dim DBDataAdapterTranslationMemoriesData As Data.Common.DbDataAdapter = ParentDBProviderFactory.CreateDataAdapter
                    Dim DataTableTranslationMemoriesData As New DataTable
                    DBDataAdapterTranslationMemoriesData.SelectCommand = ParentDBCommand
                    ' Fill opens and closes the connection itself, as in the other reader methods.
                    DBDataAdapterTranslationMemoriesData.Fill(DataTableTranslationMemoriesData)

                    ' Select with no filter expression returns all rows in table order.
                    Dim DataRows As DataRow() = DataTableTranslationMemoriesData.Select()
                    ' The object is created before the loop, so the method returns an instance
                    ' even when no row matches. In that case none of the row-derived fields are
                    ' assigned and the object keeps whatever TranslationMemoryInfo's constructor
                    ' gives it.
                    Dim objTranslationMemory As New TranslationMemoryInfo

                    ' Each row overwrites every field of the same object. When the procedure
                    ' returns several rows, the last one in table order is what the caller
                    ' receives.
                    For Each oRow As DataRow In DataRows
                        ' CLng, CStr, CDate and CBool throw InvalidCastException on DBNull, so a
                        ' null in any of these columns makes the whole lookup fail.
                        objTranslationMemory.Id = CLng(oRow.Item(StringEncryption.Decrypt("JEz7C1y4X7+dY425+dPIpJkf4wXyv7S8gpC4SKUuZ/M=")))
                        objTranslationMemory.SourceLanguageId = SourceLanguageId
                        objTranslationMemory.TargetLanguageId = TargetLanguageId
                        ' The decoded text is stored here, not the caller's original argument.
                        objTranslationMemory.SourceText = SourceText
                        objTranslationMemory.TargetText = CStr(oRow.Item(StringEncryption.Decrypt("5GNrTuRysOYZX8hwv3mxYQ==")))
                        objTranslationMemory.LastUpdatedDate = CDate(oRow.Item(StringEncryption.Decrypt("lHqSf5QtgZXm8t26mgXpGA==")))
                        objTranslationMemory.NextUpdateDate = CDate(oRow.Item(StringEncryption.Decrypt("QHZzlbcNK73cD0RfUjpfDA==")))
                        objTranslationMemory.Frequency = CInt(oRow.Item(StringEncryption.Decrypt("9OyWOTBOPaojp/YWbuT0Xw==")))
                        objTranslationMemory.AddedOrModifiedByUser = CBool(oRow.Item(StringEncryption.Decrypt("BPN3vxRgsEIHch57RtHpab0xsHtCH/ALk0iiuMMJ3l4=")))
                        objTranslationMemory.LockTranslation = CBool(oRow.Item(StringEncryption.Decrypt("+oRQ9pstIdCCns1A4auGVqO3ZrKF/nq302XAGYJSoJM=")))
                    Next

                    Return objTranslationMemory
                End With
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing for every input; as a DateTime that value is DateTime.MinValue. DoWork
    ''' stores this result as NextUpdateDate when a refreshed translation matches the stored one.
    ''' The day difference computed below does not affect what is returned.
    ''' </summary>
    Public Shared Function ComputeUpdateDate(ByVal NowDate As DateTime, ByVal LastUpdatedDate As DateTime) As DateTime
        Dim DateDifference As TimeSpan
        DateDifference = LastUpdatedDate.Date.Subtract(NowDate.Date)
        Return (Nothing)
    End Function

    ''' <summary>
    ''' Chooses the next refresh date from the length of the previous interval, counted in whole
    ''' calendar days between LastUpdatedDate and NextUpdateDate with times of day dropped. A 45-day
    ''' gap falls in 30..89 and yields midnight of NowDate plus 90 days. A 120-day gap falls in
    ''' 90..179 and yields NowDate plus 180 days.
    ''' </summary>
    Public Shared Function ComputeNextUpdateDate(ByVal NowDate As DateTime, ByVal LastUpdatedDate As DateTime, ByVal NextUpdateDate As DateTime, ByRef NeedTranslationThroughGoogle As Boolean) As DateTime
        Dim DaysDifference As TimeSpan
        DaysDifference = NextUpdateDate.Date.Subtract(LastUpdatedDate.Date)

        ' And evaluates both sides. That is harmless here because both are plain comparisons with
        ' no side effects.
        If DaysDifference.TotalDays >= 30 And DaysDifference.TotalDays < 90 Then
            ' .Date strips the time, so the result is always a midnight value.
            Return NowDate.AddDays(90).Date
        ElseIf DaysDifference.TotalDays >= 90 And DaysDifference.TotalDays < 180 Then
            Return NowDate.AddDays(180).Date
        Else
            ' Gaps under 30 days, of 180 days or more, or negative land here. The ByRef flag is
            ' set and DateTime.MinValue is returned. The flag is only ever set to True, never
            ' cleared, so the caller must start it at False and check it before using the returned
            ' date.
            NeedTranslationThroughGoogle = True
            Return (Nothing)
        End If
    End Function

    ''' <summary>
    ''' Reads the local clock and truncates to the date, so the result is midnight 30 days ahead.
    ''' Two calls on either side of midnight differ by one day.
    ''' </summary>
    Public Shared Function ThirtyDaysFromNow() As DateTime
        Dim DateNow As DateTime = Now
        Return DateNow.AddDays(30).Date
    End Function

    ''' <summary>
    ''' The same arithmetic applied to a supplied date. A value of 14:30 on some day gives midnight
    ''' of the day 30 days later.
    ''' </summary>
    Public Shared Function AddThirtyDays(ByVal DateNow As DateTime) As DateTime
        Return DateNow.AddDays(30).Date
    End Function

    ''' <summary>
    ''' Writes a complete record through a stored procedure, with one parameter for each argument.
    ''' The language ids arrive as Int64 here, unlike the Integer ids of the lookup methods. No lock
    ''' flag is sent.
    ''' </summary>
    Public Shared Sub SaveTranslationRecord(ByVal SourceLanguageId As Int64, _
                                            ByVal TargetLanguageId As Int64, _
                                            ByVal SourceText As String, _
                                            ByVal TargetText As String, _
                                            ByVal Frequency As Integer, _
                                            ByVal LastUpdatedDate As Date, _
                                            ByVal NextUpdateDate As Date, _
                                            ByVal AddedOrModifiedByUser As Boolean)
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringEncryption.Decrypt("nab04J5gke8SPASzKPmK7IlFG22OBB+")
                    .Connection = ParentDBConnection

                    Dim DBParameterSourceLanguageId As Data.Common.DbParameter
                    DBParameterSourceLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceLanguageId.ParameterName = StringEncryption.Decrypt("xk81F994d/HkxJlI+cB9SA==")
                    DBParameterSourceLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterSourceLanguageId.Value = SourceLanguageId
                    .Parameters.Add(DBParameterSourceLanguageId)

                    Dim DBParameterTargetLanguageId As Data.Common.DbParameter
                    DBParameterTargetLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetLanguageId.ParameterName = StringEncryption.Decrypt("HzbLhXLOsb4kMHm+ddvxrQ==")
                    DBParameterTargetLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterTargetLanguageId.Value = TargetLanguageId
                    .Parameters.Add(DBParameterTargetLanguageId)

                    Dim DBParameterSourceText As Data.Common.DbParameter
                    DBParameterSourceText = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceText.ParameterName = StringEncryption.Decrypt("Ndqf2s5VVHr89AP0/bNyCA==")
                    DBParameterSourceText.DbType = System.Data.DbType.String
                    DBParameterSourceText.Value = SourceText
                    .Parameters.Add(DBParameterSourceText)

                    Dim DBParameterTargetText As Data.Common.DbParameter
                    DBParameterTargetText = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetText.ParameterName = StringEncryption.Decrypt("rWe8krlsriIPh8LkLHuGb4IlFG22OBB+")
                    DBParameterTargetText.DbType = System.Data.DbType.String
                    DBParameterTargetText.Value = TargetText
                    .Parameters.Add(DBParameterTargetText)

                    Dim DBParameterLastUpdatedDate As Data.Common.DbParameter
                    DBParameterLastUpdatedDate = ParentDBProviderFactory.CreateParameter()
                    DBParameterLastUpdatedDate.ParameterName = StringEncryption.Decrypt("lHqSf5QtgZXm8t26mgXpGA==")
                    DBParameterLastUpdatedDate.DbType = System.Data.DbType.DateTime
                    DBParameterLastUpdatedDate.Value = LastUpdatedDate
                    .Parameters.Add(DBParameterLastUpdatedDate)

                    Dim DBParameterNextUpdateDate As Data.Common.DbParameter
                    DBParameterNextUpdateDate = ParentDBProviderFactory.CreateParameter()
                    DBParameterNextUpdateDate.ParameterName = StringEncryption.Decrypt("QHZzlbcNK73cD0RfUjpfDA==")
                    DBParameterNextUpdateDate.DbType = System.Data.DbType.DateTime
                    DBParameterNextUpdateDate.Value = NextUpdateDate
                    .Parameters.Add(DBParameterNextUpdateDate)

                    Dim DBParameterFrequency As Data.Common.DbParameter
                    DBParameterFrequency = ParentDBProviderFactory.CreateParameter()
                    DBParameterFrequency.ParameterName = StringEncryption.Decrypt("Ht8FA8bloZTp3DrlpD/d+w==")
                    DBParameterFrequency.DbType = System.Data.DbType.Int32
                    DBParameterFrequency.Value = Frequency
                    .Parameters.Add(DBParameterFrequency)

                    Dim DBParameterAddedOrModifiedByUser As Data.Common.DbParameter
                    DBParameterAddedOrModifiedByUser = ParentDBProviderFactory.CreateParameter()
                    DBParameterAddedOrModifiedByUser.ParameterName = StringEncryption.Decrypt("8W6wa5z1uL5oPPDBpV8NhXPGKJhqt42LusPTRmEoZEK/lGU4m/ZHHP50/7RBMjoO")
                    DBParameterAddedOrModifiedByUser.DbType = System.Data.DbType.Boolean
                    DBParameterAddedOrModifiedByUser.Value = AddedOrModifiedByUser
                    .Parameters.Add(DBParameterAddedOrModifiedByUser)

                    ' The connection is opened only after every parameter is attached.
                    ' ExecuteNonQuery requires an open connection, unlike the adapter Fill calls.
                    ParentDBConnection.Open()
                    .ExecuteNonQuery()
                    ParentDBConnection.Close()
                End With
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sends every field of the info object, including LockTranslation. It identifies the row by
    ''' language ids and source text rather than by Id. The procedure name comes from the string
    ''' resource table instead of StringEncryption.
    ''' </summary>
    Public Shared Sub UpdateTranslation(ByVal objTranslationMemoryInfo As TranslationMemoryInfo)
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringResources.StringLookup.GetString(6504)
                    .Connection = ParentDBConnection

                    Dim DBParameterSourceLanguageId As Data.Common.DbParameter
                    DBParameterSourceLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceLanguageId.ParameterName = StringEncryption.Decrypt("xk81F994d/HkxJlI+cB9SA==")
                    DBParameterSourceLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterSourceLanguageId.Value = objTranslationMemoryInfo.SourceLanguageId
                    .Parameters.Add(DBParameterSourceLanguageId)

                    Dim DBParameterTargetLanguageId As Data.Common.DbParameter
                    DBParameterTargetLanguageId = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetLanguageId.ParameterName = StringEncryption.Decrypt("HzbLhXLOsb4kMHm+ddvxrQ==")
                    DBParameterTargetLanguageId.DbType = System.Data.DbType.Int64
                    DBParameterTargetLanguageId.Value = objTranslationMemoryInfo.TargetLanguageId
                    .Parameters.Add(DBParameterTargetLanguageId)

                    Dim DBParameterSourceText As Data.Common.DbParameter
                    DBParameterSourceText = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceText.ParameterName = StringEncryption.Decrypt("Ndqf2s5VVHr89AP0/bNyCA==")
                    DBParameterSourceText.DbType = System.Data.DbType.String
                    DBParameterSourceText.Value = objTranslationMemoryInfo.SourceText
                    .Parameters.Add(DBParameterSourceText)

                    Dim DBParameterTargetText As Data.Common.DbParameter
                    DBParameterTargetText = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetText.ParameterName = StringEncryption.Decrypt("rWe8krlsriIPh8LkLHuGb4IlFG22OBB+")
                    DBParameterTargetText.DbType = System.Data.DbType.String
                    DBParameterTargetText.Value = objTranslationMemoryInfo.TargetText
                    .Parameters.Add(DBParameterTargetText)

                    Dim DBParameterLastUpdatedDate As Data.Common.DbParameter
                    DBParameterLastUpdatedDate = ParentDBProviderFactory.CreateParameter()
                    DBParameterLastUpdatedDate.ParameterName = StringEncryption.Decrypt("lHqSf5QtgZXm8t26mgXpGA==")
                    DBParameterLastUpdatedDate.DbType = System.Data.DbType.DateTime
                    DBParameterLastUpdatedDate.Value = objTranslationMemoryInfo.LastUpdatedDate
                    .Parameters.Add(DBParameterLastUpdatedDate)

                    Dim DBParameterNextUpdateDate As Data.Common.DbParameter
                    DBParameterNextUpdateDate = ParentDBProviderFactory.CreateParameter()
                    DBParameterNextUpdateDate.ParameterName = StringEncryption.Decrypt("QHZzlbcNK73cD0RfUjpfDA==")
                    DBParameterNextUpdateDate.DbType = System.Data.DbType.DateTime
                    DBParameterNextUpdateDate.Value = objTranslationMemoryInfo.NextUpdateDate
                    .Parameters.Add(DBParameterNextUpdateDate)

                    Dim DBParameterFrequency As Data.Common.DbParameter
                    DBParameterFrequency = ParentDBProviderFactory.CreateParameter()
                    DBParameterFrequency.ParameterName = StringEncryption.Decrypt("Ht8FA8bloZTp3DrlpD/d+w==")
                    DBParameterFrequency.DbType = System.Data.DbType.Int32
                    DBParameterFrequency.Value = objTranslationMemoryInfo.Frequency
                    .Parameters.Add(DBParameterFrequency)

                    Dim DBParameterAddedOrModifiedByUser As Data.Common.DbParameter
                    DBParameterAddedOrModifiedByUser = ParentDBProviderFactory.CreateParameter()
                    DBParameterAddedOrModifiedByUser.ParameterName = StringEncryption.Decrypt("8W6wa5z1uL5oPPDBpV8NhXPGKJhqt42LusPTRmEoZEK/lGU4m/ZHHP50/7RBMjoO")
                    DBParameterAddedOrModifiedByUser.DbType = System.Data.DbType.Boolean
                    DBParameterAddedOrModifiedByUser.Value = objTranslationMemoryInfo.AddedOrModifiedByUser
                    .Parameters.Add(DBParameterAddedOrModifiedByUser)

                    Dim DBParameterLockTranslation As Data.Common.DbParameter
                    DBParameterLockTranslation = ParentDBProviderFactory.CreateParameter()
                    DBParameterLockTranslation.ParameterName = StringEncryption.Decrypt("78nPb5lx7ya32OLInATDLnR8kxYiSuDT")
                    DBParameterLockTranslation.DbType = System.Data.DbType.Boolean
                    DBParameterLockTranslation.Value = objTranslationMemoryInfo.LockTranslation
                    .Parameters.Add(DBParameterLockTranslation)

                    ' A failure in Open or ExecuteNonQuery propagates to the caller. The Using
                    ' blocks still dispose the command and connection.
                    ParentDBConnection.Open()
                    .ExecuteNonQuery()
                    ParentDBConnection.Close()
                End With
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Updates the source text, target text and user flag of one entry identified by Id. Dates,
    ''' frequency and the lock flag are not sent, so they keep their stored values as far as these
    ''' parameters go.
    ''' </summary>
    Public Shared Sub UpdateEntryFlags(ByVal Id As Int64, ByVal SourceText As String, ByVal TargetText As String, ByVal AddedOrModifiedByUser As Boolean)
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringEncryption.Decrypt("WDKc0HfbK8wgvWloSiMu+oIlFG22OBB+")
                    .Connection = ParentDBConnection

                    Dim DBParameterId As Data.Common.DbParameter
                    DBParameterId = ParentDBProviderFactory.CreateParameter()
                    DBParameterId.ParameterName = StringEncryption.Decrypt("JEz7C1y4X7+dY425+dPIpJkf4wXyv7S8gpC4SKUuZ/M=")
                    DBParameterId.DbType = System.Data.DbType.Int64
                    DBParameterId.Value = Id
                    .Parameters.Add(DBParameterId)

                    Dim DBParameterSourceText As Data.Common.DbParameter
                    DBParameterSourceText = ParentDBProviderFactory.CreateParameter()
                    DBParameterSourceText.ParameterName = StringEncryption.Decrypt("Ndqf2s5VVHr89AP0/bNyCA==")
                    DBParameterSourceText.DbType = System.Data.DbType.String
                    DBParameterSourceText.Value = SourceText
                    .Parameters.Add(DBParameterSourceText)

                    Dim DBParameterTargetText As Data.Common.DbParameter
                    DBParameterTargetText = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetText.ParameterName = StringEncryption.Decrypt("5GNrTuRysOYZX8hwv3mxYQ==")
                    DBParameterTargetText.DbType = System.Data.DbType.String
                    DBParameterTargetText.Value = TargetText
                    .Parameters.Add(DBParameterTargetText)

                    Dim DBParameterAddedOrModifiedByUser As Data.Common.DbParameter
                    DBParameterAddedOrModifiedByUser = ParentDBProviderFactory.CreateParameter()
                    DBParameterAddedOrModifiedByUser.ParameterName = StringEncryption.Decrypt("8W6wa5z1uL5oPPDBpV8NhXPGKJhqt42LusPTRmEoZEK/lGU4m/ZHHP50/7RBMjoO")
                    DBParameterAddedOrModifiedByUser.DbType = System.Data.DbType.Boolean
                    DBParameterAddedOrModifiedByUser.Value = AddedOrModifiedByUser
                    .Parameters.Add(DBParameterAddedOrModifiedByUser)

                    ParentDBConnection.Open()
                    .ExecuteNonQuery()
                    ParentDBConnection.Close()
                End With
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Persists the outcome of a refresh for one entry, identified by Id: the target text, both
    ''' dates, the frequency and the user flag. Source text and LockTranslation are not sent. DoWork
    ''' calls it on the worker thread.
    ''' </summary>
    Public Shared Sub UpdateTranslationText(ByVal objTranslationMemoryInfo As TranslationMemoryInfo)
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringEncryption.Decrypt("HM4Lpo2JQefZSyrnNBVT7G/7t0Wuu8uv")
                    .Connection = ParentDBConnection

                    Dim DBParameterId As Data.Common.DbParameter
                    DBParameterId = ParentDBProviderFactory.CreateParameter()
                    DBParameterId.ParameterName = StringEncryption.Decrypt("JEz7C1y4X7+dY425+dPIpJkf4wXyv7S8gpC4SKUuZ/M=")
                    DBParameterId.DbType = System.Data.DbType.Int64
                    DBParameterId.Value = objTranslationMemoryInfo.Id
                    .Parameters.Add(DBParameterId)

                    Dim DBParameterTargetText As Data.Common.DbParameter
                    DBParameterTargetText = ParentDBProviderFactory.CreateParameter()
                    DBParameterTargetText.ParameterName = StringEncryption.Decrypt("rWe8krlsriIPh8LkLHuGb4IlFG22OBB+")
                    DBParameterTargetText.DbType = System.Data.DbType.String
                    DBParameterTargetText.Value = objTranslationMemoryInfo.TargetText
                    .Parameters.Add(DBParameterTargetText)

                    Dim DBParameterLastUpdatedDate As Data.Common.DbParameter
                    DBParameterLastUpdatedDate = ParentDBProviderFactory.CreateParameter()
                    DBParameterLastUpdatedDate.ParameterName = StringEncryption.Decrypt("lHqSf5QtgZXm8t26mgXpGA==")
                    DBParameterLastUpdatedDate.DbType = System.Data.DbType.DateTime
                    DBParameterLastUpdatedDate.Value = objTranslationMemoryInfo.LastUpdatedDate
                    .Parameters.Add(DBParameterLastUpdatedDate)

                    Dim DBParameterNextUpdateDate As Data.Common.DbParameter
                    DBParameterNextUpdateDate = ParentDBProviderFactory.CreateParameter()
                    DBParameterNextUpdateDate.ParameterName = StringEncryption.Decrypt("QHZzlbcNK73cD0RfUjpfDA==")
                    DBParameterNextUpdateDate.DbType = System.Data.DbType.DateTime
                    DBParameterNextUpdateDate.Value = objTranslationMemoryInfo.NextUpdateDate
                    .Parameters.Add(DBParameterNextUpdateDate)

                    Dim DBParameterFrequency As Data.Common.DbParameter
                    DBParameterFrequency = ParentDBProviderFactory.CreateParameter()
                    DBParameterFrequency.ParameterName = StringEncryption.Decrypt("Ht8FA8bloZTp3DrlpD/d+w==")
                    DBParameterFrequency.DbType = System.Data.DbType.Int64
                    DBParameterFrequency.Value = objTranslationMemoryInfo.Frequency
                    .Parameters.Add(DBParameterFrequency)

                    Dim DBParameterAddedOrModifiedByUser As Data.Common.DbParameter
                    DBParameterAddedOrModifiedByUser = ParentDBProviderFactory.CreateParameter()
                    DBParameterAddedOrModifiedByUser.ParameterName = StringEncryption.Decrypt("8W6wa5z1uL5oPPDBpV8NhXPGKJhqt42LusPTRmEoZEK/lGU4m/ZHHP50/7RBMjoO")
                    DBParameterAddedOrModifiedByUser.DbType = System.Data.DbType.Boolean
                    DBParameterAddedOrModifiedByUser.Value = objTranslationMemoryInfo.AddedOrModifiedByUser
                    .Parameters.Add(DBParameterAddedOrModifiedByUser)

                    ParentDBConnection.Open()
                    .ExecuteNonQuery()
                    ParentDBConnection.Close()
                End With
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Compares date parts only, so any time on the due day counts. Both 08:00 and 23:59 on the
    ''' NextUpdateDate day return True, and so does any later day.
    ''' </summary>
    Public Shared Function IsOnOrAfter(ByVal NowDate As DateTime, _
                                       ByVal NextUpdateDate As DateTime) As Boolean
        If NowDate.Date >= NextUpdateDate.Date Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Starts a background refresh only when the entry is due, then returns at once. The entry's
    ''' fields and its database row change later, on the worker thread.
    ''' </summary>
    Public Shared Sub RefreshIfDue(ByVal NowDate As DateTime, ByVal objTranslationMemoryInfo As TranslationMemoryInfo)
        If IsOnOrAfter(NowDate, objTranslationMemoryInfo.NextUpdateDate) = False Then
            Exit Sub
        End If
        ' Not awaited. Callers see no result or error from the refresh here; errors reach only the
        ' log through the completion handler.
        RequestGoogleTranslationForTranslationMemory(objTranslationMemoryInfo)
    End Sub

    ''' <summary>
    ''' Each call creates a fresh worker and replaces the shared field, so the Handles methods
    ''' follow only the newest worker. An earlier worker that is still running keeps executing its
    ''' DoWork, but its completion is no longer handled by the method below.
    ''' </summary>
    Private Shared Sub RequestGoogleTranslationForTranslationMemory(ByVal tmInfo As TranslationMemoryInfo)
        WorkerTranslate = New BackgroundWorker
        WorkerTranslate.WorkerReportsProgress = True
        WorkerTranslate.WorkerSupportsCancellation = True
        ' The same info object the caller holds is handed to the worker and modified there. Its
        ' fields should not be relied on while the worker runs.
        WorkerTranslate.RunWorkerAsync(tmInfo)
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, not the thread that called RefreshIfDue.
    ''' </summary>
    Private Shared Sub WorkerTranslate_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles WorkerTranslate.DoWork
        ' Copies the application's culture to this thread so that resource lookups made here use
        ' the same language as the UI thread.
        Threading.Thread.CurrentThread.CurrentUICulture = Globals._currentCultureInfo
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        ' A cancellation request is honoured before the network call and again after the save,
        ' never in between.
        If worker.CancellationPending Then
            e.Cancel = True
        Else
            Dim objTranslationMemoryInfo As TranslationMemoryInfo = DirectCast(e.Argument, TranslationMemoryInfo)
            Dim translated As String = ""
            Dim translator As New WebReference.Translator

            ' A proxy is used only when the settings select proxy mode and supply a non-empty
            ' address. Credentials are added only when proxy logon is enabled.
            If Globals.objGeneralSettings.CurrentConnectionType = ConnectionType.Proxy AndAlso Globals.objGeneralSettings.CurrentProxySettings.IPAddress <> String.Empty Then
                translator.Proxy = New System.Net.WebProxy(Globals.objGeneralSettings.CurrentProxySettings.IPAddress, Globals.objGeneralSettings.CurrentProxySettings.Port)
                If Globals.objGeneralSettings.CurrentProxySettings.LogOnToProxy Then
                    Dim objNetCredentials As New Net.NetworkCredential(Globals.objGeneralSettings.CurrentProxySettings.UserName, Globals.objGeneralSettings.CurrentProxySettings.Password)
                    translator.Proxy.Credentials = objNetCredentials
                End If
            End If

            ' For a numeric id, comparing with Nothing is comparing with 0. An entry whose source
            ' or target language id is 0 therefore makes no request and is left unchanged.
            If Not IsNothing(objTranslationMemoryInfo) And objTranslationMemoryInfo.SourceLanguageId <> Nothing And objTranslationMemoryInfo.TargetLanguageId <> Nothing Then
                Try
                    ' Any exception from the service is logged and swallowed. translated stays
                    ' empty, so the entry is not modified.
                    translated = translator.Translate(objTranslationMemoryInfo.SourceText, objTranslationMemoryInfo.SourceLanguageId, objTranslationMemoryInfo.TargetLanguageId, StringEncryption.Decrypt("9bLHHm5qNCBl8BIjxZ9U+A=="))
                Catch ex As Exception
                    Globals.WriteLog("Error while getting translation" & ex.ToString())
                End Try
            End If

            ' An empty result, whether from a failure or an empty reply, skips both the date
            ' changes and the database write.
            If translated <> "" Then
                ' String.Compare without options is culture-aware and case-sensitive. Only a match
                ' keeps the stored text; a difference in letter case counts as a new translation.
                If String.Compare(objTranslationMemoryInfo.TargetText, translated) = 0 Then
                    ' Unchanged text: NextUpdateDate is replaced with whatever ComputeUpdateDate
                    ' returns when fed the entry's current last and next dates.
                    objTranslationMemoryInfo.NextUpdateDate = TranslationMemoryRepository.ComputeUpdateDate(objTranslationMemoryInfo.LastUpdatedDate, objTranslationMemoryInfo.NextUpdateDate)
                Else
                    objTranslationMemoryInfo.TargetText = translated
                    ' Changed text: the new translation is kept and the next check is set to
                    ' midnight 30 days from today.
                    objTranslationMemoryInfo.NextUpdateDate = TranslationMemoryRepository.ThirtyDaysFromNow()
                End If
                ' Set in both branches, and only after NextUpdateDate has been computed from the
                ' old LastUpdatedDate. Reversing the order would feed today's date into that
                ' computation.
                objTranslationMemoryInfo.LastUpdatedDate = Now.Date
                ' Database errors here are not caught. They end DoWork and arrive as e.Error in
                ' the completion handler.
                TranslationMemoryRepository.UpdateTranslationText(objTranslationMemoryInfo)
            End If

            If worker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Receives any exception DoWork let escape, mainly from the database write, and logs it.
    ''' Translation service errors never reach here because DoWork catches them itself.
    ''' </summary>
    Private Shared Sub WorkerTranslate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles WorkerTranslate.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            Globals.WriteLog("Error while getting translation" & e.Error.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Deletes one entry by Id through a stored procedure whose name and parameter name both come
    ''' from the string resource table.
    ''' </summary>
    Public Shared Sub DeleteTranslation(ByVal Id As Int64)
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = StringResources.StringLookup.GetString(6956)
                    .Connection = ParentDBConnection

                    Dim DBParameterId As Data.Common.DbParameter
                    DBParameterId = ParentDBProviderFactory.CreateParameter()
                    DBParameterId.ParameterName = StringResources.StringLookup.GetString(7004)
                    DBParameterId.DbType = System.Data.DbType.Int64
                    DBParameterId.Value = Id
                    .Parameters.Add(DBParameterId)

                    ParentDBConnection.Open()
                    .ExecuteNonQuery()
                    ParentDBConnection.Close()
                End With
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs two text commands built from resource format strings, with the source text substituted
    ''' in. The first is a query; only if it returns at least one row is the second, non-query
    ''' command executed.
    ''' </summary>
    Public Shared Sub PurgeByText(ByVal SourceText As String)
        ' Each apostrophe is doubled before substitution, so "don't" becomes "don''t", which is
        ' how a quote is written inside a single-quoted SQL literal.
        Dim EscapedSourceText As String = Replace(SourceText, "'", "''")
        Dim ParentDBProviderFactory As Data.Common.DbProviderFactory = DatabaseManager.DBProviderFactory
        Using ParentDBConnection As Data.Common.DbConnection = ParentDBProviderFactory.CreateConnection()
            ParentDBConnection.ConnectionString = DatabaseManager.ConnectionString
            Using ParentDBCommand As Data.Common.DbCommand = ParentDBProviderFactory.CreateCommand()
                With ParentDBCommand
                    .CommandType = Data.CommandType.Text
                    ' The escaped text replaces the {0} placeholder of the resource string. That
                    ' text becomes part of the command itself rather than a parameter.
                    .CommandText = String.Format(StringResources.StringLookup.GetString(7028), EscapedSourceText)
                    .Connection = ParentDBConnection

                    Dim DataTableTranslationMemories As New DataTable
                    DataTableTranslationMemories.Locale = System.Globalization.CultureInfo.InvariantCulture
                    Dim DBDataAdapterTranslationMemories As Data.Common.DbDataAdapter
                    DBDataAdapterTranslationMemories = ParentDBProviderFactory.CreateDataAdapter()
                    DBDataAdapterTranslationMemories.SelectCommand = ParentDBCommand
                    DBDataAdapterTranslationMemories.Fill(DataTableTranslationMemories)

                    ' With no matching rows the method ends before any explicit Open. Fill already
                    ' opened and closed the connection on its own.
                    If DataTableTranslationMemories.Rows.Count = 0 Then
                        Exit Sub
                    End If

                    ' The same command object is reused with new text and still carries no
                    ' parameters. The connection is opened here because ExecuteNonQuery, unlike
                    ' Fill, does not open it.
                    .CommandText = String.Format(StringResources.StringLookup.GetString(7196), EscapedSourceText)
                    ParentDBConnection.Open()
                    .ExecuteNonQuery()
                    ParentDBConnection.Close()
                End With
            End Using
        End Using
    End Sub
End Class
End Namespace
