' Defines value-type records and exception types for translating documents. ParserOutput bundles
' what a parse yields, and TranslationJob carries the settings and parsed strings of one job.
' ToReTranslate and StringInfo pair a piece of text with its position numbers, and FileToTranslate
' tracks one file. Being structures, these records are copied whole on assignment or when passed
' ByVal, so changing a copy leaves the source untouched, while any list a record holds is a
' reference shared by every copy. No member validates or initialises anything, so fields stay
' Nothing, zero or False until something sets them.
Imports System.Text

''' <summary>
''' The lists and the encoding stay Nothing until assigned, so callers must set them before reading.
''' Because this is a structure, calling SetStringUnits on a copy, such as one read back from a
''' property or a list, does not change the original.
''' </summary>
Public Structure ParserOutput
    Private _intermediateFile As String
    Private _stringUnits As ArrayList
    Private _documentEncoding As System.Text.Encoding
    Private _stringsToTranslate As ArrayList
    Private _stringsToBeUpdated As List(Of TranslationMemoryInfo)

    Public Function GetStringUnits() As ArrayList
        Return _stringUnits
    End Function
    Public Sub SetStringUnits(ByVal stringUnits As ArrayList)
        _stringUnits = stringUnits
    End Sub
    ''' <summary>
    ''' StringsToTranslate is a read-only property, so this method is the only way to assign that
    ''' list.
    ''' </summary>
    Public Sub SetStringsToTranslate(ByVal stringsToTranslate As ArrayList)
        _stringsToTranslate = stringsToTranslate
    End Sub

    Public Property IntermediateFile() As String
        Get
            Return _intermediateFile
        End Get
        Set(ByVal value As String)
            _intermediateFile = value
        End Set
    End Property

    Public Property DocumentEncoding() As System.Text.Encoding
        Get
            Return _documentEncoding
        End Get
        Set(ByVal value As System.Text.Encoding)
            _documentEncoding = value
        End Set
    End Property

    Public ReadOnly Property StringsToTranslate() As ArrayList
        Get
            Return _stringsToTranslate
        End Get
    End Property

    Public Property StringsToBeUpdated() As List(Of TranslationMemoryInfo)
        Get
            Return _stringsToBeUpdated
        End Get
        Set(ByVal value As List(Of TranslationMemoryInfo))
            _stringsToBeUpdated = value
        End Set
    End Property

End Structure

''' <summary>
''' Pairs a string with its index in each of two lists. Both indexes default to zero, which is also
''' a valid first position, so an item whose indexes were never set cannot be told apart from one at
''' position zero.
''' </summary>
Public Structure ToReTranslate
    Private _indexInFinalTranslatedList As Integer
    Private _indexInTranslatedElementsList As Integer
    Private _stringToTranslate As String

    Public Property IndexInFinalTranslatedList() As Integer
        Get
            Return _indexInFinalTranslatedList
        End Get
        Set(ByVal value As Integer)
            _indexInFinalTranslatedList = value
        End Set
    End Property
    Public Property StringToTranslate() As String
        Get
            Return _stringToTranslate
        End Get
        Set(ByVal value As String)
            _stringToTranslate = value
        End Set
    End Property
    Public Property IndexInTranslatedElementsList() As Integer
        Get
            Return _indexInTranslatedElementsList
        End Get
        Set(ByVal value As Integer)
            _indexInTranslatedElementsList = value
        End Set
    End Property

    ''' <summary>
    ''' Returning the text makes the item appear as that string wherever it is turned into text,
    ''' such as in a list control or a debugger view; if the string was never set, this returns
    ''' Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return StringToTranslate
    End Function
End Structure

Public Structure StringInfo
    ''' <summary>
    ''' The unit number is kept as a Double, so it can carry fractional values, unlike the Integer
    ''' indexes in ToReTranslate.
    ''' </summary>
    Private _stringUnitNumber As Double
    Private _string As String

    Public Property StringUnitNumber() As Double
        Get
            Return _stringUnitNumber
        End Get
        Set(ByVal value As Double)
            _stringUnitNumber = value
        End Set
    End Property

    Public Property StringTotranslate() As String
        Get
            Return _string
        End Get
        Set(ByVal value As String)
            _string = value
        End Set
    End Property
