Option Explicit On

Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Microsoft.Win32

Module modMessenger

    ' Held while this copy runs (see Main's single-instance check).
    Private instanceLock As FileStream

    ' ========== Public Form Data ==========
    Friend winAccList As frmAccessList
    Friend winConList As frmConnectionList
    Friend winMsgDisp As frmMessageDisplay
    Friend winFlash As frmFlash

    ' ========== Local Data ==========
    Private mgsWinPath As String
    Friend Property gsWinPath() As String
        Get
            If mgsWinPath Is Nothing Then
                mgsWinPath = String.Empty
            End If
            Return mgsWinPath
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsWinPath = String.Empty
            Else
                mgsWinPath = value
            End If
        End Set
    End Property

    Private mgsSysPath As String
    Friend Property gsSysPath() As String
        Get
            If mgsSysPath Is Nothing Then
                mgsSysPath = String.Empty
            End If
            Return mgsSysPath
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsSysPath = String.Empty
            Else
                mgsSysPath = value
            End If
        End Set
    End Property

    Private mgsComputerName As String
    Friend Property gsComputerName() As String
        Get
            If mgsComputerName Is Nothing Then
                mgsComputerName = String.Empty
            End If
            Return mgsComputerName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsComputerName = String.Empty
            Else
                mgsComputerName = value
            End If
        End Set
    End Property

    Private mgsUserName As String
    Friend Property gsUserName() As String
        Get
            If mgsUserName Is Nothing Then
                mgsUserName = String.Empty
            End If
            Return mgsUserName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsUserName = String.Empty
            Else
                mgsUserName = value
            End If
        End Set
    End Property

    Private mgsJInstallDay As String
    Friend Property gsJInstallDay() As String
        Get
            If mgsJInstallDay Is Nothing Then
                mgsJInstallDay = String.Empty
            End If
            Return mgsJInstallDay
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsJInstallDay = String.Empty
            Else
                mgsJInstallDay = value
            End If
        End Set
    End Property

    ' ========== Local App Data ==========
    Private mgsProduct As String
    Friend Property gsProduct() As String
        Get
            If mgsProduct Is Nothing Then
                mgsProduct = String.Empty
            End If
            Return mgsProduct
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsProduct = String.Empty
            Else
                mgsProduct = value
            End If
        End Set
    End Property

    Private mgsVersion As String
    Friend Property gsVersion() As String
        Get
            If mgsVersion Is Nothing Then
                mgsVersion = String.Empty
            End If
            Return mgsVersion
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsVersion = String.Empty
            Else
                mgsVersion = value
            End If
        End Set
    End Property

    Private mgsMajor As String
    Friend Property gsMajor() As String
        Get
            If mgsMajor Is Nothing Then
                mgsMajor = String.Empty
            End If
            Return mgsMajor
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsMajor = String.Empty
            Else
                mgsMajor = value
            End If
        End Set
    End Property

    Private mgsMinor As String
    Friend Property gsMinor() As String
        Get
            If mgsMinor Is Nothing Then
                mgsMinor = String.Empty
            End If
            Return mgsMinor
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsMinor = String.Empty
            Else
                mgsMinor = value
            End If
        End Set
    End Property

    Private mgsRevision As String
    Friend Property gsRevision() As String
        Get
            If mgsRevision Is Nothing Then
                mgsRevision = String.Empty
            End If
            Return mgsRevision
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsRevision = String.Empty
            Else
                mgsRevision = value
            End If
        End Set
    End Property

    Private mHomeSite As String
    Friend Property homeSite() As String
        Get
            If mHomeSite Is Nothing Then
                mHomeSite = String.Empty
            End If
            Return mHomeSite
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mHomeSite = String.Empty
            Else
                mHomeSite = value
            End If
        End Set
    End Property

    Private mAppName As String
    Friend Property appName() As String
        Get
            If mAppName Is Nothing Then
                mAppName = String.Empty
            End If
            Return mAppName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mAppName = String.Empty
            Else
                mAppName = value
            End If
        End Set
    End Property

    Private mAppVersion As String
    Friend Property appVersion() As String
        Get
            If mAppVersion Is Nothing Then
                mAppVersion = String.Empty
            End If
            Return mAppVersion
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mAppVersion = String.Empty
            Else
                mAppVersion = value
            End If
        End Set
    End Property

    Friend Property appLoginCount() As Integer

    Private mPassHint As String
    Friend Property passHint() As String
        Get
            If mPassHint Is Nothing Then
                mPassHint = String.Empty
            End If
            Return mPassHint
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mPassHint = String.Empty
            Else
                mPassHint = value
            End If
        End Set
    End Property

    Private mAppPass As String
    Friend Property appPass() As String
        Get
            If mAppPass Is Nothing Then
                mAppPass = String.Empty
            End If
            Return mAppPass
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mAppPass = String.Empty
            Else
                mAppPass = value
            End If
        End Set
    End Property

    Private mRegPass As String
    Friend Property regPass() As String
        Get
            If mRegPass Is Nothing Then
                mRegPass = String.Empty
            End If
            Return mRegPass
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mRegPass = String.Empty
            Else
                mRegPass = value
            End If
        End Set
    End Property

    Private mLoginName As String
    Friend Property loginName() As String
        Get
            If mLoginName Is Nothing Then
                mLoginName = String.Empty
            End If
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

    Private mServerPass As String
    Friend Property serverPass() As String
        Get
            If mServerPass Is Nothing Then
                mServerPass = String.Empty
            End If
            Return mServerPass
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mServerPass = String.Empty
            Else
                mServerPass = value
            End If
        End Set
    End Property

    Friend Property gbTrialPeriod() As Boolean

    Friend Property gbTrialRun() As Boolean

    Friend Property gbTrialExpired() As Boolean

    Friend Property errMsgOn() As Boolean

    Friend Property maxSeconds() As Integer

    Friend Property timeCount() As Integer

    Friend Property msgEncrypt() As Boolean

    Friend Property busy() As Boolean

    Friend Property regBusy() As Boolean

    Friend Property msgDispBusy() As Boolean

    Friend Property listUpdateBusy() As Boolean

    Friend Property onlineListBusy() As Boolean

    Friend Property serverListBusy() As Boolean

    Friend Property onlineListPopupBusy() As Boolean

    Friend Property lastMsgUndoEntry() As Boolean

    Friend Property lastReplyUndoEntry() As Boolean

    Friend Property msgDispLimit() As Integer

    Friend Property statDispLimit() As Integer

    Friend Property lastRunMode() As Integer

    Friend Property giDaysLeft() As Integer

    Friend Property giLastValue() As Integer

    Friend Property serverConnection() As ConnectionServer()

    Friend Property serverListIndex() As Integer

    Friend Property serverListCount() As Integer

    Friend Property disconnectServer() As Boolean()

    Friend Property maxAcceptLimit() As Integer

    Friend Property maxRequestLimit() As Integer

    Friend Property remoteServerList() As ServerID()

    Friend Property remoteServerIndex() As Integer

    Friend Property remoteServer() As ServerID

    Friend Property localServer() As ServerID

    Private mHostName As String
    Friend Property hostName() As String
        Get
            If mHostName Is Nothing Then
                mHostName = String.Empty
            End If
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

    Friend Property chatPort() As Integer

    Friend Property extraPort() As Integer

    Friend Property remotePort() As Integer

    ' ========== Local App Data ==========
    Friend Const TYPING_TIMEOUT_VALUE As Integer = 3

    Friend Property giMsgInputUndoIndex() As Integer

    Friend Property giMsgInputCurrentKey() As Integer

    Friend Property giMsgInputPreviousKey() As Integer

    Friend Property gbMsgInputUndoRedoOps() As Boolean

    Friend Property gbMsgInputIsKeyTyped() As Boolean

    Friend Property gbMsgInputNewUndoEntry() As Boolean

    Friend Property msgInputUndoEntry() As UndoEntry

    Friend Property msgInputUndoList() As clsUndoList

    Friend Property giReplyUndoIndex() As Integer

    Friend Property giReplyCurrentKey() As Integer

    Friend Property giReplyPreviousKey() As Integer

    Friend Property gbReplyUndoRedoOps() As Boolean

    Friend Property gbReplyIsKeyTyped() As Boolean

    Friend Property gbReplyNewUndoEntry() As Boolean

    Friend Property replyUndoEntry() As UndoEntry

    Friend Property replyUndoList() As clsUndoList

    Friend Property giObjectID() As Integer

    Friend Property giTypingTime() As Integer

    Friend Property gbTypingStart() As Boolean

    Friend Property giTypingID() As Integer

    Friend Property gbKeyPress() As Boolean

    Friend Property gbKeyType() As Boolean()

    Friend Property gbNewUndoEntry() As Boolean()

    Friend Property giCurrentKey() As Integer()

    Friend Property giLastKey() As Integer()

    Friend Property giTextBlockID() As Integer

    Friend Property giCursorPos() As Integer

    Friend Property giBackupSelStart() As Integer

    Friend Property giBackupSelLength() As Integer

    Private mgsCopyBuffer As String
    Friend Property gsCopyBuffer() As String
        Get
            If mgsCopyBuffer Is Nothing Then
                mgsCopyBuffer = String.Empty
            End If
            Return mgsCopyBuffer
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mgsCopyBuffer = String.Empty
            Else
                mgsCopyBuffer = value
            End If
        End Set
    End Property

    Friend Property isBusy() As Boolean

    Friend Property mreConnect() As ManualResetEvent

    ' ========== Global App Data ==========
    Friend Property dispMsg() As DispMessage

    Public Property localAddress() As IPAddress

    Friend Property linkServerList() As ID()

    Friend Property senderList() As ID()

    Friend Property onlineList() As ID()

    Friend Property chatList() As ID()

    Friend Property activeChatList() As ID()

    Friend Property chatListOnly() As Boolean

    Friend Property serverMode() As Boolean

    Public Property appExit() As Boolean

    Friend Property winServer() As frmMessenger

    Private mRemotePass As String
    Friend Property remotePass() As String
        Get
            If mRemotePass Is Nothing Then
                mRemotePass = String.Empty
            End If
            Return mRemotePass
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mRemotePass = String.Empty
            Else
                mRemotePass = value
            End If
        End Set
    End Property

    Friend Property disconnectClient() As Boolean()

    Friend Property clientListIndex() As Integer

    Friend Property clientListCount() As Integer

    Friend Property clientIP() As IPAddress

    Friend Property clientConnection() As ConnectionClient()

    Friend Property serverPrefs() As Preferences

    Friend Property winClient() As frmMessenger

    ' ========== Class Methods ==========
    <STAThread()> _
    Friend Sub Main()
        Dim sReg As String
        Dim sResult As String
        Dim arrCount As Integer
        Dim startPos As Integer
        Dim startPos1 As Integer
        Dim endPos As Integer
        Dim endPos1 As Integer
        Dim lngFileLen As Integer
        Dim gbSetIP As Boolean
        Dim sInput As String
        Dim builder As System.Text.StringBuilder
        Dim sReadVal As String
        Dim sLastRunMode As String
        Dim endLastRunMode As String
        Dim sPassHint As String
        Dim endPassHint As String
        Dim sAppPass As String
        Dim endAppPass As String

        ' Verify no other instance of Instant Messenger is currently running. If another instance is running, exit singly instance application.
        ' The current process is the process currently installed on the system that is processing information from the application
        ' currently running. The MachineName value is the name of the computer on which this process is currently running. The
        ' ProcessName value is the name of this process. It is not necessary to invoke Close or Dispose for Windows processes, as the
        ' system automatically releases process resources.

        sLastRunMode = Hash("<LastRunMode>")
        endLastRunMode = Hash("</LastRunMode>")
        sPassHint = Hash("<PassHint>")
        endPassHint = Hash("</PassHint>")
        sAppPass = Hash("<AppPass>")
        endAppPass = Hash("</AppPass>")

        Try
            Dim machineName As String
            Dim moduleName As String
            Dim arrProcess() As Process

            ' Home Site string conversion call.
            Dim sString As String
            Dim sDecKey As String
            sString = "cMroby?fXVixSGxXzO`aXgfRJ>Vv=Nr@XCUNm[]Fdn]lU>h[]"
            homeSite = Decrypt(sString, String.Empty, String.Empty, sDecKey)

            ' App Name string conversion call.
            sString = "eIopmZ]DubgNLx@JEe[zYfTnaD`Ya?xYOc]?[LLFesdxgco]R["
            appName = Decrypt(sString, String.Empty, String.Empty, sDecKey)

            ' App Product string conversion call.
            sString = "kGI@J[@fk`>DoGMG?sUrDUJwm]r["
            gsProduct = Decrypt(sString, String.Empty, String.Empty, sDecKey)

            ' App Version string conversion call.
            sString = "=b`vehTUsrfvYLUifqh]n["
            gsVersion = Decrypt(sString, String.Empty, String.Empty, sDecKey)

            ' App Major string conversion call.
            sString = "kws@@OVcngX@LkzMw]g["
            gsMajor = Decrypt(sString, String.Empty, String.Empty, sDecKey)

            ' App Minor string conversion call.
            sString = "kYBvedb<qfWQyKoRv]K["
            gsMinor = Decrypt(sString, String.Empty, String.Empty, sDecKey)

            ' App Revision string conversion call.
            sString = "KzXH[Pewt[aKFrk[h]c["
            gsRevision = Decrypt(sString, String.Empty, String.Empty, sDecKey)

            ' Set the Error Message popup switch to defaulted flag.
            errMsgOn = False

            ' App Max Seconds conversion call.
            sString = "GW<Yj]Vb]]UXpoHvvGj]K["
            sString = Decrypt(sString, String.Empty, String.Empty, sDecKey)
            maxSeconds = If(IsNumeric(sString), CInt(sString), 3600)

            ' Initialize the error time-out time-count value.
            timeCount = 0

            Try
                machineName = Process.GetCurrentProcess().MachineName
                moduleName = Process.GetCurrentProcess().ProcessName

                ' Verify that the name of this module is the program's own assembly name.
                If Not String.Equals(moduleName, Reflection.Assembly.GetExecutingAssembly().GetName().Name) Then
                    Environment.Exit(Environment.ExitCode)
                End If

                ' Get a list of all processes (Not just the property of this Instant Messenger session).
                arrProcess = Process.GetProcessesByName(moduleName, machineName)

                ' If there is more than one instance of this process running, then shut off this instance.
                If arrProcess.Length > 1 Then
                    Environment.Exit(Environment.ExitCode)
                End If

                ' Mono lists the other copies under its runtime's name, so each copy also holds a
                ' lock in the temp folder while it runs; a copy that can't take it shuts off.
                instanceLock = New FileStream(Path.Combine(Path.GetTempPath(), moduleName & ".lock"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
                Try
                    instanceLock.Lock(0, 1)
                Catch exLock As IOException
                    Environment.Exit(Environment.ExitCode)
                End Try
            Catch ex As Exception
                ' Error getting list of processes.
            End Try

            ' Save important version information.
            appVersion = gsVersion
            configFile = "config.sim"
            msgEncrypt = False

            ' Start off initializing flags and setting the form-control-button-list to an available state.
            busy = False
            regBusy = False
            accessListBusy = False
            conListBusy = False
            serverListBusy = False
            gbSetIP = False

            ' Set Registration data options to default values.
            gbTrialRun = True
            gbTrialExpired = True

            ' Registry string conversion call.
            sString = ";pa@>M;sMwJZdQD_su@paivutS`sGU;cIFcCbztFfHFer^fPWPXjl]m["
            sReg = String.Intern(Decrypt(sString, String.Empty, String.Empty, sDecKey))

            ' Registry string conversion call.
            sString = "KlI`K^hKjBdLaANmmITeeto<XzccVI?xEkCO\`^lhwVQt>mYEvRiOGL>f=pcOQVg^]]fA?kUs]g["
            sResult = Decrypt(sString, String.Empty, String.Empty, sDecKey)

            ' Registry string conversion call.
            sString = "wY>PLs^XpqxxyIhdpbA?aAu]f["
            sInput = Decrypt(sString, String.Empty, String.Empty, sDecKey)

            If GetKeyValue(Registry.CurrentUser, sResult, sInput, sReadVal) Then
                If sReadVal.Length = 0 Then
                    ' If the "Password" key in the "Registry Options\Registration" folder is empty, then default to last save registration password.
                    regPass = sReg
                Else
                    regPass = String.Intern(Decrypt(sReadVal, String.Empty, homeSite, sDecKey))
                    If sReadVal.Length = 0 Then
                        ' Found the registration password, but the stored value is empty so default to last save registration password.
                        regPass = sReg
                    End If
                End If
            Else
                ' Failed to find the registration password, so just default to last save registration password.
                regPass = sReg
            End If

            ' Check the registry for either demo or full product registration in this order.
            GetRegData()

            If Not gbRegValid AndAlso Not gbTrialPeriod Then
                Environment.Exit(Environment.ExitCode)
            End If

            If gbRegValid = True Then
                ' Get the local Key ID.
                localKeyID = GetKeyID()

                If localKeyID.Trim().Length = 0 Then
                    Environment.Exit(Environment.ExitCode)
                End If
            End If

            ' Start Flash screen turned on.
            Try
                ' Flash Wait conversion call.
                sString = "hf^C?hQj?=grQ`SoF;nWWKXgR<rn_B\AkAVsh?khyxqHmidgV_R]w["
                winFlash = New frmFlash
                With winFlash
                    .StartPosition = FormStartPosition.CenterScreen
                    .labFlash.Text = Decrypt(sString, String.Empty, String.Empty, sDecKey)
                    .Show()
                End With
            Catch ex As Exception
                ' Do nothing at this time.
            End Try

            ' Set flag to reset the event to the non-signaled state after blocking.
            mreConnect = New ManualResetEvent(False)

            ' The default client mode is running in client mode.
            lastRunMode = 0

            ' Set the default extra port # to 52426 and the remote host port to zero.
            extraPort = 52426
            remotePort = 0

            ' Reset object ID to zero.
            giObjectID = 0

            ' Set the maximum connection request limit.
            maxRequestLimit = Integer.MaxValue

            ' Set the maximum connection accept limit.
            maxAcceptLimit = Integer.MaxValue

            ' Initialize the remote server index to none.
            remoteServerIndex = -1

            ' Initialize new preferences object.
            serverPrefs = New Preferences()

            ' Initialize server preferences list.
            clientPrefs = New Preferences()

            ' Initialize preferences access list options
            accessPrefs = New clsAccessPrefs()

            ' Initialize remote pass to empty state.
            remotePass = String.Empty

            ' Initialize server pass to empty state.
            serverPass = String.Empty

            ' Initialize remote provider array to Nothing.
            remoteServerList = Nothing

            ' Initialize new local server object to Nothing.
            localServer = Nothing

            ' Initialize new remote server object to Nothing.
            remoteServer = Nothing

            ' Initialize connection server list to empty.
            serverConnection = Nothing

            ' Set initial server list count to zero.
            serverListCount = 0

            ' Initialize new display message object.
            dispMsg = New DispMessage()

            ' Initialize busy flags to false.
            msgDispBusy = False
            listUpdateBusy = False
            onlineListBusy = False
            onlineListPopupBusy = False
            lastMsgUndoEntry = False
            lastReplyUndoEntry = False

            ' Delete access list form if still no longer available.
            winAccList = Nothing

            ' Delete connect list form if still no longer available.
            winConList = Nothing

            ' Initialize the accepted and denied access list to Nothing.
            acceptOnlyList = Nothing
            lockOutList = Nothing

            ' Initialize chat or online list mode to online list display.
            chatListOnly = False

            ' Initialize message and status display lines to the maximum reasonable count.
            msgDispLimit = 1000000
            statDispLimit = 1000000

            ' Set default device resolution window at first execution.
            appX = 800
            appY = 608
            appPosX = (Screen.PrimaryScreen.WorkingArea.Width - appX) \ 2
            appPosY = (Screen.PrimaryScreen.WorkingArea.Height - appY) \ 2
            panMainX = 792
            panMainY = 533
            panMsgX = 375
            panMsgY = 498
            panSelX = 407
            panSelY = 498
            panStatusX = 407
            panStatusY = 264
            panListX = 407
            panListY = 231
            gbxChatListX = 196
            gbxChatListY = 232
            gbxOnlineListX = 196
            gbxOnlineListY = 232

            ' ========== SERVER DISPLAY INFO SECTION ==========
            svrMaxWin = False
            svrLeft = appPosX
            svrTop = appPosY
            svrWidth = appX
            svrHeight = appY
            svrPanMainWidth = panMainX
            svrPanMainHeight = panMainY
            svrPanMsgWidth = panMsgX
            svrPanMsgHeight = panMsgY
            svrMsgDispWidth = 367
            svrMsgDispHeight = 330
            svrMsgDispWW = True
            svrMsgInputWidth = 367
            svrMsgInputHeight = 160
            svrMsgInputWW = True

            svrPanSelWidth = panSelX
            svrPanSelHeight = panSelY
            svrPanStatWidth = panStatusX
            svrPanStatHeight = panStatusY

            svrListIndex = remoteServerIndex
            svrPanListWidth = panListX
            svrPanListHeight = panListY
            svrChatWidth = gbxChatListX
            svrChatHeight = gbxChatListY
            svrOnlineWidth = gbxOnlineListX
            svrOnlineHeight = gbxOnlineListY

            svrStatMsgIndex = 0
            svrStatTimeIndex = 1
            svrStatDateIndex = 2
            svrStatMsgWidth = 304
            svrStatTimeWidth = 75
            svrStatDateWidth = 80

            svrChatUsrNameIndex = 0
            svrChatUsrHostIndex = 1
            svrChatUsrIPIndex = 2
            svrChatSvrNameIndex = 3
            svrChatSvrHostIndex = 4
            svrChatSvrIPIndex = 5
            svrChatUsrNameWidth = 100
            svrChatUsrHostWidth = 100
            svrChatUsrIPWidth = 100
            svrChatSvrNameWidth = 100
            svrChatSvrHostWidth = 100
            svrChatSvrIPWidth = 100

            svrOnlineFlagIndex = -1
            svrOnlineUsrNameIndex = 0
            svrOnlineUsrHostIndex = 1
            svrOnlineUsrIPIndex = 2
            svrOnlineSvrNameIndex = 3
            svrOnlineSvrHostIndex = 4
            svrOnlineSvrIPIndex = 5
            svrOnlineUsrNameWidth = 100
            svrOnlineUsrHostWidth = 100
            svrOnlineUsrIPWidth = 100
            svrOnlineSvrNameWidth = 100
            svrOnlineSvrHostWidth = 100
            svrOnlineSvrIPWidth = 100

            ' ========== CLIENT DISPLAY INFO SECTION ==========
            cliMaxWin = False
            cliLeft = appPosX
            cliTop = appPosY
            cliWidth = appX
            cliHeight = appY
            cliPanMainWidth = panMainX
            cliPanMainHeight = panMainY
            cliPanMsgWidth = panMsgX
            cliPanMsgHeight = panMsgY
            cliMsgDispWidth = 367
            cliMsgDispHeight = 330
            cliMsgDispWW = True
            cliMsgInputWidth = 367
            cliMsgInputHeight = 160
            cliMsgInputWW = True

            cliPanSelWidth = panSelX
            cliPanSelHeight = panSelY
            cliPanStatWidth = panStatusX
            cliPanStatHeight = panStatusY

            cliListIndex = remoteServerIndex
            cliPanListWidth = panListX
            cliPanListHeight = panListY
            cliChatWidth = gbxChatListX
            cliChatHeight = gbxChatListY
            cliOnlineWidth = gbxOnlineListX
            cliOnlineHeight = gbxOnlineListY

            cliStatMsgIndex = 0
            cliStatTimeIndex = 1
            cliStatDateIndex = 2
            cliStatMsgWidth = 304
            cliStatTimeWidth = 75
            cliStatDateWidth = 80

            cliChatUsrNameIndex = 0
            cliChatUsrHostIndex = 1
            cliChatUsrIPIndex = 2
            cliChatSvrNameIndex = 3
            cliChatSvrHostIndex = 4
            cliChatSvrIPIndex = 5
            cliChatUsrNameWidth = 100
            cliChatUsrHostWidth = 100
            cliChatUsrIPWidth = 100
            cliChatSvrNameWidth = 100
            cliChatSvrHostWidth = 100
            cliChatSvrIPWidth = 100

            cliOnlineFlagIndex = -1
            cliOnlineUsrNameIndex = 0
            cliOnlineUsrHostIndex = 1
            cliOnlineUsrIPIndex = 2
            cliOnlineSvrNameIndex = 3
            cliOnlineSvrHostIndex = 4
            cliOnlineSvrIPIndex = 5
            cliOnlineUsrNameWidth = 100
            cliOnlineUsrHostWidth = 100
            cliOnlineUsrIPWidth = 100
            cliOnlineSvrNameWidth = 100
            cliOnlineSvrHostWidth = 100
            cliOnlineSvrIPWidth = 100

            ' ========== ACCESS LIST WINDOW DISPLAY INFO SECTION ==========
            accListMaxWin = False
            accListLeft = -707
            accListTop = -481
            accListWidth = 707
            accListHeight = 481
            accFrIPIndex = 0
            accToIPIndex = 1
            accHostIndex = 2
            accTypeIndex = 3
            accFrIPWidth = 120
            accToIPWidth = 120
            accHostWidth = 200
            accTypeWidth = 150

            refFrIPIndex = 0
            refToIPIndex = 1
            refHostIndex = 2
            refTypeIndex = 3
            refFrIPWidth = 120
            refToIPWidth = 120
            refHostWidth = 200
            refTypeWidth = 150

            panAccListX = 699
            panAccListY = 447
            accessListWidth = 338

            ' ========== CONNECTION LIST WINDOW DISPLAY INFO SECTION ==========
            conListMaxWin = False
            conListLeft = -442
            conListTop = -302
            conListWidth = 442
            conListHeight = 302
            conListTypeIndex = 0
            conListNameIndex = 1
            conListHostIndex = 2
            conListIPIndex = 3
            conListRunAsIndex = 4
            conListTypeWidth = 50
            conListNameWidth = 100
            conListHostWidth = 100
            conListIPWidth = 100
            conListRunAsWidth = 50

            ' ========== ABOUT AND REGISTRATION WINDOW DISPLAY INFO SECTION ==========
            aboutLeft = -333
            aboutTop = -308

            regLeft = -292
            regTop = -300

            ' ========= SELECT SERVER WINDOW DISPOLAY INFO SECTION ==========
            selSvrMaxWin = False
            selSvrLeft = -514
            selSvrTop = -367
            selSvrWidth = 514
            selSvrHeight = 367
            selSvrListWidth = 241

            panSvrListEditX = 489
            panSvrListEditY = 253

            ' ========= DISPLAY MESSAGE WINDOW DISPLAY INFO SECTION ==========
            msgDispMaxWin = False
            msgDispLeft = -514
            msgDispTop = -405
            msgDispWidth = 514
            msgDispHeight = 405
            msgDispPanListX = 488
            msgDispPanListY = 301
            msgDispPanSelX = 488
            msgDispPanSelY = 158
            msgDispPanListWidth = msgDispPanListX
            msgDispPanListHeight = msgDispPanListY
            msgDispPanSelWidth = msgDispPanSelX
            msgDispPanSelHeight = msgDispPanSelY

            msgDispSenderWidth = 240
            msgDispSenderHeight = 158
            msgDispDisplayWidth = 240
            msgDispDisplayHeight = 158
            msgDispSelMsgWW = True
            msgDispReplyWW = True

            msgDispUsrNameIndex = 0
            msgDispUsrHostIndex = 1
            msgDispUsrIPIndex = 2
            msgDispSvrNameIndex = 3
            msgDispSvrHostIndex = 4
            msgDispSvrIPIndex = 5
            msgDispUsrNameWidth = 100
            msgDispUsrHostWidth = 100
            msgDispUsrIPWidth = 100
            msgDispSvrNameWidth = 100
            msgDispSvrHostWidth = 100
            msgDispSvrIPWidth = 100

            ' Flash Load conversion call.
            If winFlash IsNot Nothing Then
                sString = ";tHRRpF^aQPBmL?_kvl[AzXJE>HnmrmdnYeOjnoE\EyNE]?["
                winFlash.labFlash.Text = Decrypt(sString, String.Empty, String.Empty, sDecKey)
                winFlash.Refresh()
            End If

            ' ========== CONFIGURATION SETTINGS FILE CONVERSION ==========
            ' Set password hint to empty to force a password re-entry by the user when the program executes.
            passHint = String.Empty

            ' Set the application password to the default registration password.
            appPass = sReg

            Try
                ' Return true if file exists.
                If File.Exists(configFile) Then
                    ' Create a new stream.
                    Dim fs As FileStream = New FileStream(configFile, FileMode.Open)
                    Dim sr As StreamReader = New StreamReader(fs)
                    Try
                        lngFileLen = CInt(fs.Length)

                        If lngFileLen > 0 Then
                            arrCount = 0
                            sResult = sr.ReadToEnd()

                            ' Read PassHint from file.
                            startPos1 = sResult.IndexOf(sPassHint, arrCount)

                            If startPos1 >= arrCount Then
                                arrCount = startPos1 + sPassHint.Length

                                If arrCount < lngFileLen Then
                                    endPos1 = sResult.IndexOf(endPassHint, arrCount)

                                    If endPos1 >= arrCount Then
                                        sReadVal = sResult.Substring(arrCount, endPos1 - arrCount)

                                        If sReadVal.Length = 0 Then
                                            passHint = String.Empty
                                        Else
                                            passHint = Decrypt(sReadVal, String.Empty, homeSite, sDecKey)
                                        End If

                                        arrCount = endPos1 + endPassHint.Length
                                    End If
                                End If
                            End If

                            If arrCount < lngFileLen Then
                                ' Read AppPass from file.
                                startPos = sResult.IndexOf(sAppPass, arrCount)

                                If startPos >= arrCount Then
                                    arrCount = startPos + sAppPass.Length

                                    If arrCount < lngFileLen Then
                                        endPos = sResult.IndexOf(endAppPass, arrCount)

                                        If endPos >= arrCount Then
                                            sReadVal = sResult.Substring(arrCount, endPos - arrCount)

                                            If sReadVal.Length > 0 Then
                                                appPass = String.Intern(Decrypt(sReadVal, String.Empty, homeSite, sDecKey))
                                            Else
                                                Environment.Exit(Environment.ExitCode)
                                            End If

                                            arrCount = endPos + endAppPass.Length
                                        End If
                                    End If
                                End If

                                If arrCount < lngFileLen Then
                                    ' Read LastRunMode from file.
                                    startPos = sResult.IndexOf(sLastRunMode, 0)

                                    If arrCount < lngFileLen Then
                                        startPos = sResult.IndexOf(sLastRunMode, arrCount)

                                        If startPos >= arrCount Then
                                            arrCount = startPos + sLastRunMode.Length

                                            If arrCount < lngFileLen Then
                                                endPos = sResult.IndexOf(endLastRunMode, arrCount)

                                                If endPos >= arrCount Then
                                                    sReadVal = sResult.Substring(arrCount, endPos - arrCount)

                                                    If IsNumeric(sReadVal) AndAlso Val(sReadVal) <= Integer.MaxValue Then
                                                        lastRunMode = CInt(sReadVal)
                                                    End If

                                                    arrCount = endPos + endLastRunMode.Length
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' Error reading settings file.
                        If errMsgOn Then
                            ' Settings *** Error *** string conversion call.
                            Dim sString1 As String = "WFUWktaPdeDcOENgTQCVV@SC<?lqeqQNYEeixKm\OnYMubEzKkkbO=Tf;A]omJuvy>l[]"
                            Dim sDecKey1 As String
                            Dim sResult1 As String = Decrypt(sString1, String.Empty, String.Empty, sDecKey1)
                            MessageBox.Show(sResult1 & ex.Message)
                        End If
                    End Try

                    ' Release object-memory.
                    sResult = String.Empty
                    If sr IsNot Nothing Then
                        sr.Close()
                        sr = Nothing
                    End If
                    If fs IsNot Nothing Then
                        fs.Close()
                        fs = Nothing
                    End If

                    ' Make sure appPass has been selected and does not differ from regPass or registry value of appPass.
                    If String.Equals(appPass, regPass) Then
                        If Not String.Equals(appPass, sReg) Then
                            If Not AppLoginPass() Then
                                ' Abort the current thread, but do not terminate process.
                                Environment.Exit(Environment.ExitCode)
                            End If
                        End If
                    Else
                        ' Make sure regPass match.
                        If String.Equals(regPass, sReg) Then
                            ' Make sure regPass matches appPass from the Windows Registry.
                            If Not String.Equals(appPass, sReg) Then
                                If Not AppLoginPass() Then
                                    ' Abort the current thread, but do not terminate process.
                                    Environment.Exit(Environment.ExitCode)
                                End If
                            End If
                        Else
                            ' Check the appPass from the settings file before comparing to regPass from the Windows Registry.
                            If String.Equals(appPass, sReg) Then
                                appPass = regPass
                            End If

                            If Not AppLoginPass() Then
                                ' Abort the current thread, but do not terminate process.
                                Environment.Exit(Environment.ExitCode)
                            End If
                        End If
                    End If
                Else
                    ' When no config file is found, show "Set Password" Dialog Form and save to registry and settings files.
                    Dim winSetAppPass As frmSetAppPass = New frmSetAppPass()

                    winSetAppPass.StartPosition = FormStartPosition.CenterScreen
                    winSetAppPass.ShowInTaskbar = True
                    If winSetAppPass.ShowDialog() = DialogResult.OK Then
                        regPass = appPass

                        ' Registry string conversion call.
                        sString = ";NuWKBkGscoy]QdfXzYj_YK=H>nJYfL]xqMFBGvCH;IJn_VdNKxBsvjO^LL[]=@vJBtQVRWjW]r["
                        sResult = Decrypt(sString, String.Empty, String.Empty, sDecKey)

                        ' Registry string conversion call.
                        sString = "wY>PLs^XpqxxyIhdpbA?aAu]f["
                        sInput = Decrypt(sString, String.Empty, String.Empty, sDecKey)
                        sReadVal = Encrypt(regPass, String.Empty, homeSite, sDecKey)

                        If Not UpdateKey(Registry.CurrentUser, sResult, sInput, sReadVal) Then
                            Environment.Exit(Environment.ExitCode)
                        End If
                    Else
                        ' Abort the current thread, but do not terminate process.
                        Environment.Exit(Environment.ExitCode)
                    End If

                    ' Set to nothing after finished using the form.
                    If winSetAppPass IsNot Nothing Then
                        winSetAppPass = Nothing
                    End If
                End If
            Catch ex As Exception
                If errMsgOn Then
                    ' Settings *** Error *** string conversion call.
                    Dim sString2 As String = ";i?COvPIooHDfu@XfjLJYG?>c=TRsuKz^L[>??bOpqAHP`oQ?w^vFj[zr`qqS]e["
                    Dim sDecKey2 As String
                    Dim sResult2 As String = Decrypt(sString2, String.Empty, String.Empty, sDecKey2)
                    MessageBox.Show(sResult2 & ex.Message)
                End If
            End Try

            Do
                Dim winRunMode As frmRunMode = New frmRunMode()

                ' Set Run Mode default value to last saved setting.
                If lastRunMode = 0 Then
                    winRunMode.radClientMode.Checked = True
                Else
                    winRunMode.radServerMode.Checked = True
                End If

                winRunMode.StartPosition = FormStartPosition.CenterScreen

                If winFlash IsNot Nothing Then
                    If winFlash.Visible Then
                        winFlash.Visible = False
                    End If

                    winFlash.Refresh()
                End If

                If winRunMode.ShowDialog() = DialogResult.OK Then
                    serverMode = winRunMode.radServerMode.Checked

                    If serverMode Then
                        lastRunMode = 1
                        clientPrefs = New Preferences(serverPrefs)
                        localServer = New ServerID()

                    Else
                        ' Set the connection list columns for client mode.
                        conListNameIndex = 0
                        conListHostIndex = 1
                        conListIPIndex = 2

                        lastRunMode = 0
                    End If
                Else
                    ' Set to nothing after finished using the form.
                    If winRunMode IsNot Nothing Then
                        winRunMode = Nothing
                    End If

                    ' Abort process.
                    Environment.Exit(Environment.ExitCode)
                End If

                ' Set to nothing after finished using the form.
                If winRunMode IsNot Nothing Then
                    winRunMode = Nothing
                End If

                If winFlash IsNot Nothing Then
                    If Not winFlash.Visible Then
                        winFlash.Visible = True
                    End If

                    winFlash.Refresh()
                End If

                ' Load config from configFile.
                If Not LoadConfig() Then
                    ' Failed to load config file. It may be corrupt, no longer exists or wrong version.
                End If

                ' Check the current host name of your computer.
                hostName = Dns.GetHostName()

                ' Find the local address.
                localAddress = Dns.Resolve(hostName).AddressList(0)
                chatPort = 0

                If serverMode Then
                    ' Set Server Setup form default value(s).
                    Dim winLocalServerSetup As frmLocalServerSetup = New frmLocalServerSetup()
                    winLocalServerSetup.StartPosition = FormStartPosition.CenterScreen

                    With winLocalServerSetup
                        ' Load default localServer if set.
                        .tbxServerName.Text = localServer.name
                        .tbxLoginPass.Text = localServer.pass

                        ' Breaks IPAddress into its 4 octets. Each octet is separated by a "." period character.
                        sResult = localServer.IP.ToString()
                        startPos1 = 0
                        endPos1 = sResult.IndexOf(".", startPos1)

                        If endPos1 > startPos1 AndAlso endPos1 < sResult.Length - 1 Then
                            .tbxIP1.Text = sResult.Substring(startPos1, endPos1 - startPos1)
                            startPos1 = endPos1 + 1
                            endPos1 = sResult.IndexOf(".", startPos1)

                            If endPos1 > startPos1 AndAlso endPos1 < sResult.Length - 1 Then
                                .tbxIP2.Text = sResult.Substring(startPos1, endPos1 - startPos1)
                                startPos1 = endPos1 + 1
                                endPos1 = sResult.IndexOf(".", startPos1)

                                If endPos1 > startPos1 AndAlso endPos1 < sResult.Length - 1 Then
                                    .tbxIP3.Text = sResult.Substring(startPos1, endPos1 - startPos1)
                                    .tbxIP4.Text = sResult.Substring(endPos1 + 1, sResult.Length - endPos1 - 1)
                                Else
                                    .tbxIP1.Text = String.Empty
                                    .tbxIP2.Text = String.Empty
                                End If
                            Else
                                .tbxIP1.Text = String.Empty
                            End If
                        End If

                        .tbxServerPort.Text = CStr(localServer.port)

                        If maxAcceptLimit >= 0 AndAlso maxAcceptLimit < Integer.MaxValue Then
                            .tbxMaxLimit.Text = CStr(maxAcceptLimit)
                        Else
                            .tbxMaxLimit.Text = String.Empty
                        End If
                    End With

                    If winFlash IsNot Nothing Then
                        If winFlash.Visible Then
                            winFlash.Visible = False
                        End If

                        winFlash.Refresh()
                    End If

                    If winLocalServerSetup.ShowDialog() = DialogResult.OK Then
                        With winLocalServerSetup
                            sResult = .tbxIP1.Text.Trim() & "." & _
                                      .tbxIP2.Text.Trim() & "." & _
                                      .tbxIP3.Text.Trim() & "." & _
                                      .tbxIP4.Text.Trim()
                        End With

                        ' Assign local Server reference variables.
                        With localServer
                            .name = winLocalServerSetup.tbxServerName.Text.Trim()
                            .loginName = String.Empty
                            .pass = winLocalServerSetup.tbxLoginPass.Text.Trim()
                            .hostName = String.Empty
                            .IP = IPAddress.Parse(sResult)
                            .port = CInt(winLocalServerSetup.tbxServerPort.Text)
                        End With

                        If IsNumeric(winLocalServerSetup.tbxMaxLimit.Text) Then
                            maxAcceptLimit = CInt(winLocalServerSetup.tbxMaxLimit.Text)
                        Else
                            maxAcceptLimit = Integer.MaxValue
                        End If

                        gbSetIP = True
                    End If

                    ' Set to nothing after finished using the form.
                    If winLocalServerSetup IsNot Nothing Then
                        winLocalServerSetup = Nothing
                    End If
                Else
                    ' Set Set Client IP form default values.
                    Dim winSetClientIP As frmSetClientIP = New frmSetClientIP()
                    winSetClientIP.StartPosition = FormStartPosition.CenterScreen

                    ' Breaks IPAddress into its 4 octets. Each octet is separated by a "." period character.
                    sResult = localAddress.ToString()
                    startPos1 = 0
                    endPos1 = sResult.IndexOf(".", startPos1)

                    If endPos1 > startPos1 AndAlso endPos1 < sResult.Length - 1 Then
                        winSetClientIP.tbxIP1.Text = sResult.Substring(startPos1, endPos1 - startPos1)
                        startPos1 = endPos1 + 1
                        endPos1 = sResult.IndexOf(".", startPos1)

                        If endPos1 > startPos1 AndAlso endPos1 < sResult.Length - 1 Then
                            winSetClientIP.tbxIP2.Text = sResult.Substring(startPos1, endPos1 - startPos1)
                            startPos1 = endPos1 + 1
                            endPos1 = sResult.IndexOf(".", startPos1)

                            If endPos1 > startPos1 AndAlso endPos1 < sResult.Length - 1 Then
                                winSetClientIP.tbxIP3.Text = sResult.Substring(startPos1, endPos1 - startPos1)
                                winSetClientIP.tbxIP4.Text = sResult.Substring(endPos1 + 1, sResult.Length - endPos1 - 1)
                            Else
                                winSetClientIP.tbxIP1.Text = String.Empty
                                winSetClientIP.tbxIP2.Text = String.Empty
                            End If
                        Else
                            winSetClientIP.tbxIP1.Text = String.Empty
                        End If
                    End If

                    If winFlash IsNot Nothing Then
                        If winFlash.Visible Then
                            winFlash.Visible = False
                        End If

                        winFlash.Refresh()
                    End If

                    If winSetClientIP.ShowDialog() = DialogResult.OK Then
                        With winSetClientIP
                            sResult = .tbxIP1.Text.Trim() & "." & _
                                      .tbxIP2.Text.Trim() & "." & _
                                      .tbxIP3.Text.Trim() & "." & _
                                      .tbxIP4.Text.Trim()

                        End With

                        ' Assign new client local_Address.
                        localAddress = IPAddress.Parse(sResult)
                        gbSetIP = True
                    End If

                    ' Set to nothing after finished using the form.
                    If winSetClientIP IsNot Nothing Then
                        winSetClientIP = Nothing
                    End If
                End If
            Loop Until gbSetIP

            If winFlash IsNot Nothing Then
                ' Flash Initial conversion call.
                sString = "kHRVyHCg;kl>yzaU<xDcUFOU^JMKwO[>cUofFkinHoUaSIb[]"

                With winFlash
                    .labFlash.Text = Decrypt(sString, String.Empty, String.Empty, sDecKey)
                    .Visible = True
                    .Refresh()
                End With
            End If

            ' Initialize the quit flag.
            appExit = False

            ' Initialize the disconnect array.
            disconnectServer = Nothing

            ' Base port list.
            linkServerList = Nothing
            conList = Nothing
            senderList = Nothing
            onlineList = Nothing
            chatList = Nothing
            activeChatList = Nothing

            ' Turn on XP and .Net 2.0 style screen win API interface elements.
            Application.EnableVisualStyles()

            ' Main App execution.
            If serverMode Then

                ' Initialize client list to Nothing.
                disconnectClient = Nothing
                clientListCount = 0
                winServer = New frmMessenger()

                ' Set local hostname, loginPass and port values.
                If localServer IsNot Nothing Then
                    With localServer
                        Try
                            .hostName = Dns.GetHostByAddress(localServer.IP).HostName
                        Catch ex As Exception
                            .hostName = Dns.GetHostName()
                        End Try

                        ' Set global variables for hostName, serverPass, local_Address and Port Number.
                        hostName = .hostName
                        serverPass = .pass
                        localAddress = .IP
                        chatPort = .port
                    End With
                End If

                ' Set the App Main Window Title Bar.
                builder = New System.Text.StringBuilder()
                builder.Append(Space(1))
                ' Main String conversion call.
                sString = "cWgriGxI>CEHkhm_GHSpjNZcgs\I;fAXSbMgphCz@ncn=zd]N["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(1))
                ' Server Mode string conversion call.
                sString = "sGtS`BcR>UzRKUjaoWRgaBOMQUA[]"
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(10))
                ' All Rights Reserved string conversion call.
                sString = "b_OTHUuBdIK`ghRY;xvJWm\Q`wo]]["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(1))
                builder.Append(Chr(&HA9))
                builder.Append(Space(1))
                ' Company Name string conversion call.
                sString = "jKEKxzOoCMD;]rUM^EwfvQQ\T>s]O["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(2))
                builder.Append(Space(1))
                ' Company Home String conversion call.
                sString = "TYx=KYgQPYvYJ]dTtwA`s<yn@_qRcuS>a>a]^["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(1))
                ' Address string conversion call.
                sString = "KlUl;nl?F<=f\<BKyQyJdD[rj`Bz_pi]\mNNss];N]Z["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(".")

                With winServer
                    .Text = builder.ToString()
                    builder = Nothing

                    .btnDisconnect.Enabled = False
                    .mniTooSeparator2.Visible = True
                    .mniTooChangeSvrPass.Enabled = True
                    .mniTooChangeSvrPass.Visible = True
                    .mniTooSeparator3.Visible = True
                    .mniTooConList.Enabled = False
                    .mniTooConList.Visible = True

                    ' Initialize the servers combo-box to disabled state.
                    With .ddlSelectServer
                        .Enabled = False

                        .BeginUpdate()
                        .Items.Clear()
                        .EndUpdate()
                    End With
                End With

                If remoteServerList IsNot Nothing Then
                    winServer.ddlSelectServer.Enabled = True

                    For i As Integer = 0 To remoteServerList.Length - 1
                        sReg = remoteServerList(i).name.Trim()

                        If sReg.Length > 0 Then
                            With winServer.ddlSelectServer
                                .BeginUpdate()
                                .Items.Add(CStr(sReg))
                                .EndUpdate()
                            End With
                        End If
                    Next i

                    winServer.ddlSelectServer.SelectedIndex = remoteServerIndex

                    If remoteServerIndex >= 0 AndAlso remoteServerIndex < remoteServerList.Length AndAlso remoteServer IsNot Nothing Then
                        If OkToConnect() Then
                            winServer.btnConnect.Enabled = True
                            winServer.ddlSelectServer.Enabled = True
                        Else
                            winServer.btnConnect.Enabled = False
                            winServer.ddlSelectServer.Enabled = False
                        End If
                    End If
                End If

                ' Close Flash screen when main form is finished loading. Make sure to clean-up timer event and the
                ' form handles are properly released.
                If winFlash IsNot Nothing Then
                    winFlash.Close()
                End If

                ' Activate garbage collection.
                GC.Collect()
                Application.Run(winServer)
            Else
                winClient = New frmMessenger()

                ' Set the App Main Window Title Bar.
                builder = New System.Text.StringBuilder()
                builder.Append(Space(1))
                ' Main String conversion call.
                sString = "cWgriGxI>CEHkhm_GHSpjNZcgs\I;fAXSbMgphCz@ncn=zd]N["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(1))
                ' Client Mode string conversion call.
                sString = "[Gh@zqV;PJSwUGQLfZKP_@Qctla[]"
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(10))
                ' All Rights Reserved string conversion call.
                sString = "b_OTHUuBdIK`ghRY;xvJWm\Q`wo]]["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(1))
                builder.Append(Chr(&HA9))
                builder.Append(Space(1))
                ' Company Name string conversion call.
                sString = "jKEKxzOoCMD;]rUM^EwfvQQ\T>s]O["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(2))
                builder.Append(Space(1))
                ' Company Home String conversion call.
                sString = "TYx=KYgQPYvYJ]dTtwA`s<yn@_qRcuS>a>a]^["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(Space(1))
                ' Address string conversion call.
                sString = "KlUl;nl?F<=f\<BKyQyJdD[rj`Bz_pi]\mNNss];N]Z["
                builder.Append(Decrypt(sString, String.Empty, String.Empty, sDecKey))
                builder.Append(".")

                With winClient
                    .Text = builder.ToString()
                    builder = Nothing

                    .btnDisconnect.Enabled = False
                    .mniTooSeparator2.Visible = False
                    .mniTooChangeSvrPass.Enabled = False
                    .mniTooChangeSvrPass.Visible = False
                    .mniTooSeparator3.Visible = False
                    .mniTooConList.Enabled = False
                    .mniTooConList.Visible = False

                    ' Initialize the servers combo-box to disabled state.
                    With .ddlSelectServer
                        .Enabled = False

                        .BeginUpdate()
                        .Items.Clear()
                        .EndUpdate()
                    End With
                End With

                If remoteServerList IsNot Nothing Then
                    winClient.ddlSelectServer.Enabled = True

                    For i As Integer = 0 To remoteServerList.Length - 1
                        sReg = remoteServerList(i).name.Trim()

                        If sReg.Length > 0 Then
                            With winClient.ddlSelectServer
                                .BeginUpdate()
                                .Items.Add(CStr(sReg))
                                .EndUpdate()
                            End With
                        End If
                    Next i

                    winClient.ddlSelectServer.SelectedIndex = remoteServerIndex

                    If remoteServerIndex >= 0 AndAlso remoteServerIndex < remoteServerList.Length AndAlso remoteServer IsNot Nothing Then
                        chatPort = remoteServer.port

                        If OkToConnect() Then
                            winClient.btnConnect.Enabled = True
                            winClient.ddlSelectServer.Enabled = True
                        Else
                            winClient.btnConnect.Enabled = False
                            winClient.ddlSelectServer.Enabled = False
                        End If
                    End If
                End If

                ' Close Flash screen when main form is finished loading. Make sure to clean-up timer event and the
                ' form handles are properly released.
                If winFlash IsNot Nothing Then
                    winFlash.Close()
                End If

                ' Activate garbage collection.
                GC.Collect()
                Application.Run(winClient)
            End If

            ' Save the configuration settings before exiting program.
            SaveConfig()
        Catch ex As Exception
            If errMsgOn Then
                ' Main *** Error *** string conversion call.
                Dim sString3 As String = ";mksyLGwaQBtx`Whz[F>LxD<PYTKLaSljZpzKt?[gjJYZScqK_uF?nL<[aimG]]["
                Dim sDecKey3 As String
                Dim sResult3 As String = Decrypt(sString3, String.Empty, String.Empty, sDecKey3)
                MessageBox.Show(sResult3 & ex.Message)
            End If
        Finally
            ' Release all public properties.
            msgInputUndoEntry = Nothing
            msgInputUndoList = Nothing
            replyUndoEntry = Nothing
            replyUndoList = Nothing

            ' Release all connection list variable object-memory.
            remoteServerList = Nothing
            linkServerList = Nothing
            conList = Nothing
            senderList = Nothing
            onlineList = Nothing
            chatList = Nothing
            activeChatList = Nothing

            ' Release all preference list variable object-memory.
            clientPrefs = Nothing
            serverPrefs = Nothing
            accessPrefs = Nothing
            acceptOnlyList = Nothing
            lockOutList = Nothing

            If serverMode Then
                ' Release all pertinent variable object-memory.
                serverConnection = Nothing
                disconnectServer = Nothing
                clientConnection = Nothing
                disconnectClient = Nothing
                winServer = Nothing
            Else
                ' Release all pertinent variable object-memory.
                serverConnection = Nothing
                disconnectServer = Nothing
                winClient = Nothing
            End If

            If winFlash IsNot Nothing Then
                winFlash.Close()
                winFlash = Nothing
            End If

            winAccList = Nothing
            winConList = Nothing
            winMsgDisp = Nothing

            ' Activate garbage collection.
            GC.Collect()

            Environment.Exit(Environment.ExitCode)
        End Try
    End Sub

    Public Sub CheckPendingUndoUpdate()
        Select Case giTypingID
            Case 1100
            Case 2100
        End Select

        ' Reset key is typing id for typing time.
        giTypingID = 0
    End Sub

    Friend Sub ShowUnreadMessage()
        Try
            winMsgDisp = New frmMessageDisplay()

            winMsgDisp.Show()
        Catch ex As Exception
            If errMsgOn Then
                ' Message Display Form *** Error *** string conversion call.
                Dim sString As String = ";y[]C\k@OiZxaVS]uRqYM\xSUOf>VtFSbYinawnWk^@qKbcuKmBC`CRO[jBZzTTQ?ID;<;jhe]U["
                Dim sDecKey As String
                Dim sResult As String = Decrypt(sString, String.Empty, String.Empty, sDecKey)
                MessageBox.Show(sResult & ex.Message)
            End If
        End Try
    End Sub

    Friend Sub ShowWinAbout()
        Dim winAboutDlg As Object
        winAboutDlg = New frmAbout()

        Try
            winAboutDlg.StartPosition = FormStartPosition.CenterScreen
            winAboutDlg.ShowDialog()
        Catch ex As Exception
            If errMsgOn Then
                ' About Form *** Error *** string conversion call.
                Dim sString As String = "Oeh>Lk`tWHRdfEgLYyi^OMITqGzs=yZ=pxAl]afe_Pw?ioGLsQpM_UMnpkWxzhXMIgO[]"
                Dim sDecKey As String
                Dim sResult As String = Decrypt(sString, String.Empty, String.Empty, sDecKey)
                MessageBox.Show(sResult & ex.Message)
            End If
        End Try
    End Sub

    Friend Sub ShowWinFlash(ByVal sMsg As String)
        Try
            If winFlash Is Nothing Then
                winFlash = New frmFlash()
                winFlash.StartPosition = FormStartPosition.CenterScreen
                winFlash.labFlash.Text = sMsg
                winFlash.Show()
            Else
                winFlash.BringToFront()

                If Not winFlash.Visible Then
                    winFlash.Visible = True
                End If
            End If

            winFlash.Refresh()
        Catch ex As Exception
            If errMsgOn Then
                ' Flash Screen Form *** Error *** string conversion call.
                Dim sString As String = "K;COKp=k]s<U>NrVk]czlr>kkKeYmsMFAIiyZ>FKAv[]VzpJPvsKdnHIn@fSBLEHwf_[]"
                Dim sDecKey As String
                Dim sResult As String = Decrypt(sString, String.Empty, String.Empty, sDecKey)
                MessageBox.Show(sResult & ex.Message)
            End If
        End Try
    End Sub

    Friend Sub ShowWinReg(ByVal sRegNote As String)
        Dim sDecKey As String
        Dim sMessage As String
        Dim sString As String
        Dim sResult As String

        Dim winReg As frmRegistration = New frmRegistration()
        Try
            winReg.rtbRegNote.Text = sRegNote
            winReg.ShowDialog()

            If gbRegValid Then
                ' Registry string conversion call.
                sString = "NQnbomEyJxfd\^uYi?`hGmWQaA^ZCRnmTyccBG=FIX\coHb]o["
                sResult = Decrypt(sString, String.Empty, String.Empty, sDecKey) & " " & gsVersion

                ' Registry string conversion call.
                sString = "_He<QJs`TYXD[RrdpFqKk\WFtWRdqVad;SnU`;q>xA`WFYn=S_pRJhINUrvm`pAoDQT]X["
                sMessage = Decrypt(sString, String.Empty, String.Empty, sDecKey)

                MsgWin(sMessage, sResult, 0, 4)
            End If
        Catch ex As Exception
            If errMsgOn Then
                ' Registration *** Error *** string conversion call.
                Dim sString1 As String = "LGmNZFhc[?dPxvabkCDOiiSdxn]y]wuySy=AvmYsJatwH]S]Y^GaGYrqcM=IIbL]N["
                Dim sDecKey1 As String
                Dim sResult1 As String = Decrypt(sString1, String.Empty, String.Empty, sDecKey1)
                MessageBox.Show(sResult1 & ex.Message)
            End If
        End Try
    End Sub

    Friend Function AppLoginPass() As Boolean
        Dim winAppLogin As frmAppLogin = New frmAppLogin()

        Try
            winAppLogin.StartPosition = FormStartPosition.CenterScreen

            ' Reset passValid value to false when an invalid number of retries occurs.
            passValid = False
            appLoginCount = 0

            If winAppLogin.ShowDialog() = DialogResult.OK AndAlso passValid Then
                ' Return true if appPass has changed or is valid.
                Return True
            Else
                ' Return false if OK or Cancel is clicked and appPass has not changed or is invalid.
                Return False
            End If
        Catch ex As Exception
            If errMsgOn Then
                ' Application Login *** Error *** string conversion call.
                Dim sString As String = "WR[uI[WSM?_rxkpF]ta<t@Rz\n_fLD^b?f^cfdKp@yRlqz>nawhnfVu>iDlgVj;<<JW[]"
                Dim sDecKey As String
                Dim sResult As String = Decrypt(sString, String.Empty, String.Empty, sDecKey)
                MessageBox.Show(sResult & ex.Message)
            End If

            ' Return false when an invalid use of app login occurs.
            Return False
        End Try
    End Function

    ' Convert objects into a string format.
    Friend Function ObjToStr(ByVal fromObj As Object) As String
        Dim buffer() As Byte

        Try
            ' Write all data into mstr object.
            Dim mstr As MemoryStream = New MemoryStream()
            Try
                ' Initialize Binary Formatter object to handle serialization.
                Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

                bf.Serialize(mstr, fromObj)
                buffer = mstr.ToArray()

                ' Convert to string format utilizing Base64 encoding.
                Dim outString As String = Convert.ToBase64String(buffer)

                ' We are finished with the mstr object. So, release memory allocated.
                mstr.Close()

                Return outString
            Catch ex As Exception
                ' Release mstr object memory in the event of an error.
                If mstr IsNot Nothing Then
                    mstr.Close()
                End If

                Return String.Empty
            End Try
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ' Convert in string format into a basic object.
    Friend Function StrToObj(ByVal fromStr As String) As Object
        Dim buffer() As Byte

        Try
            ' Write all data into mstr object.
            Dim mstr As MemoryStream = New MemoryStream()
            Try
                ' Initialize Binary Formatter object to handle serialization.
                Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

                ' Convert to string format utilizing Base64 encoding and then stream all data to mstr object.
                buffer = Convert.FromBase64String(fromStr)
                mstr.Write(buffer, 0, buffer.Length)

                ' Rewind the stream back to the beginning.
                mstr.Position = 0

                ' Convert the data in mstr object to a basic class.
                Dim toObj As Object = bf.Deserialize(mstr)

                ' We are finished with the mstr object. So, release memory allocated.
                mstr.Close()

                Return toObj
            Catch ex As Exception
                ' Release mstr object memory in the event of an error.
                If mstr IsNot Nothing Then
                    mstr.Close()
                End If

                Return Nothing
            End Try
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Friend Function MsgWin(ByVal sMessage As String, ByVal sMsgTitle As String, Optional ByVal iButtonChoice As Integer = 0, Optional ByVal iStartPos As Integer = 4) As Integer
        Dim winMsg As frmMsgWin = New frmMsgWin()

        Try
            Select Case iButtonChoice
                Case 0
                    With winMsg
                        .btnMsg1.Text = "OK"
                        .btnMsg1.Visible = True
                        .btnMsg2.Visible = False
                        .btnMsg3.Visible = False
                    End With
                Case 1
                    With winMsg
                        .btnMsg1.Text = "OK"
                        .btnMsg1.Visible = True
                        .btnMsg2.Text = "Cancel"
                        .btnMsg2.Visible = True
                        .btnMsg3.Visible = False
                    End With
                Case 4
                    With winMsg
                        .btnMsg1.Text = "Yes"
                        .btnMsg1.Visible = True
                        .btnMsg2.Text = "No"
                        .btnMsg2.Visible = True
                        .btnMsg3.Visible = False
                    End With
                Case 3
                    With winMsg
                        .btnMsg1.Text = "Yes"
                        .btnMsg1.Visible = True
                        .btnMsg2.Text = "No"
                        .btnMsg2.Visible = True
                        .btnMsg3.Text = "Cancel"
                        .btnMsg3.Visible = True
                    End With
                Case Else
                    With winMsg
                        .btnMsg1.Text = "OK"
                        .btnMsg1.Visible = True
                        .btnMsg2.Visible = False
                        .btnMsg3.Visible = False
                    End With
            End Select

            With winMsg
                .ButtonChoice = iButtonChoice
                .Text = sMsgTitle.Trim()
                .rtbMessage.Text = sMessage
            End With

            If iStartPos >= FormStartPosition.Manual AndAlso iStartPos <= FormStartPosition.CenterParent Then
                If iStartPos = FormStartPosition.Manual Then
                    If leftPos > 0 AndAlso topPos > 0 Then
                        winMsg.Left = leftPos + 7
                        winMsg.Top = topPos + 78
                    Else
                        winMsg.StartPosition = FormStartPosition.CenterScreen
                    End If
                Else
                    winMsg.StartPosition = CType(iStartPos, FormStartPosition)
                End If
            Else
                winMsg.StartPosition = FormStartPosition.WindowsDefaultLocation
            End If

            If winFlash IsNot Nothing Then
                If winFlash.Visible Then
                    winFlash.Visible = False
                End If

                winFlash.Refresh()
            End If

            Return winMsg.ShowDialog()
        Catch ex As Exception
        End Try
    End Function

    ' Retrieve the computer name property from the local machine.
    Friend Function GetComputerNameStr() As String
        Try
            Return SystemInformation.ComputerName
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ' Retrieve the user name property from the local machine.
    Friend Function GetUserNameStr() As String
        Try
            Return SystemInformation.UserName
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ' Retrieve the Windows Path property from the local machine.
    Friend Function GetWindowsDirStr() As String
        Try
            Return Directory.GetParent(Environment.SystemDirectory).FullName
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ' Retrieve the System Path property from the local machine.
    Friend Function GetSystemDirStr() As String
        Try
            Return Environment.SystemDirectory
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ' This function only allows ASCII Characters 32 to 126. (Characters
    ' 0 to 127 are supposed to be represented in almost every language)
    Friend Function TextOnly(ByVal sInStr As String) As String
        Dim i As Integer
        Dim sChar As String
        Dim iChar As Integer
        Dim myNewString As New System.Text.StringBuilder

        Try
            If sInStr = String.Empty Then Return String.Empty

            For i = 0 To sInStr.Length - 1
                sChar = sInStr.Substring(i, 1)
                iChar = Asc(sChar)

                If iChar >= 32 AndAlso iChar <= 126 Then
                    myNewString.Append(sChar)
                End If
            Next i

            Return myNewString.ToString()
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Module
