' Exposes the form's working state to the rest of the program through read-write properties:
' startup arguments, the local endpoint, two logs each held as a name, a file stream and a stream
' writer, a listening socket and the active Connector. Every property reads and writes its backing
' field directly, with no checks, copying or locking. Setting a stream, writer or socket property
' replaces only the reference and does not close or dispose the object held before.
Imports System.Web
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backing store for args; the setter keeps the caller's array reference, so later changes to
    ''' its elements are seen by every reader.
    ''' </summary>
    Private mArgs As Object()

#Region "Read-Write Properties"

    Friend Property args() As Object()
        Get
            Return Me.mArgs
        End Get
        Set(ByVal Value As Object())
            Me.mArgs = Value
        End Set
    End Property

    Friend Property localEndPoint() As System.Net.IPEndPoint
        Get
            Return Me.mLocalEndPoint
        End Get
        Set(ByVal Value As System.Net.IPEndPoint)
            Me.mLocalEndPoint = Value
        End Set
    End Property

    Friend Property msgLogName() As String
        Get
            Return Me.mMsgLogName
        End Get
        Set(ByVal Value As String)
            Me.mMsgLogName = Value
        End Set
    End Property
    ''' <summary>
    ''' The file stream and its writer are set separately, so keeping the writer tied to this stream
    ''' is left to callers.
    ''' </summary>
    Friend Property fsMsgLog() As System.IO.FileStream
        Get
            Return Me.mFsMsgLog
        End Get
        Set(ByVal Value As System.IO.FileStream)
            Me.mFsMsgLog = Value
        End Set
    End Property
    Friend Property swMsgLog() As System.IO.StreamWriter
        Get
            Return Me.mSwMsgLog
        End Get
        Set(ByVal Value As System.IO.StreamWriter)
            Me.mSwMsgLog = Value
        End Set
    End Property

    Friend Property statLogName() As String
        Get
            Return Me.mStatLogName
        End Get
        Set(ByVal Value As String)
            Me.mStatLogName = Value
        End Set
    End Property
    ''' <summary>
    ''' The status log follows the same name, stream and writer pattern as the message log.
    ''' </summary>
    Friend Property fsStatLog() As System.IO.FileStream
        Get
            Return Me.mFsStatLog
        End Get
        Set(ByVal Value As System.IO.FileStream)
            Me.mFsStatLog = Value
        End Set
    End Property
    Friend Property swStatLog() As System.IO.StreamWriter
        Get
            Return Me.mSwStatLog
        End Get
        Set(ByVal Value As System.IO.StreamWriter)
            Me.mSwStatLog = Value
        End Set
    End Property

    Friend Property listenerSocket() As System.Net.Sockets.Socket
        Get
            Return Me.mListenerSocket
        End Get
        Set(ByVal Value As System.Net.Sockets.Socket)
            Me.mListenerSocket = Value
        End Set
    End Property
    Friend Property activeConnector() As Connector
        Get
            Return Me.mActiveConnector
        End Get
        Set(ByVal Value As Connector)
            Me.mActiveConnector = Value
        End Set
    End Property
#End Region

End Class
