' Holds the data types and helpers around a translation profile. Profile is saved to and loaded
' from an XML file with XmlSerializer, and loading fills in a missing status-bar status from each
' entry's older status field. SaveSummary opens the C_NOTEPAD program and pushes a log into its
' edit window through Win32 messages. Token formats tags through the P_INVISIBLE_TOKEN template.
' TranslationHistory runs stored procedures through the provider factory and connection string
' from DatabaseManager, opening a new connection for each call.
Imports System.Collections.Generic
Imports System.IO
Imports System
Imports System.Xml.Serialization
Imports System.Globalization
Imports System.Xml
Imports System.Text
Imports System.Data.Common

Public Structure Profile
    ''' <summary>
    ''' A VB structure cannot declare its own parameterless constructor, so this overload is what
    ''' allocates the lists and the settings. Name and both language infos keep their default
    ''' values.
    ''' </summary>
    Public Sub New(ByVal value As String)
        _ProfileFileInfoList = New List(Of ProfileFileInfo)()
        ' The call goes through the backing field, so the stored value is initialized in place
        ' rather than a copy returned by the property getter.
        _ProfileFileSettings.Initialize()
        _WordList = New List(Of Token)
        _TagList = New List(Of Token)
        _DestinationFolderPath = ""
    End Sub

    Public Property Name As String
    Public Property ProfileFileInfoList As List(Of ProfileFileInfo)
    Public Property ProfileFileSettings As FileSettings
    Public Property WordList As List(Of Token)
    Public Property TagList As List(Of Token)
    Public Property SourceLanguageInfo As Languages.LanguageInfo
    Public Property TargetLanguageInfo As Languages.LanguageInfo
    Public Property DestinationFolderPath As String

    Public Sub ResetFilters(enable As Boolean)
        _ProfileFileSettings.ResetFilters(enable)
    End Sub

    ''' <summary>
    ''' profileName is the path of the XML file. Any exception returns Nothing, which for a
    ''' structure is a default Profile whose lists and Name are Nothing, not a null reference, so
    ''' callers must check a field such as ProfileFileInfoList.
    ''' </summary>
    Public Shared Function ReadFromXml(ByVal profileName As String) As Profile
        Dim streamReader As StreamReader = Nothing
        Dim serializer As XmlSerializer
        Try
            serializer = New XmlSerializer(GetType(Profile))
            streamReader = New StreamReader(profileName)
            Dim profileData = CType(serializer.Deserialize(streamReader), Profile)
            'Backward compatibility support
            For i = 0 To profileData.ProfileFileInfoList.Count - 1
                Dim fileData = profileData.ProfileFileInfoList(i)
                ' StatusBarStatus is derived from Status only when it is still None. Example:
                ' Status Failed maps through GetStatus to Pending, and Status is then rewritten to
                ' TranslationStatus.Pending as well.
                If fileData.StatusBarStatus = Globals.Status.None Then
                    fileData.StatusBarStatus = GetStatus(fileData.Status)
                    If fileData.StatusBarStatus = Globals.Status.Pending Then
                        fileData.Status = TranslationStatus.Pending
                    End If
                    ' The edited copy is stored back at index i, because fileData was read out of
                    ' the list into a local variable.
                    profileData.ProfileFileInfoList(i) = fileData
                End If
            Next
            Return profileData
        Catch ex As Exception
            If Not IsNothing(streamReader) Then
                streamReader.Close()
            End If
            Return Nothing
        Finally
            If Not IsNothing(streamReader) Then
                streamReader.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Name is used as the output path and StreamWriter overwrites an existing file. A profile
    ''' saved this way reloads through ReadFromXml only when Name holds its file path.
    ''' </summary>
    Public Sub WriteToXML()
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(Profile))
        Using streamWriter As New StreamWriter(Me.Name)
            serializer.Serialize(streamWriter, Me)
        End Using
    End Sub
    ''' <summary>
    ''' Several distinct statuses collapse into Pending. A value not listed falls out of the Select
    ''' and returns the default of Globals.Status.
    ''' </summary>
    Private Shared Function GetStatus(status As TranslationStatus) As Globals.Status
        Select Case status
            Case TranslationStatus.Aborted
                Return Globals.Status.Aborted
            Case TranslationStatus.Completed
                Return Globals.Status.Completed
            Case TranslationStatus.LanguageNotSupported
                Return Globals.Status.LanguageNotSupported
            Case TranslationStatus.LanguageUnknown
                Return Globals.Status.LanguageUnknown
            Case TranslationStatus.LimitExceed
                Return Globals.Status.LimitExceeded
            Case TranslationStatus.NoTextToTranslate
                Return Globals.Status.NoTextToTranslate
            Case TranslationStatus.PartialCompletion
                Return Globals.Status.PartialCompletion
            Case TranslationStatus.Pending, TranslationStatus.Translating
                Return Globals.Status.Pending
            Case TranslationStatus.Failed, TranslationStatus.RetryPending, TranslationStatus.Skipped, TranslationStatus.None
                Return Globals.Status.Pending
        End Select
    End Function
