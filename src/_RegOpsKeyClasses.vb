' Defines plain data holders for server and user identities, login, send, online-list, list-update
' and configuration request and response objects, access-list preferences and displayed messages.
' Some classes nest others: SendRequest, OnlineListResponse and ListUpdateRequest carry ID arrays,
' SendResponse carries MemberStatus entries that each wrap an ID, and Preferences wraps
' clsAccessPrefs, which holds two clsAccessList arrays. Copy constructors on ServerID, ID,
' clsAccessList, clsAccessPrefs and Preferences build fresh objects, trimming most strings and
' re-parsing IP addresses. Preferences copies its whole tree by delegating to clsAccessPrefs,
' which copies each clsAccessList element. Each constructor wraps its work in a Try, shows any
' exception in a message box when errMsgOn is true, and does not rethrow.
Option Strict On
Option Explicit On 

Imports System.Net

''' <summary>
''' Contains the information about the SIM server
''' that the client is registered/login to
''' </summary>
''' <remarks></remarks>
Friend Class ServerID

    Private mName As String
    ''' <summary>
    ''' The getter swaps a Nothing backing field for String.Empty before returning it, and the
    ''' setter turns an incoming Nothing into String.Empty. Reading name therefore never yields
    ''' Nothing, and every other scalar String property in these classes repeats this same pair of
    ''' guards.
    ''' </summary>
    Friend Overloads Property name() As String
        Get
            If mName Is Nothing Then mName = String.Empty
            Return mName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mName = String.Empty
            Else
                mName = value
            End If
        End Set
    End Property

    Private mLoginName As String
    Friend Overloads Property loginName() As String
        Get
            If mLoginName Is Nothing Then mLoginName = String.Empty
            Return mLoginName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mLoginName = String.Empty
            Else
                mLoginName = value
            End If
        End Set
    End Property

    Private mPass As String
    ''' <summary>
    ''' Holds the text exactly as assigned; only the copy constructor trims it.
    ''' </summary>
    Friend Overloads Property pass() As String
        Get
            If mPass Is Nothing Then mPass = String.Empty
            Return mPass
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mPass = String.Empty
            Else
                mPass = value
            End If
        End Set
    End Property

    Private mHostName As String
    Friend Overloads Property hostName() As String
        Get
            If mHostName Is Nothing Then mHostName = String.Empty
            Return mHostName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mHostName = String.Empty
            Else
                mHostName = value
            End If
        End Set
    End Property

    Private mIP As IPAddress
    ''' <summary>
    ''' Unlike the String properties, IP has no Nothing guard, so it returns whatever was last
    ''' assigned, including Nothing.
    ''' </summary>
    Friend Overloads Property IP() As IPAddress
        Get
            Return mIP
        End Get
        Set(ByVal value As IPAddress)
            mIP = value
        End Set
    End Property

    Private mPort As Integer
    ''' <summary>
    ''' Any Integer is accepted; nothing here restricts the value to a valid port range.
    ''' </summary>
    Friend Overloads Property port() As Integer
        Get
            Return mPort
        End Get
        Set(ByVal value As Integer)
            mPort = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns every field explicitly, so a new ServerID starts with empty strings, the all-zero
    ''' IPv4 address and port 0.
    ''' </summary>
    Friend Sub New()
        Try
            name = String.Empty
            loginName = String.Empty
            pass = String.Empty
            hostName = String.Empty
            IP = IPAddress.Parse("0.0.0.0")
            port = 0
        Catch ex As Exception
            ' errMsgOn decides whether a failure is shown. When it is false, the exception is
            ' silently absorbed and the object keeps whatever fields were already set.
            If errMsgOn Then
                Const errStr As String = _
                    "[RMAvw[N\MbO>iuHIKIhs_ISJ^EyKNlUDRqFTrW`VntKtd\SB]K["
                ' The message box text is the string Decrypt returns for the constant above,
                ' followed directly by the exception's own message.
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each string argument goes through its property setter, so Nothing arguments become
    ''' String.Empty rather than Nothing.
    ''' </summary>
    Friend Sub New(ByVal svrName As String, _
            ByVal svrLoginName As String, _
            ByVal svrPass As String, _
            ByVal svrHostName As String, _
            ByVal svrIP As IPAddress, _
            ByVal svrPort As Integer)
        Try
            name = svrName
            loginName = svrLoginName
            pass = svrPass
            hostName = svrHostName
            ' Parsing the address's text builds a new IPAddress instead of keeping the caller's
            ' instance. If svrIP is Nothing, ToString raises, the catch below reports it, and port
            ' is left at 0 because its assignment is skipped.
            IP = IPAddress.Parse(svrIP.ToString)
            port = svrPort
        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    "[RMAvw[N\MbO>iuHIKIhs_ISJ^EyKNlUDRqFTrW`VntKtd\SB]K["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds a copy of another ServerID, trimming each string on the way. For example, a source
    ''' name of " main " is stored as "main".
    ''' </summary>
    Friend Sub New(ByVal objServerID As ServerID)
        Try
            With objServerID
                name = .name.Trim
                loginName = .loginName.Trim
                pass = .pass.Trim
                hostName = .hostName.Trim
                Try
                    IP = IPAddress.Parse(.IP.ToString)
                Catch ex As Exception
                    IP = IPAddress.Parse("0.0.0.0")
                End Try
                port = .port
            End With
        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    "[RMAvw[N\MbO>iuHIKIhs_ISJ^EyKNlUDRqFTrW`VntKtd\SB]K["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try

    End Sub

End Class

''' <summary>
''' Contains the information about a client user 
''' registered with a SIM server
''' </summary>
''' <remarks></remarks>
Friend Class ID

    Private mName As String
    ' user name
    Friend Overloads Property name() As String
        Get
            If mName Is Nothing Then mName = String.Empty
            Return mName
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mName = String.Empty
            Else
                mName = value
            End If
        End Set
    End Property

    Private mHostName As String
    ' Host DNS name
    Friend Overloads Property hostName() As String
        Get
            If mHostName Is Nothing Then mHostName = String.Empty
            Return mHostName
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mHostName = String.Empty
            Else
                mHostName = value
            End If
        End Set
    End Property

    Private mIP As IPAddress
    ' Host IP Address
    Friend Overloads Property IP() As IPAddress
        Get
            Return mIP
        End Get

        Set(ByVal value As IPAddress)
            mIP = value
        End Set
    End Property

    Private mLinkHost As String
    ' Proxy IP DNS Name
    Friend Overloads Property linkHost() As String
        Get
            If mLinkHost Is Nothing Then mLinkHost = String.Empty
            Return mLinkHost
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mLinkHost = String.Empty
            Else
                mLinkHost = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as a String rather than an IPAddress, so the value is neither parsed nor validated
    ''' when it is set.
    ''' </summary>
    Private mLinkIP As String
    ' Proxy IP Address
    Friend Overloads Property linkIP() As String
        Get
            If mLinkIP Is Nothing Then mLinkIP = String.Empty
            Return mLinkIP
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mLinkIP = String.Empty
            Else
                mLinkIP = value
            End If
        End Set
    End Property

    Private mRunAsServer As Boolean
    ' using a portmapped router
    Friend Overloads Property runAsServer() As Boolean

        Get
            Return mRunAsServer
        End Get

        Set(ByVal value As Boolean)
            mRunAsServer = value
        End Set
    End Property

    Private mConnectAsClient As Boolean
    ' using a connectAsClient
    Friend Overloads Property connectAsClient() As Boolean

        Get
            Return mConnectAsClient
        End Get

        Set(ByVal value As Boolean)
            mConnectAsClient = value
        End Set
    End Property

    Private mDirectConnect As Boolean
    ' configuration not either of the above
    Friend Overloads Property directConnect() As Boolean

        Get
            Return mDirectConnect
        End Get

        Set(ByVal value As Boolean)
            mDirectConnect = value
        End Set
    End Property

    Private mServerName As String
    ' logged server name
    Friend Overloads Property serverName() As String
        Get
            If mServerName Is Nothing Then mServerName = String.Empty
            Return mServerName
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mServerName = String.Empty
            Else
                mServerName = value
            End If
        End Set
    End Property

    Private mServerHostName As String
    ' Logged server DNS name
    Friend Overloads Property serverHostName() As String
        Get
            If mServerHostName Is Nothing Then mServerHostName = String.Empty
            Return mServerHostName
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mServerHostName = String.Empty
            Else
                mServerHostName = value
            End If
        End Set
    End Property

    Private mConnectToIP As IPAddress
    ' Logged server IP Address
    Friend Overloads Property connectToIP() As IPAddress
        Get
            Return mConnectToIP
        End Get

        Set(ByVal value As IPAddress)
            mConnectToIP = value
        End Set
    End Property

    Private mConnectToPort As Integer
    ' Logged server Port
    Friend Overloads Property connectToPort() As Integer
        Get
            Return mConnectToPort
        End Get

        Set(ByVal value As Integer)
            mConnectToPort = value
        End Set
    End Property

    Private mRegStat As Integer
    ' Registration status
    Friend Overloads Property regStat() As Integer
        Get
            Return mRegStat
        End Get

        Set(ByVal value As Integer)
            mRegStat = value
        End Set
    End Property

    Private mKeyID As String
    ' client's login or keyID
    Friend Overloads Property keyID() As String
        Get
            If mKeyID Is Nothing Then mKeyID = String.Empty
            Return mKeyID
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mKeyID = String.Empty
            Else
                mKeyID = value
            End If
        End Set
    End Property

    Private mNote As String
    ' user notes
    Friend Overloads Property note() As String
        Get
            If mNote Is Nothing Then mNote = String.Empty
            Return mNote
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mNote = String.Empty
            Else
                mNote = value
            End If
        End Set
    End Property

    Private mMsgDateTime As DateTime
    'Date Time of construction
    Friend Overloads Property msgDateTime() As DateTime
        Get
            Return mMsgDateTime
        End Get
        Set(ByVal value As DateTime)
            mMsgDateTime = value
        End Set
    End Property
    Private mNumber As Integer
    ''' <summary>
    ''' The default constructor fills this from Random.Next; otherwise it is 0 until assigned.
    ''' </summary>
    Friend Overloads Property number() As Integer
        Get
            Return mNumber
        End Get
        Set(ByVal value As Integer)
            mNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Inittializes items in the object during construction
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
        Try
            name = String.Empty
            hostName = String.Empty
            IP = IPAddress.Parse("0.0.0.0")
            linkHost = String.Empty
            linkIP = String.Empty
            runAsServer = False
            connectAsClient = False
            directConnect = False
            serverName = String.Empty
            serverHostName = String.Empty
            connectToIP = IPAddress.Parse("0.0.0.0")
            connectToPort = 0
            regStat = 0
            keyID = String.Empty
            note = String.Empty

            ' The stamp is taken before the random number is drawn, so both reflect the moment of
            ' construction.
            DateTimeStamp()

            ' Now.Ticks is a Long, and masking it with 2147483647 keeps only its low 31 bits so
            ' CInt cannot overflow. For example, ticks of 2147483649 mask to 1, and ticks of
            ' 2147483648 mask to 0.
            Dim Seed As New Random(CInt(Now.Ticks And 2147483647))
            ' Random.Next returns a non-negative Integer below Integer.MaxValue, so number is
            ' never negative after default construction.
            number = Seed.Next
        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    ";RhRG`G_uBPPoq\Pujjt@WA>co?xMEgj\_imQUbDh]T["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies another ID field by field. A Nothing source skips the whole body, leaving strings
    ''' reading as empty, IP and connectToIP as Nothing, numbers and status 0, flags False and
    ''' msgDateTime at the DateTime default.
    ''' </summary>
    Friend Sub New(ByVal objectID As ID)
        If objectID IsNot Nothing Then
            Try
                With objectID
                    name = .name.Trim
                    hostName = .hostName.Trim
                    Try
                        IP = IPAddress.Parse(.IP.ToString)
                    Catch ex As Exception
                        IP = IPAddress.Parse("0.0.0.0")
                    End Try

                    runAsServer = .runAsServer
                    connectAsClient = .connectAsClient
                    directConnect = .directConnect

                    ' linkHost and linkIP are trimmed like the other names, so surrounding spaces
                    ' are dropped in the copy.
                    linkHost = .linkHost.Trim
                    linkIP = .linkIP.Trim

                    serverName = .serverName.Trim
                    serverHostName = .serverHostName.Trim
                    ' connectToIP gets its own fallback Try, so a missing server address does not
                    ' stop connectToPort, regStat and the later fields from being copied.
                    Try
                        connectToIP = IPAddress.Parse(.connectToIP.ToString)
                    Catch ex As Exception
                        connectToIP = IPAddress.Parse("0.0.0.0")
                    End Try
                    connectToPort = .connectToPort

                    regStat = .regStat

                    ' keyID and note are copied without Trim, unlike the other strings, so any
                    ' leading or trailing spaces survive the copy.
                    keyID = .keyID
                    note = .note

                    ' Keeping the source's timestamp and number means a copy carries the same
                    ' values as the original rather than a new stamp and a new random value.
                    msgDateTime = .msgDateTime

                    number = .number
                End With
            Catch ex As Exception
                If errMsgOn Then
                    Const errStr As String = _
                        ";RhRG`G_uBPPoq\Pujjt@WA>co?xMEgj\_imQUbDh]T["
                    MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Overwrites msgDateTime with the current local time; callers can invoke it again after
    ''' construction to restamp an existing ID.
    ''' </summary>
    Friend Sub DateTimeStamp()
        msgDateTime = Now
    End Sub


