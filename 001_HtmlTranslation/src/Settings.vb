' Holds the user's settings as value types and keeps them in one XML file under the data store
' path through XmlSerializer. Settings gathers the connection type, destination folder, file
' filters, proxy details, list view layout, quick start flag and interface language, and its New
' overload fills in first-start values. ReadFromXml returns the values read from the file; when
' the file is missing or cannot be read, it writes the current values and returns them instead.
' WriteToXml overwrites the file. Equals compares the stored values field by field and both
' operators go through it, while the proxy password reaches the file only in encrypted form
' through ProtectedPassword.
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' Holds the proxy connection details. Every public property but Password is written to the
''' settings file when the enclosing Settings is serialized; ProtectedPassword carries the password.
''' </summary>
Public Structure ProxySettings

    Private m_isProxyEnabled As Boolean

    Public Property IsProxyEnabled() As Boolean
        Get
            Return m_isProxyEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_isProxyEnabled = Value
        End Set
    End Property
    Private m_proxyAddress As String
    Public Property IPAddress() As String
        Get
            Return Me.m_proxyAddress
        End Get
        Set(ByVal Value As String)
            Me.m_proxyAddress = Value
        End Set
    End Property
    Private m_proxyPort As Integer
    Public Property Port() As Integer
        Get
            Return Me.m_proxyPort
        End Get
        Set(ByVal Value As Integer)
            Me.m_proxyPort = Value
        End Set
    End Property
    Private m_logOnToProxy As Boolean
    ''' <summary>
    ''' Serialized under this element name instead of the property name; renaming it would stop
    ''' existing files from filling the property.
    ''' </summary>
    <XmlElement(ElementName:="LoginToProxy")> _
    Public Property LogOnToProxy() As Boolean
        Get
            Return m_logOnToProxy
        End Get
        Set(ByVal Value As Boolean)
            m_logOnToProxy = Value
        End Set
    End Property
    Private m_proxyUserName As String
    Public Property UserName() As String
        Get
            Return Me.m_proxyUserName
        End Get
        Set(ByVal Value As String)
            Me.m_proxyUserName = Value
        End Set
    End Property
    Private m_proxyPassword As String
    ''' <summary>
    ''' Read from settings files that still hold it in clear text, but never written again.
    ''' </summary>
    Public Property Password() As String
        Get
            Return Me.m_proxyPassword
        End Get
        Set(ByVal Value As String)
            Me.m_proxyPassword = Value
        End Set
    End Property
    ''' <summary>
    ''' XmlSerializer looks for ShouldSerialize followed by a property name before writing that
    ''' property; returning False keeps Password out of the output, while deserialization still sets
    ''' it.
    ''' </summary>
    Public Function ShouldSerializePassword() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The password as the settings file holds it: encrypted for the current user (DPAPI), in base64.
    ''' </summary>
    Public Property ProtectedPassword() As String
        Get
            ' A Nothing password is stored as the encryption of an empty string. With CurrentUser
            ' scope and no extra entropy, only the same Windows user can turn the value back.
            Return Convert.ToBase64String(Security.Cryptography.ProtectedData.Protect(Text.Encoding.UTF8.GetBytes(If(Me.m_proxyPassword, "")), Nothing, Security.Cryptography.DataProtectionScope.CurrentUser))
        End Get
        Set(ByVal Value As String)
            ' Malformed base64, or data protected by another user, throws here; during ReadFromXml
            ' that makes the whole file count as unreadable, so it is deleted and rewritten.
            Me.m_proxyPassword = Text.Encoding.UTF8.GetString(Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(Value), Nothing, Security.Cryptography.DataProtectionScope.CurrentUser))
        End Set
    End Property
    ''' <summary>
    ''' Gives every field its default through SetDefaults; a structure made with New ProxySettings()
    ''' instead leaves its strings Nothing.
    ''' </summary>
    Public Sub New(ByVal value As String)
        Me.SetDefaults()
    End Sub
    Private Sub SetDefaults()
        Me.IsProxyEnabled = False
        Me.IPAddress = ""
        Me.Port = 0
        Me.LogOnToProxy = False
        Me.UserName = ""
        Me.Password = ""
    End Sub
End Structure

''' <summary>
''' Which files a run takes: subfolders, copying of the files not translated, and one filter per
''' file type.
''' </summary>
Public Structure FileSettings
    Public Property IncludeSubDirectories As Boolean
    Public Property CopyFiles As Boolean
    Public Property TranslateAscx As Boolean
    Public Property TranslateAsp As Boolean
    Public Property TranslateAspx As Boolean
    Public Property TranslateChm As Boolean
    Public Property TranslateHtm As Boolean
    Public Property TranslateHtml As Boolean
    Public Property TranslatePhp As Boolean
    Public Property TranslatePhp3 As Boolean
    Public Property TranslatePhtml As Boolean
    Public Property TranslateResx As Boolean
    Public Property TranslateXlf As Boolean
    Public Property TranslateXml As Boolean

    ''' <summary>
    ''' Stands in for a parameterless constructor: subfolders on, copying off, every type on.
    ''' </summary>
    Public Sub Initialize()
        Me.IncludeSubDirectories = True
        Me.CopyFiles = False
        Me.ResetFilters(True)
    End Sub

    ''' <summary>
    ''' Turns every file type filter on or off.
    ''' </summary>
    Public Sub ResetFilters(ByVal enable As Boolean)
        Me.TranslateAscx = enable
        Me.TranslateAsp = enable
        Me.TranslateAspx = enable
        Me.TranslateChm = enable
        Me.TranslateHtm = enable
        Me.TranslateHtml = enable
        Me.TranslatePhp = enable
        Me.TranslatePhp3 = enable
        Me.TranslatePhtml = enable
        Me.TranslateResx = enable
        Me.TranslateXlf = enable
        Me.TranslateXml = enable
    End Sub
End Structure

''' <summary>
''' The list view layout kept with the settings. It carries nothing yet.
''' </summary>
Public Class ListViewSettings
End Class

