''' <summary>
''' Holds one undo record: a text string, a selection start and length, a replace position and
''' length, and a lock flag. Each is exposed through a Friend property that stores and returns the
''' value unchanged, with no range or consistency checks.
''' </summary>
Friend Class UndoEntry

#Region "Class Constructor"
    ''' <summary>
    ''' Assigns nothing, so until they are set the text is Nothing, the four integers are 0 and the
    ''' lock flag is False.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

#Region "Class Declarations"
    ' Declarations
    Private mTextStr As String
    Private mSelStart As Integer
    Private mSelLength As Integer
    ''' <summary>
    ''' Nothing in this class ties this position and length to the text or to the selection, so
    ''' callers must keep them within bounds.
    ''' </summary>
    Private mReplaceStrPos As Integer
    Private mReplaceStrLen As Integer
    Private mSelLock As Boolean
#End Region

#Region "Class Property Get\Let Methods"
    ' Text entry property
    Friend Property textStr() As String
        Get
            ' Assigning to the property name sets the Get result, the same as Return.
            textStr = mTextStr
        End Get
        Set(ByVal Value As String)
            mTextStr = Value
        End Set
    End Property

    ' Selection start property
    Friend Property selStart() As Integer
        Get
            selStart = mSelStart
        End Get
        Set(ByVal Value As Integer)
            mSelStart = Value
        End Set
    End Property

    ' Selection length property
    Friend Property selLength() As Integer
        Get
            selLength = mSelLength
        End Get
        Set(ByVal Value As Integer)
            mSelLength = Value
        End Set
    End Property

    ' Replace string position property
    Friend Property replaceStrPos() As Integer
        Get
            replaceStrPos = mReplaceStrPos
        End Get
        Set(ByVal Value As Integer)
            mReplaceStrPos = Value
        End Set
    End Property

    ' Replace string length property
    Friend Property replaceStrLen() As Integer
        Get
            replaceStrLen = mReplaceStrLen
        End Get
        Set(ByVal Value As Integer)
            mReplaceStrLen = Value
        End Set
    End Property

    ' Selection lock property
    Friend Property selLock() As Boolean
        Get
            selLock = mSelLock
        End Get
        Set(ByVal Value As Boolean)
            mSelLock = Value
        End Set
    End Property
#End Region

End Class
