Namespace Languages

    ''' <summary>
    ''' Which side of a translation a language is looked up for.
    ''' </summary>
    Public Enum LanguageType
        Source
    End Enum

    ''' <summary>
    ''' A translation language as the local database and the licence know it. It is a value type,
    ''' so a copy added to a list keeps the values it had, and two copies with the same values are
    ''' equal. It is written to profiles through its public properties.
    ''' </summary>
    Public Structure LanguageInfo
        Private _id As Integer
        Private _name As String
        Private _code As String
        Private _isPurchased As Boolean
        Private _isExpired As Boolean

        Public Property Id() As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property Code() As String
            Get
                Return _code
            End Get
            Set(ByVal value As String)
                _code = value
            End Set
        End Property

        Public Property IsPurchased() As Boolean
            Get
                Return _isPurchased
            End Get
            Set(ByVal value As Boolean)
                _isPurchased = value
            End Set
        End Property

        Public Property IsExpired() As Boolean
            Get
                Return _isExpired
            End Get
            Set(ByVal value As Boolean)
                _isExpired = value
            End Set
        End Property

        Public Sub Initialize(ByVal id As Integer, ByVal name As String, ByVal code As String, ByVal isPurchased As Boolean, ByVal isExpired As Boolean)
            _id = id
            _name = name
            _code = code
            _isPurchased = isPurchased
            _isExpired = isExpired
        End Sub

        ''' <summary>
        ''' The name, as the language combo boxes show it.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Structure

End Namespace
