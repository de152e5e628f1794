' Stand-in for the translation servers the program talks to (translator.asmx, the help
' service, Microsoft Translator, Google Translate). No such server can be reached here; this is
' the stand-in server's own data and rules, shared by the stand-in clients in this folder:
' the languages it serves, a pseudo-translation and a language detection from common words.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace StandIns

    ''' <summary>
    ''' A language served by the stand-in server. The common words are aligned by index across
    ''' the languages: the word at one index means the same in each of them.
    ''' </summary>
    Friend Class ServedLanguage
        Public ReadOnly Id As Integer
        Public ReadOnly Name As String
        Public ReadOnly Code As String
        Public ReadOnly CommonWords As String()
        ' Letters the pseudo-translation changes, and what each becomes.
        Public ReadOnly MappedLetters As String
        Public ReadOnly MappedTo As String()
        ' Letters that mark a text as written in this language.
        Public ReadOnly MarkLetters As String

        Public Sub New(ByVal id As Integer, ByVal name As String, ByVal code As String, ByVal commonWords As String, ByVal mappedLetters As String, ByVal mappedTo As String, ByVal markLetters As String)
            Me.Id = id
            Me.Name = name
            Me.Code = code
            Me.CommonWords = commonWords.Split(","c)
            Me.MappedLetters = mappedLetters
            Me.MappedTo = mappedTo.Split(","c)
            Me.MarkLetters = markLetters
        End Sub
    End Class

    ''' <summary>
    ''' The stand-in translation server: languages served, pseudo-translation and detection.
    ''' </summary>
    Friend Module TranslationServer

        Public ReadOnly ServedLanguages As ServedLanguage() = {
            New ServedLanguage(1, "English", "en", "the,and,is,of,to,in,not,with,for,this,you,we,are", "ci", "k,y", ""),
            New ServedLanguage(2, "French", "fr", "le,et,est,de,à,dans,pas,avec,pour,ce,vous,nous,sont", "aeiou", "à,é,î,ô,ù", "àâçéèêëîïôûùœ"),
            New ServedLanguage(3, "German", "de", "der,und,ist,von,zu,in,nicht,mit,für,dies,du,wir,sind", "aouc", "ä,ö,ü,k", "äöüß"),
            New ServedLanguage(4, "Spanish", "es", "el,y,es,de,a,en,no,con,para,este,tú,nosotros,son", "aeioun", "á,é,í,ó,ú,ñ", "áéíóúñ¿¡"),
            New ServedLanguage(5, "Dutch", "nl", "de,en,is,van,naar,in,niet,met,voor,dit,je,wij,zijn", "aouy", "aa,oo,uu,ij", ""),
            New ServedLanguage(6, "Italian", "it", "il,e,è,di,a,in,non,con,per,questo,tu,noi,sono", "aeiou", "à,è,ì,ò,ù", "àèéìòù"),
            New ServedLanguage(7, "Polish", "pl", "ten,i,jest,od,do,w,nie,z,dla,to,ty,my,są", "aelzsc", "ą,ę,ł,ż,ś,ć", "ąćęłńóśźż"),
            New ServedLanguage(8, "Portuguese", "pt", "o,e,é,de,a,em,não,com,para,este,você,nós,são", "aoec", "ã,õ,ê,ç", "ãõâêçáéíóú")}

        ' A tag, or a run of text between white space and tags.
        Private ReadOnly _chunkPattern As New Regex("<[^>]*>|[^\s<]+")
        ' A single word with only punctuation around it. Any other chunk (numbers, markers,
        ' placeholders, addresses, entities) is not a word and passes through unchanged.
        Private ReadOnly _wordPattern As New Regex("^([.,;:!?""'()¿¡«»“”‘’-]*)(\p{L}+(?:['’]\p{L}+)*)([.,;:!?""'()¿¡«»“”‘’-]*)$")
        Private ReadOnly _lettersPattern As New Regex("\p{L}+")
        Private ReadOnly _tagPattern As New Regex("<[^>]*>")

        Public Function FindById(ByVal id As Integer) As ServedLanguage
            For Each language As ServedLanguage In ServedLanguages
                If language.Id = id Then Return language
            Next
            Return Nothing
        End Function

        Public Function FindByCode(ByVal code As String) As ServedLanguage
            For Each language As ServedLanguage In ServedLanguages
                If String.Compare(language.Code, code, True) = 0 Then Return language
            Next
            Return Nothing
        End Function

        Public Function FindByName(ByVal name As String) As ServedLanguage
            For Each language As ServedLanguage In ServedLanguages
                If String.Compare(language.Name, name, True) = 0 Then Return language
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Translates text into the target language. With no source language the source is
        ''' detected. Tags, markers, placeholders, numbers and line breaks come back unchanged.
        ''' </summary>
        Public Function Translate(ByVal text As String, ByVal source As ServedLanguage, ByVal target As ServedLanguage) As String
            If target Is Nothing Then
                Throw New ArgumentException("The target language is not served by the translation server.")
            End If
            If String.IsNullOrEmpty(text) Then Return String.Empty
            If source Is Nothing Then source = Detect(text)
            If source Is target Then Return text

            Return _chunkPattern.Replace(text, Function(chunk As Match) TranslateChunk(chunk.Value, source, target))
        End Function

        Private Function TranslateChunk(ByVal chunk As String, ByVal source As ServedLanguage, ByVal target As ServedLanguage) As String
            If chunk.StartsWith("<") Then Return chunk
            Dim word As Match = _wordPattern.Match(chunk)
            If Not word.Success Then Return chunk
            Dim core As String = word.Groups(2).Value
            ' Names in capitals (abbreviations, markers) are not translated.
            If core.Length > 1 AndAlso core = core.ToUpperInvariant() Then Return chunk

            Return word.Groups(1).Value & TranslateWord(core, source, target) & word.Groups(3).Value
        End Function

        Private Function TranslateWord(ByVal word As String, ByVal source As ServedLanguage, ByVal target As ServedLanguage) As String
            Dim lower As String = word.ToLowerInvariant()
            Dim index As Integer = -1
            If source IsNot Nothing Then index = Array.IndexOf(source.CommonWords, lower)
            If index < 0 AndAlso source Is Nothing Then
                For Each language As ServedLanguage In ServedLanguages
                    index = Array.IndexOf(language.CommonWords, lower)
                    If index >= 0 Then Exit For
                Next
            End If

            If index >= 0 Then
                Return MatchCase(target.CommonWords(index), word)
            End If

            Dim result As New StringBuilder()
            For Each letter As Char In word
                Dim letterIndex As Integer = target.MappedLetters.IndexOf(Char.ToLowerInvariant(letter))
                If letterIndex < 0 Then
                    result.Append(letter)
                ElseIf Char.IsUpper(letter) Then
                    result.Append(MatchCase(target.MappedTo(letterIndex), letter.ToString()))
                Else
                    result.Append(target.MappedTo(letterIndex))
                End If
            Next
            Return result.ToString()
        End Function

        Private Function MatchCase(ByVal word As String, ByVal model As String) As String
            If Char.IsUpper(model(0)) Then
                Return Char.ToUpperInvariant(word(0)) & word.Substring(1)
            End If
            Return word
        End Function

        ''' <summary>
        ''' Detects the language of a text from the common words and the marked letters of each
        ''' served language. A text of plain Latin letters with none of them is taken as English;
        ''' a text with no letters, or with other letters only, has no language (Nothing).
        ''' </summary>
        Public Function Detect(ByVal text As String) As ServedLanguage
            Dim confidence As Double
            Return Detect(text, confidence)
        End Function

        ''' <summary>
        ''' As Detect; confidence is the share of the best score in all scores (0 to 1).
        ''' </summary>
        Public Function Detect(ByVal text As String, ByRef confidence As Double) As ServedLanguage
            confidence = 0
            If String.IsNullOrEmpty(text) Then Return Nothing
            Dim plain As String = _tagPattern.Replace(text, " ")
            Dim scores(ServedLanguages.Length - 1) As Integer
            Dim total As Integer = 0
            Dim best As Integer = -1

            For Each word As Match In _lettersPattern.Matches(plain)
                Dim lower As String = word.Value.ToLowerInvariant()
                For i As Integer = 0 To ServedLanguages.Length - 1
                    If Array.IndexOf(ServedLanguages(i).CommonWords, lower) >= 0 Then scores(i) += 3
                    For Each letter As Char In lower
                        If ServedLanguages(i).MarkLetters.IndexOf(letter) >= 0 Then scores(i) += 1
                    Next
                Next
            Next
            For i As Integer = 0 To ServedLanguages.Length - 1
                total += scores(i)
                If scores(i) > 0 AndAlso (best < 0 OrElse scores(i) > scores(best)) Then best = i
            Next

            If best >= 0 Then
                confidence = scores(best) / total
                Return ServedLanguages(best)
            End If
            If Regex.IsMatch(plain, "[A-Za-z]") AndAlso Not Regex.IsMatch(plain, "[^\P{L}A-Za-z]") Then
                Return FindByCode("en")
            End If
            Return Nothing
        End Function

    End Module

End Namespace