End Structure

Namespace TranslationEngine
    ''' <summary>
    ''' Friend limits the record to this assembly, and it exposes Get and Set method pairs instead
    ''' of properties. A job passed ByVal and changed through a setter leaves the caller's job as it
    ''' was, though both still share the same lists.
    ''' </summary>
    Friend Structure TranslationJob
        Private _fileName As String
        Private _inputFiles As List(Of String)
        Private _skipUnchangedFiles As Boolean
        Private _includeSubfolders As Boolean
        Private _sourceLanguage As Languages.LanguageInfo
        Private _targetLanguage As Languages.LanguageInfo
        Private _parsedStrings As ArrayList
        Private _itemsToReTranslate As List(Of ToReTranslate)

        Public Function GetFileName() As String
            Return _fileName
        End Function
        Public Sub SetFileName(ByVal value As String)
            _fileName = value
        End Sub

        Public Function GetInputFiles() As List(Of String)
            Return _inputFiles
        End Function
        Public Sub SetInputFiles(ByVal value As List(Of String))
            _inputFiles = value
        End Sub

        Public Function GetSkipUnchangedFiles() As Boolean
            Return _skipUnchangedFiles
        End Function
        Public Sub SetSkipUnchangedFiles(ByVal value As Boolean)
            _skipUnchangedFiles = value
        End Sub

        Public Function GetIncludeSubfolders() As Boolean
            Return _includeSubfolders
        End Function
        Public Sub SetIncludeSubfolders(ByVal value As Boolean)
            _includeSubfolders = value
        End Sub

        Public Function GetSourceLanguage() As Languages.LanguageInfo
            Return _sourceLanguage
        End Function
        Public Sub SetSourceLanguage(ByVal value As Languages.LanguageInfo)
            _sourceLanguage = value
        End Sub

        Public Function GetTargetLanguage() As Languages.LanguageInfo
            Return _targetLanguage
        End Function
        Public Sub SetTargetLanguage(ByVal value As Languages.LanguageInfo)
            _targetLanguage = value
        End Sub

        Public Function GetParsedStrings() As ArrayList
            Return _parsedStrings
        End Function
        Public Sub SetParsedStrings(ByVal value As ArrayList)
            _parsedStrings = value
        End Sub

        Public Function GetItemsToReTranslate() As List(Of ToReTranslate)
            Return _itemsToReTranslate
        End Function
        Public Sub SetItemsToReTranslate(ByVal value As List(Of ToReTranslate))
            _itemsToReTranslate = value
        End Sub
    End Structure
End Namespace

''' <summary>
''' These exception types add nothing but a distinct type and pass the message straight to
''' Exception, which lets callers catch one kind of failure by its type.
''' </summary>
Public Class LanguageNotSupported
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class FileFormatNotSupported
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class NoFilesToTranslate
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class TranslationCancelled
    Inherits Exception

    ''' <summary>
    ''' The constructor sets this to False unless a caller passes True explicitly.
    ''' </summary>
    Public Property TranslationCancelledDueToRegistration As Boolean

    Public Sub New(ByVal message As String, Optional ByVal translationCancelledDueToRegistration As Boolean = False)
        MyBase.New(message)
        Me.TranslationCancelledDueToRegistration = translationCancelledDueToRegistration
    End Sub
End Class

Public Class FailedToCreateCHM
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class LanguageUnkown
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>
''' One file of a run: where it is read, where its translation is written, its row in the list
''' and its state.
''' </summary>
Public Structure FileToTranslate
    Public OriginalFileName As String
    Public TranslatedFileName As String
    ''' <summary>
    ''' These are public fields of a structure, so after changing Status or index on an element
    ''' taken from a list, the changed copy must be stored back for the change to be kept.
    ''' </summary>
    Public index As Integer
    Public Status As TranslationStatus
End Structure