''' <summary>
''' One file's entry in a profile: where it comes from and in which language, where it goes, whether
''' it is checked, and its translation and status bar state.
''' </summary>
Public Structure ProfileFileInfo
    Private m_sourcePath As String
    Public Property SourcePath() As String
        Get
            Return m_sourcePath
        End Get
        Set(ByVal Value As String)
            m_sourcePath = Value
        End Set
    End Property
    Private m_sourceFile As String
    Public Property SourceFile() As String
        Get
            Return m_sourceFile
        End Get
        Set(ByVal Value As String)
            m_sourceFile = Value
        End Set
    End Property
    Private m_SourceLanguageInfo As Languages.LanguageInfo
    Public Property SourceLanguageInfo() As Languages.LanguageInfo
        Get
            Return m_SourceLanguageInfo
        End Get
        Set(ByVal Value As Languages.LanguageInfo)
            m_SourceLanguageInfo = Value
        End Set
    End Property
    Private m_destinationFile As String
    Public Property DestinationFile() As String
        Get
            Return Me.m_destinationFile
        End Get
        Set(ByVal Value As String)
            Me.m_destinationFile = Value
        End Set
    End Property
    Private m_isChecked As Boolean
    Public Property IsChecked() As Boolean
        Get
            Return m_isChecked
        End Get
        Set(ByVal Value As Boolean)
            m_isChecked = Value
        End Set
    End Property
    Private m_status As TranslationStatus
    Public Property Status() As TranslationStatus
        Get
            Return m_status
        End Get
        Set(ByVal Value As TranslationStatus)
            m_status = Value
        End Set
    End Property
    Private m_statusBarStatus As Globals.Status
    Public Property StatusBarStatus() As Globals.Status
        Get
            Return m_statusBarStatus
        End Get
        Set(ByVal Value As Globals.Status)
            m_statusBarStatus = Value
        End Set
    End Property
End Structure