End Class


''' <summary>
''' Has no constructor, so regStat starts at 0 and keyID and pwd read as empty until they are
''' assigned.
''' </summary>
Friend Class LoginRequest

    Private mRegStat As Integer

    ' Registration status
    Friend Overloads Property regStat() As Integer
        Get
            Return mRegStat
        End Get

        Set(ByVal value As Integer)
            mRegStat = value
        End Set
    End Property

    Private mKeyID As String
    ' client's login or keyID
    Friend Overloads Property keyID() As String
        Get
            If mKeyID Is Nothing Then mKeyID = String.Empty
            Return mKeyID
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mKeyID = String.Empty
            Else
                mKeyID = value
            End If
        End Set
    End Property

    Private mPwd As String
    ' user password
    Friend Overloads Property pwd() As String
        Get
            If mPwd Is Nothing Then mPwd = String.Empty
            Return mPwd
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mPwd = String.Empty
            Else
                mPwd = value
            End If
        End Set
    End Property

End Class

''' <summary>
''' Has no constructor; regStat starts at 0, keyID and note read as empty, and result holds the
''' default value of ResultType.
''' </summary>
Friend Class LoginResponse

    Private mRegStat As Integer

    ' Registration status
    Friend Overloads Property regStat() As Integer
        Get
            Return mRegStat
        End Get

        Set(ByVal value As Integer)
            mRegStat = value
        End Set
    End Property

    Private mKeyID As String
    ' client's login or keyID
    Friend Overloads Property keyID() As String
        Get
            If mKeyID Is Nothing Then mKeyID = String.Empty
            Return mKeyID
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mKeyID = String.Empty
            Else
                mKeyID = value
            End If
        End Set
    End Property

    Private mResult As ResultType
    Friend Overloads Property result() As ResultType
        Get
            Return mResult
        End Get
        Set(ByVal value As ResultType)
            mResult = value
        End Set
    End Property


    Private mNote As String
    Friend Overloads Property note() As String
        Get
            If mNote Is Nothing Then mNote = String.Empty
            Return mNote
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mNote = String.Empty
            Else
                mNote = value
            End If
        End Set
    End Property