End Structure


''' <summary>
''' Hands a log to a separate editor window instead of writing a file itself.
''' </summary>
Public Class SaveSummary
    ''' <summary>
    ''' One overload passes text through a StringBuilder for WM_SETTEXT, and the other passes plain
    ''' integers for flag messages such as EM_SETMODIFY.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "User32.dll" (ByVal hwnd As IntPtr, ByVal wMsg As Int32, ByVal wparam As Int32, ByVal lparam As Text.StringBuilder) As IntPtr
    Public Declare Auto Function SendMessage Lib "User32.dll" (ByVal parentHandle As IntPtr, ByVal wMsg As Int32, ByVal wparam As Int32, ByVal lparam As Int32) As IntPtr
    Public Declare Auto Function FindWindowEx Lib "User32.dll" (ByVal parentHandle As IntPtr, ByVal childAfter As IntPtr, _
                                ByVal lclassName As String, ByVal windowTitle As String) As IntPtr
    Public Shared Sub SaveInfo(log As StringBuilder)
        Dim myProcess As New Process()
        With myProcess
            .StartInfo.FileName = C_NOTEPAD
            .StartInfo.WindowStyle = ProcessWindowStyle.Normal
            .Start()
            ' MainWindowHandle is only usable once the process has created its window and is
            ' waiting for input, so the lookup below must come after this wait.
            .WaitForInputIdle()
        End With
        Const WM_SETTEXT As Integer = &HC
        Const EM_SETMODIFY As Integer = &HB9
        Dim editWindowHandle As IntPtr = Nothing
        ' Passing IntPtr.Zero as childAfter and Nothing as the title returns the first child
        ' window whose class is C_EDIT.
        editWindowHandle = FindWindowEx(myProcess.MainWindowHandle, IntPtr.Zero, C_EDIT, Nothing)
        If editWindowHandle <> IntPtr.Zero Then
            SendMessage(editWindowHandle, WM_SETTEXT, log.ToString().Length, log)
        End If
        ' A wParam of 1 sets the edit control's modified flag, so the inserted log counts as
        ' unsaved text rather than as an untouched document.
        Dim tStatus As IntPtr = SendMessage(editWindowHandle, EM_SETMODIFY, 1, 0)
        Console.WriteLine(tStatus)
    End Sub