Partial Public Structure Settings
    Private m_currentConnectionType As ConnectionType
    Public Property CurrentConnectionType() As ConnectionType
        Get
            Return m_currentConnectionType
        End Get
        Set(ByVal Value As ConnectionType)
            m_currentConnectionType = Value
        End Set
    End Property
    Private m_destinationFolder As String
    Public Property DestinationFolder() As String
        Get
            Return m_destinationFolder
        End Get
        Set(ByVal Value As String)
            m_destinationFolder = Value
        End Set
    End Property
    Private m_showQuickStartOnStartUp As Boolean
    Private m_currentLocalizationLanguage As LocalizationLanguages
    Private m_currentFileSettings As FileSettings
    ''' <summary>
    ''' Returns a copy of the structure, so calling a method such as ResetFilters through this
    ''' property changes only that copy; assign a whole modified FileSettings back instead.
    ''' </summary>
    Public Property CurrentFileSettings() As FileSettings
        Get
            Return m_currentFileSettings
        End Get
        Set(ByVal Value As FileSettings)
            m_currentFileSettings = Value
        End Set
    End Property
    Public CurrentListViewSettings As ListViewSettings
    ''' <summary>
    ''' A public field rather than a property, so its members can be set in place on a Settings
    ''' variable.
    ''' </summary>
    Public CurrentProxySettings As ProxySettings
    Public Property ShowQuickStartOnStartUp() As Boolean
        Get
            Return m_showQuickStartOnStartUp
        End Get
        Set(ByVal Value As Boolean)
            m_showQuickStartOnStartUp = Value
        End Set
    End Property
    Public Property CurrentLocalizationLanguage() As LocalizationLanguages
        Get
            Return m_currentLocalizationLanguage
        End Get
        Set(ByVal Value As LocalizationLanguages)
            m_currentLocalizationLanguage = Value
        End Set
    End Property
    Public Sub New(ByVal value As String)
        Me.InitializeSettings()
    End Sub

    ''' <summary>
    ''' The settings of a first start: a direct connection, every file type on, the destination
    ''' left to the caller, English and the quick start shown.
    ''' </summary>
    Private Sub InitializeSettings()
        Me.CurrentConnectionType = ConnectionType.Direct
        Me.DestinationFolder = ""
        ' Called on the field, not through CurrentFileSettings, so that the defaults land in this
        ' structure rather than in a copy.
        Me.m_currentFileSettings.Initialize()
        Me.CurrentListViewSettings = New ListViewSettings()
        Me.CurrentProxySettings = New ProxySettings("")
        Me.ShowQuickStartOnStartUp = True
        Me.CurrentLocalizationLanguage = LocalizationLanguages.ENGLISH
    End Sub

    ''' <summary>
    ''' Settings is a value type, so the values read are kept only if the caller assigns the
    ''' returned value. XmlSerializer builds the result from an all-default structure, not from
    ''' InitializeSettings, so an element absent from the file leaves False, zero or Nothing in its
    ''' member.
    ''' </summary>
    Public Function ReadFromXml() As Settings
        Dim dataStorePath As String = Globals.GetDataStorePath()
        ' Plain concatenation, so any path separator must come from one of the two parts.
        Dim xmlFile As String = dataStorePath & StringResources.StringLookup.ReadFromResourceString(1232)

        Dim xmlRead As StreamReader = Nothing
        Dim settingsSerializer As New XmlSerializer(GetType(Settings))

        Try
            If File.Exists(xmlFile) Then
                xmlRead = New StreamReader(xmlFile)

                ' Returning inside Try still runs the Finally block, which closes the reader.
                Return DirectCast(settingsSerializer.Deserialize(xmlRead), Settings)

            Else 'file does not exist
                ' A missing file is created from the current values so that the next start finds
                ' one.
                Me.WriteToXml()
            End If
        Catch ex As Exception
            ' The reader is closed before the delete because an open StreamReader holds the file;
            ' the second Close in Finally does nothing on a reader that is already closed.
            If Not IsNothing(xmlRead) Then
                xmlRead.Close()
            End If
            ' Any failure, such as malformed XML or a password that cannot be decrypted, discards
            ' the file and replaces it with the current values.
            File.Delete(xmlFile)
            Me.WriteToXml()
        Finally
            If Not IsNothing(xmlRead) Then
                xmlRead.Close()
            End If
        End Try

        Return Me
    End Function
    Public Sub WriteToXml()
        Dim datastorePath As String = Globals.GetDataStorePath()
        Dim xmlFile As String = datastorePath & StringResources.StringLookup.ReadFromResourceString(1232)
        Dim xmlSerializer As New XmlSerializer(GetType(Settings))
        ' StreamWriter on a path overwrites any existing file, and Using closes it even if
        ' Serialize throws.
        Using streamWriter As New StreamWriter(xmlFile)
            xmlSerializer.Serialize(streamWriter, Me)
        End Using
    End Sub
    ''' <summary>
    ''' Maps a connection type to its resource string; any other value gives an empty string.
    ''' </summary>
    Private Function ConnectionTypeToString(ByVal value As Integer) As String
        Select Case value
            Case ConnectionType.Direct : Return StringResources.StringLookup.ReadFromResourceString(1260)
            Case ConnectionType.Proxy : Return StringResources.StringLookup.ReadFromResourceString(1276)
        End Select
        Return ""
    End Function
    Private Function StringToConnectionType(ByVal value As String) As ConnectionType
        ' Case-insensitive match against the same two resource strings that ConnectionTypeToString
        ' returns; a string matching neither falls through and yields ConnectionType's default
        ' value.
        If String.Compare(value, StringResources.StringLookup.ReadFromResourceString(1260), True) = 0 Then
            Return ConnectionType.Direct
        ElseIf String.Compare(value, StringResources.StringLookup.ReadFromResourceString(1276), True) = 0 Then
            Return ConnectionType.Proxy
        End If

    End Function
    ''' <summary>
    ''' Compares all fourteen members of FileSettings; a new filter added there needs its own check
    ''' here for Equals to notice it.
    ''' </summary>
    Private Function AreFileSettingsEqual(ByVal ObjA As FileSettings, _
        ByVal ObjB As FileSettings) As Boolean
        If ObjA.IncludeSubDirectories <> ObjB.IncludeSubDirectories Then Return False
        If ObjA.CopyFiles <> ObjB.CopyFiles Then Return False
        'file types below
        If ObjA.TranslateAscx <> ObjB.TranslateAscx Then Return False
        If ObjA.TranslateAsp <> ObjB.TranslateAsp Then Return False
        If ObjA.TranslateAspx <> ObjB.TranslateAspx Then Return False
        If ObjA.TranslateChm <> ObjB.TranslateChm Then Return False
        If ObjA.TranslateHtm <> ObjB.TranslateHtm Then Return False
        If ObjA.TranslateHtml <> ObjB.TranslateHtml Then Return False
        If ObjA.TranslatePhp <> ObjB.TranslatePhp Then Return False
        If ObjA.TranslatePhp3 <> ObjB.TranslatePhp3 Then Return False
        If ObjA.TranslatePhtml <> ObjB.TranslatePhtml Then Return False
        If ObjA.TranslateResx <> ObjB.TranslateResx Then Return False
        If ObjA.TranslateXlf <> ObjB.TranslateXlf Then Return False
        If ObjA.TranslateXml <> ObjB.TranslateXml Then Return False

        Return True
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' In VB, Nothing converted to a structure is an all-default Settings, so comparing with
        ' Nothing compares against default values.
        Dim other As Settings = If(obj Is Nothing, Nothing, DirectCast(obj, Settings))
        'compare values.
        If String.Compare(Me.DestinationFolder, other.DestinationFolder, True) <> 0 Then Return False
        If Me.CurrentConnectionType <> other.CurrentConnectionType Then Return False

        ' VB's string <> treats Nothing and an empty string as equal, unlike the folder comparison
        ' above.
        If Me.CurrentProxySettings.IPAddress <> other.CurrentProxySettings.IPAddress Then Return False
        If Me.CurrentProxySettings.Port <> other.CurrentProxySettings.Port Then Return False
        If Me.CurrentProxySettings.LogOnToProxy <> other.CurrentProxySettings.LogOnToProxy Then Return False

        If Me.CurrentProxySettings.UserName <> other.CurrentProxySettings.UserName Then Return False
        ' The passwords are compared as the clear text held in memory, not in their encrypted file
        ' form.
        If Me.CurrentProxySettings.Password <> other.CurrentProxySettings.Password Then Return False

        If AreFileSettingsEqual(Me.CurrentFileSettings, other.CurrentFileSettings) _
        = False Then Return False


        If Me.ShowQuickStartOnStartUp <> other.ShowQuickStartOnStartUp Then Return False
        If Me.CurrentLocalizationLanguage <> other.CurrentLocalizationLanguage Then Return False

        Return True
    End Function
    Public Shared Operator =(ByVal obj1 As Settings, _
        ByVal obj2 As Settings) As Boolean

        ' Both operators defer to Equals, so they follow its field list exactly.
        Return obj1.Equals(obj2)
    End Operator
    Public Shared Operator <>(ByVal obj1 As Settings, _
        ByVal obj2 As Settings) As Boolean

        Return Not obj1.Equals(obj2)
    End Operator
End Structure