End Class

Friend Class SendRequest

    Private mReceiverList As ID()
    ''' <summary>
    ''' The setter stores the array reference it receives, so later changes to that array show
    ''' through here, and the property stays Nothing until it is set.
    ''' </summary>
    Friend Overloads Property receiverList() As ID()
        Get
            Return mReceiverList
        End Get
        Set(ByVal value As ID())
            mReceiverList = value
        End Set
    End Property

    Private mContent As String
    Friend Overloads Property content() As String
        Get
            If mContent Is Nothing Then mContent = String.Empty
            Return mContent
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mContent = String.Empty
            Else
                mContent = value
            End If
        End Set
    End Property

End Class

Friend Class MemberStatus

    Private mUserID As ID
    ''' <summary>
    ''' Holds the given ID reference without copying it; use the ID copy constructor first if an
    ''' independent snapshot is needed.
    ''' </summary>
    Friend Overloads Property userID() As ID
        Get
            Return mUserID
        End Get
        Set(ByVal value As ID)
            mUserID = value
        End Set
    End Property

    Private mResult As ResultType
    Friend Overloads Property result() As ResultType
        Get
            Return mResult
        End Get
        Set(ByVal value As ResultType)
            mResult = value
        End Set
    End Property


    Private mNote As String
    Friend Overloads Property note() As String
        Get
            If mNote Is Nothing Then mNote = String.Empty
            Return mNote
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mNote = String.Empty
            Else
                mNote = value
            End If
        End Set
    End Property