End Class
''' <summary>
''' Static helpers convert between raw tags such as "&lt;b&gt;" and their token forms. The
''' properties describe one word or tag entry of a profile.
''' </summary>
Public Structure Token

    ''' <summary>
    ''' All leading '&lt;' and trailing '&gt;' characters are stripped but whitespace is kept, so
    ''' "&lt;b&gt;" and "&lt;&lt;b&gt;&gt;" both give "b".
    ''' </summary>
    Public Shared Function GetOriginalTag(tag As String) As String
        Return tag.TrimStart(New [Char]() {"<"c}).TrimEnd(New [Char]() {">"c})
    End Function
    ''' <summary>
    ''' Angle brackets are trimmed before whitespace, so "&lt; b &gt;" becomes "b", while "
    ''' &lt;b&gt;" keeps its '&lt;' and becomes "&lt;b" because the leading spaces block TrimStart.
    ''' </summary>
    Public Shared Function GetFormattedTag(originalTag As String) As String
        Dim tagName As String = originalTag.TrimStart(New Char() {"<"c}).TrimEnd(New Char() {">"c})
        Return String.Format(P_INVISIBLE_TOKEN, T_TAG_PREFIX, tagName.Trim(), T_TAG_SUFFIX)
    End Function
    Public Shared Function GetDisplayValueForTag(originalTag As String) As String
        Dim tagName As String = originalTag.TrimStart(New Char() {"<"c}).TrimEnd(New Char() {">"c}).Trim()
        ' The same three-slot template is used here, filled with an opening tag form, a resource
        ' message and a closing tag form built with T_CLOSE_TAG_PREFIX.
        Return String.Format(P_INVISIBLE_TOKEN, (T_TAG_PREFIX & tagName & T_TAG_SUFFIX), AppResources.Strings2.Message279(), (T_CLOSE_TAG_PREFIX & tagName & T_TAG_SUFFIX))
    End Function
    ''' <summary>
    ''' String conversions, such as items shown in a list, use DisplayValue, which is Nothing until
    ''' it is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _DisplayValue
    End Function

    Public Property ID As Integer
    Public Property State As TokenState
    Public Property Value As String
    Public Property Index As Integer
    Public Property IsDefault As Boolean

    Public Property DisplayValue As String

End Structure
Public Structure HistoryEntry

    Public Property Id As Long
    Public Property SourcePath As String
    Public Property DestinationPath As String
    ''' <summary>
    ''' Converting an entry to a string shows only its source path.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _SourcePath
    End Function
End Structure

''' <summary>
''' Each method opens its own connection and disposes it through Using, so no connection state is
''' shared between calls.
''' </summary>
Public Class TranslationHistory
    Public Shared Function AddTranslationHistory(sourcePath As String, destinationPath As String) As Long

        Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
        Using connection As DbConnection = providerFactory.CreateConnection()
            connection.ConnectionString = DatabaseManager.ConnectionString()
            Using command As DbCommand = providerFactory.CreateCommand()

                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "TranslationHistoryInsert"
                command.Connection = connection
                Dim parameter As DbParameter
                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@sourcePath"
                parameter.DbType = DbType.String
                parameter.Value = sourcePath
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@destinationPath"
                parameter.DbType = DbType.String
                parameter.Value = destinationPath
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@date"
                parameter.DbType = DbType.DateTime
                parameter.Value = Now
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@id"
                parameter.DbType = DbType.Int64
                parameter.Direction = ParameterDirection.Output
                command.Parameters.Add(parameter)

                ' The output parameter is only filled after ExecuteNonQuery, which is why
                ' parameter.Value is read after execution.
                connection.Open()
                command.ExecuteNonQuery()
                connection.Close()
                Return parameter.Value
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns every row produced by TranslationHistorySelect. Fill opens and closes the connection
    ''' itself when it finds it closed, so no explicit Open is needed here.
    ''' </summary>
    Public Shared Function GetHistoryRecords() As DataTable
        Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
        Using connection As DbConnection = providerFactory.CreateConnection()
            connection.ConnectionString = DatabaseManager.ConnectionString
            Using command As DbCommand = providerFactory.CreateCommand()

                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "TranslationHistorySelect"
                command.Connection = connection
                Dim dataTable = New DataTable()
                ' The invariant locale makes sorting and filtering of the table independent of the
                ' user's culture settings.
                dataTable.Locale = CultureInfo.InvariantCulture
                Dim adapter As DbDataAdapter
                adapter = providerFactory.CreateDataAdapter()

                adapter.SelectCommand = command
                adapter.Fill(dataTable)
                Return dataTable
            End Using
        End Using
    End Function
    Public Shared Function GetFileHistoryCount() As Integer
        Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
        Using connection As DbConnection = providerFactory.CreateConnection()
            connection.ConnectionString = DatabaseManager.ConnectionString
            Using command As DbCommand = providerFactory.CreateCommand()

                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "GetHistoryCount"
                command.Connection = connection
                Dim parameter As DbParameter
                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@fileCount"
                parameter.DbType = DbType.Int32
                parameter.Direction = ParameterDirection.Output
                command.Parameters.Add(parameter)

                connection.Open()
                command.ExecuteNonQuery()
                connection.Close()
                Return parameter.Value
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Runs the TranslatedHistoryDelete procedure with no parameters and ignores the number of rows
    ''' it reports.
    ''' </summary>
    Public Shared Sub DeleteTranslatedFileHistory()
        Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
        Using connection As DbConnection = providerFactory.CreateConnection()
            connection.ConnectionString = DatabaseManager.ConnectionString
            Using command As DbCommand = providerFactory.CreateCommand()

                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "TranslatedHistoryDelete"
                command.Connection = connection

                connection.Open()
                command.ExecuteNonQuery()
                connection.Close()
            End Using
        End Using
    End Sub
End Class
''' <summary>
''' Plain record pairing a source text with its translation, keyed by the source and target language
''' ids, with a use count and update dates.
''' </summary>
Public Structure TranslationMemoryInfo
    Public Property Id As Long
    Public Property SourceLanguageId As Integer
    Public Property TargetLanguageId As Integer
    Public Property SourceText As String
    Public Property TargetText As String
    Public Property Frequency As Integer
    Public Property LastUpdatedDate As DateTime
    Public Property NextUpdateDate As DateTime
    ''' <summary>
    ''' If value is true then the item is added or modified by the user.
    ''' </summary>
    Public Property AddedOrModifiedByUser As Boolean

    ''' <summary>
    ''' If value is true then the translation is locked.
    ''' </summary>
    Public Property LockTranslation As Boolean
End Structure
