' Holds a source and target text pair with an integer offset and a comment. The texts use
' properties, while the offset and comment use Get and Set method pairs.
Namespace TokenSearch
    ''' <summary>
    ''' Being a Structure, it is copied on assignment, so setters called on a copy leave the
    ''' original entry unchanged.
    ''' </summary>
    Friend Structure TranslationEntry

        Private _sourceText As String
        Private _targetText As String
        Private _offset As Integer
        Private _comment As String

        Public Property SourceText() As String
            Get
                Return _sourceText
            End Get
            Set(ByVal value As String)
                _sourceText = value
            End Set
        End Property

        Public Property TargetText() As String
            Get
                Return _targetText
            End Get
            Set(ByVal value As String)
                _targetText = value
            End Set
        End Property

        Public Function GetOffset() As Integer
            Return _offset
        End Function

        Public Sub SetOffset(ByVal value As Integer)
            _offset = value
        End Sub

        Public Function GetComment() As String
            Return _comment
        End Function

        Public Sub SetComment(ByVal value As String)
            _comment = value
        End Sub

    End Structure
End Namespace