End Class

Friend Class SendResponse

    Private mReceiverList As MemberStatus()
    ''' <summary>
    ''' Stores the MemberStatus array by reference and may be Nothing until it is assigned.
    ''' </summary>
    Friend Overloads Property receiverList() As MemberStatus()
        Get
            Return mReceiverList
        End Get
        Set(ByVal value As MemberStatus())
            mReceiverList = value
        End Set
    End Property

End Class

''' <summary>
''' Comtains the information about an Accept or Refuse list entry
''' </summary>
''' <remarks></remarks>
Friend Class clsAccessList

    Private mFrIP As String
    ''' <summary>
    ''' frIP and toIP are kept as text; nothing parses them as addresses or checks that frIP comes
    ''' before toIP.
    ''' </summary>
    Friend Overloads Property frIP() As String
        Get
            If mFrIP Is Nothing Then mFrIP = String.Empty
            Return mFrIP
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mFrIP = String.Empty
            Else
                mFrIP = value
            End If
        End Set
    End Property

    Private mToIP As String
    Friend Overloads Property toIP() As String
        Get
            If mToIP Is Nothing Then mToIP = String.Empty
            Return mToIP
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mToIP = String.Empty
            Else
                mToIP = value
            End If
        End Set
    End Property

    Private mHostName As String
    Friend Overloads Property hostName() As String
        Get
            If mHostName Is Nothing Then mHostName = String.Empty
            Return mHostName
        End Get

        Set(ByVal value As String)
            If value Is Nothing Then
                mHostName = String.Empty
            Else
                mHostName = value
            End If
        End Set
    End Property

    Private mEntryOpt As Integer
    ''' <summary>
    ''' A plain Integer flag with no range check; both constructors default it to 0.
    ''' </summary>
    Friend Overloads Property entryOpt() As Integer
        Get
            Return mEntryOpt
        End Get
        Set(ByVal value As Integer)
            mEntryOpt = value
        End Set
    End Property

    ''' <summary>
    ''' Sets all fields explicitly, giving an entry with empty addresses and host name and entryOpt
    ''' 0.
    ''' </summary>
    Friend Sub New()
        Try
            frIP = String.Empty
            toIP = String.Empty
            hostName = String.Empty
            entryOpt = 0

        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    "bw^Ij?_v=WIaOHmvxTVahLFi@BU=;<ko;SXxf;Ut>My]gYN>Eb<QkPz]b["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' A Nothing source produces the same empty entry as the default constructor. The Exit Sub
    ''' returns before the With block, which would otherwise dereference Nothing.
    ''' </summary>
    Friend Sub New(ByVal accessEntry As clsAccessList)
        Try
            If accessEntry Is Nothing Then
                frIP = String.Empty
                toIP = String.Empty
                hostName = String.Empty
                entryOpt = 0
                Exit Sub
            End If

            With accessEntry
                frIP = .frIP.Trim
                toIP = .toIP.Trim
                hostName = .hostName.Trim
                entryOpt = .entryOpt
            End With
        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    "bw^Ij?_v=WIaOHmvxTVahLFi@BU=;<ko;SXxf;Ut>My]gYN>Eb<QkPz]b["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try

    End Sub
End Class

Friend Class PrefSubject
    Private mName As String
    Friend Overloads Property name() As String
        Get
            If mName Is Nothing Then mName = String.Empty
            Return mName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mName = String.Empty
            Else
                mName = value
            End If
        End Set
    End Property

    Private mDesc As String
    Friend Overloads Property desc() As String
        Get
            If mDesc Is Nothing Then mDesc = String.Empty
            Return mDesc
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mDesc = String.Empty
            Else
                mDesc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears both strings so a new PrefSubject reads as empty rather than relying on the lazy
    ''' getters.
    ''' </summary>
    Friend Sub New()
        Try
            name = String.Empty
            desc = String.Empty

        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    "[YxRVg_qsH=`HjtvtQyzYOqUxmykWzeSNyNmuWLJQfEl;]dAawGWm][["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try

    End Sub
End Class

'accept user, refuse user
Friend Class clsAccessPrefs

    Private mAcceptListEnable As Boolean
    Friend Overloads Property acceptListEnable() As Boolean
        Get
            Return mAcceptListEnable
        End Get
        Set(ByVal value As Boolean)
            mAcceptListEnable = value
        End Set
    End Property

    Private mRefuseListEnable As Boolean
    Friend Overloads Property refuseListEnable() As Boolean
        Get
            Return mRefuseListEnable
        End Get
        Set(ByVal value As Boolean)
            mRefuseListEnable = value
        End Set
    End Property


    Private mAcceptList As clsAccessList()
    ''' <summary>
    ''' Both list properties start as Nothing rather than as empty arrays, so callers must check for
    ''' Nothing before using Length or indexing.
    ''' </summary>
    Friend Overloads Property acceptList() As clsAccessList()
        Get
            Return mAcceptList
        End Get

        Set(ByVal value As clsAccessList())
            mAcceptList = value
        End Set
    End Property

    Private mRefuseList As clsAccessList()
    Friend Overloads Property refuseList() As clsAccessList()
        Get
            Return mRefuseList
        End Get
        Set(ByVal value As clsAccessList())
            mRefuseList = value
        End Set
    End Property

    ''' <summary>
    ''' Both filters start disabled and both lists start as Nothing.
    ''' </summary>
    Friend Sub New()
        Try
            acceptListEnable = False
            refuseListEnable = False
            acceptList = Nothing
            refuseList = Nothing

        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    "k[l]PRpoaQGXRuyauLLSnRowQyD<QDpRhpqYjNHVq^Fwgid\HEZ]PF@IT]y["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds a deep copy: new arrays are allocated and every element is cloned, so editing the
    ''' copy's entries does not touch the source's entries.
    ''' </summary>
    Friend Sub New(ByVal accessPrefObject As clsAccessPrefs)
        Dim x As Integer
        Try
            If accessPrefObject Is Nothing Then
                acceptListEnable = False
                refuseListEnable = False
                acceptList = Nothing
                refuseList = Nothing
                Exit Sub
            End If

            With accessPrefObject
                acceptListEnable = .acceptListEnable
                refuseListEnable = .refuseListEnable
                ' Both lists are reset to Nothing before copying, so a source list that is Nothing
                ' stays Nothing in the copy.
                acceptList = Nothing
                refuseList = Nothing
                If .acceptList IsNot Nothing Then
                    ' VB array bounds are upper indexes, so Length - 1 gives the right size. A
                    ' source of length 3 declares newList(2) with three slots, and a length of 0
                    ' declares newList(-1), an empty array the loop skips.
                    Dim newList(.acceptList.Length - 1) _
                        As clsAccessList
                    acceptList = newList
                    For x = 0 To .acceptList.Length - 1
                        ' Each element goes through the clsAccessList copy constructor, so a
                        ' Nothing element in the source becomes an empty entry rather than
                        ' Nothing.
                        acceptList(x) = New clsAccessList(.acceptList(x))
                    Next
                End If

                If .refuseList IsNot Nothing Then
                    ' The refuse list follows the same sizing and element cloning as the accept
                    ' list above, but uses its own array.
                    Dim newList(.refuseList.Length - 1) _
                        As clsAccessList
                    refuseList = newList
                    For x = 0 To .refuseList.Length - 1
                        refuseList(x) = New clsAccessList(.refuseList(x))
                    Next
                End If
            End With
        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    "k[l]PRpoaQGXRuyauLLSnRowQyD<QDpRhpqYjNHVq^Fwgid\HEZ]PF@IT]y["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try

    End Sub
End Class

Friend Class Preferences
    'access preferences
    Private mAccessPrefs As clsAccessPrefs
    ''' <summary>
    ''' Holds the clsAccessPrefs reference as assigned; both constructors fill it, so it is Nothing
    ''' only if a caller sets it that way.
    ''' </summary>
    Friend Overloads Property accessPrefs() As clsAccessPrefs
        Get
            Return mAccessPrefs
        End Get
        Set(ByVal value As clsAccessPrefs)
            mAccessPrefs = value
        End Set
    End Property

    Friend Sub New()
        Try
            ' A new Preferences always gets its own clsAccessPrefs, with both filters disabled and
            ' both lists Nothing.
            accessPrefs = New clsAccessPrefs

        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    "[XaVZvELP^wsg`rYdDNL`jyjjBD^EmlOFLARd@;aXiRU<UGqNdM`b]v["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try

    End Sub

    Friend Sub New(ByVal PrefObject As Preferences)
        Try
            ' A Nothing source yields the same defaults as the default constructor instead of
            ' raising.
            If PrefObject Is Nothing Then
                accessPrefs = New clsAccessPrefs
                Exit Sub
            End If

            ' Delegates the deep copy to clsAccessPrefs. If the source's accessPrefs is Nothing,
            ' that constructor returns default preferences rather than failing.
            accessPrefs = New clsAccessPrefs(PrefObject.accessPrefs)

        Catch ex As Exception
            If errMsgOn Then
                Const errStr As String = _
                    "[XaVZvELP^wsg`rYdDNL`jyjjBD^EmlOFLARd@;aXiRU<UGqNdM`b]v["
                MessageBox.Show(Decrypt(errStr, String.Empty, String.Empty, Nothing) & ex.Message)
            End If
        End Try

    End Sub
End Class

Friend Class OnlineListRequest
    Private mLocalUpdate As Boolean
    ''' <summary>
    ''' Has no constructor, so localUpdate is False and userPrefs is Nothing until they are
    ''' assigned.
    ''' </summary>
    Friend Overloads Property localUpdate() As Boolean
        Get
            Return mLocalUpdate
        End Get
        Set(ByVal value As Boolean)
            mLocalUpdate = value
        End Set
    End Property

    Private mUserPrefs As Preferences
    ''' <summary>
    ''' Stores the Preferences reference without copying; use the Preferences copy constructor for
    ''' an independent snapshot.
    ''' </summary>
    Friend Overloads Property userPrefs() As Preferences
        Get
            Return mUserPrefs
        End Get
        Set(ByVal value As Preferences)
            mUserPrefs = value
        End Set
    End Property

End Class

Friend Class OnlineListResponse
    Private mLocalUpdate As Boolean
    Friend Overloads Property localUpdate() As Boolean
        Get
            Return mLocalUpdate
        End Get
        Set(ByVal value As Boolean)
            mLocalUpdate = value
        End Set
    End Property


    Private mOnlineList As ID()
    ''' <summary>
    ''' Stores the ID array by reference and may be Nothing; its elements are not copied.
    ''' </summary>
    Friend Overloads Property onlineList() As ID()
        Get
            Return mOnlineList
        End Get
        Set(ByVal value As ID())
            mOnlineList = value
        End Set
    End Property

End Class

Friend Class ListUpdateRequest

    Private mAddEntryList As ID()
    ''' <summary>
    ''' The add and remove arrays are independent, and nothing here prevents the same ID from
    ''' appearing in both.
    ''' </summary>
    Friend Overloads Property addEntryList() As ID()
        Get
            Return mAddEntryList
        End Get
        Set(ByVal value As ID())
            mAddEntryList = value
        End Set
    End Property

    Private mRemoveEntryList As ID()
    Friend Overloads Property removeEntryList() As ID()
        Get
            Return mRemoveEntryList
        End Get
        Set(ByVal value As ID())
            mRemoveEntryList = value
        End Set
    End Property

End Class

Friend Class ListUpdateResponse

    Private mResult As ResultType
    ''' <summary>
    ''' Has no constructor, so result holds the default value of ResultType and note reads as empty
    ''' until assigned.
    ''' </summary>
    Friend Overloads Property result() As ResultType
        Get
            Return mResult
        End Get
        Set(ByVal value As ResultType)
            mResult = value
        End Set
    End Property


    Private mNote As String
    Friend Overloads Property note() As String
        Get
            If mNote Is Nothing Then mNote = String.Empty
            Return mNote
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mNote = String.Empty
            Else
                mNote = value
            End If
        End Set
    End Property

End Class

Friend Class ConfigUpdateRequest

    Private mConfig As String()
    ''' <summary>
    ''' Unlike the scalar String properties, this String array has no Nothing guard and is stored by
    ''' reference.
    ''' </summary>
    Friend Overloads Property config() As String()
        Get
            Return mConfig
        End Get
        Set(ByVal value As String())
            mConfig = value
        End Set
    End Property

End Class

Friend Class ConfigUpdateResponse

    Private mResult As ResultType
    ''' <summary>
    ''' Like ListUpdateResponse, result starts at the default value of ResultType and note reads as
    ''' empty until assigned.
    ''' </summary>
    Friend Overloads Property result() As ResultType
        Get
            Return mResult
        End Get
        Set(ByVal value As ResultType)
            mResult = value
        End Set
    End Property


    Private mNote As String
    Friend Overloads Property note() As String
        Get
            If mNote Is Nothing Then mNote = String.Empty
            Return mNote
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mNote = String.Empty
            Else
                mNote = value
            End If
        End Set
    End Property

End Class

''' <summary>
''' Has no constructor, so msgNumber is 0 and msgDateTime holds the DateTime default until set;
''' unlike ID, nothing stamps the time automatically.
''' </summary>
Friend Class DispMessage
    Private mMsgNumber As Integer
    Friend Overloads Property msgNumber() As Integer
        Get
            Return mMsgNumber
        End Get
        Set(ByVal value As Integer)
            mMsgNumber = value
        End Set
    End Property

    Private mMsgSender As String
    ''' <summary>
    ''' msgSender and msgContent keep the same Nothing-to-empty guards, so displaying them never
    ''' requires a Nothing check.
    ''' </summary>
    Friend Overloads Property msgSender() As String
        Get
            If mMsgSender Is Nothing Then mMsgSender = String.Empty
            Return mMsgSender
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mMsgSender = String.Empty
            Else
                mMsgSender = value
            End If
        End Set
    End Property

    Private mMsgContent As String
    Friend Overloads Property msgContent() As String
        Get
            If mMsgContent Is Nothing Then mMsgContent = String.Empty
            Return mMsgContent
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mMsgContent = String.Empty
            Else
                mMsgContent = value
            End If
        End Set
    End Property

    Private mMsgDateTime As DateTime
    Friend Overloads Property msgDateTime() As DateTime
        Get
            Return mMsgDateTime
        End Get
        Set(ByVal value As DateTime)
            mMsgDateTime = value
        End Set
    End Property
End Class
