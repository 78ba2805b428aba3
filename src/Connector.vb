' Opens one outbound TCP connection from this program to a remote server and hands it to a
' ConnectionServer for receiving. New builds the local and remote endpoints from shared program
' state (remoteServer, serverMode, localAddress and the port settings), then creates and binds the
' socket. Connect must be called afterwards on the same instance, because it uses that bound
' socket. Connect records an ID for the link, compacts the shared serverConnection array and
' stores the new ConnectionServer in its first free slot. Each report goes to the status delegate
' of the form that matches serverMode, and Connect's Finally always releases the socket and
' endpoints, so each instance serves one attempt.
Option Strict On

Imports System.Net
Imports System.Net.Sockets
Imports System.Security

''' <summary>
''' Holds the state for a single connection attempt; New and Connect write its properties, and
''' Connect clears them again when it ends.
''' </summary>
Friend Class Connector

   '  Description:   Manages the connection between server(s) and a client.

   '/// Socket Support ///
   Private mArgs() As Object
   ''' <summary>
   ''' One-element argument array passed to the forms' Invoke calls; element 0 carries the status
   ''' text to display and is rewritten before each report.
   ''' </summary>
   Friend Property args() As Object()
      Get
         Return mArgs
      End Get
      Set(ByVal Value() As Object)
         mArgs = Value
      End Set
   End Property

   Private mLocalEndPoint As IPEndPoint
   ''' <summary>
   ''' Local end of the connection; its port is extraPort in server mode and chatPort otherwise, so
   ''' the outbound connection leaves from a fixed local port.
   ''' </summary>
   Friend Property localEndPoint() As IPEndPoint
      Get
         Return mLocalEndPoint
      End Get
      Set(ByVal Value As IPEndPoint)
         mLocalEndPoint = Value
      End Set
   End Property

   Private mRemoteEndPoint As IPEndPoint
   ''' <summary>
   ''' Target built from remoteServer's IP and port; the retry path in Connect rebuilds it from the
   ''' same values.
   ''' </summary>
   Friend Property remoteEndPoint() As IPEndPoint
      Get
         Return mRemoteEndPoint
      End Get
      Set(ByVal Value As IPEndPoint)
         mRemoteEndPoint = Value
      End Set
   End Property

   Private mConnectorSocket As Socket
   ''' <summary>
   ''' Socket created and bound in New and used by Connect; Connect's Finally closes it and sets it
   ''' to Nothing.
   ''' </summary>
   Friend Property connectorSocket() As Socket
      Get
         Return mConnectorSocket
      End Get
      Set(ByVal Value As Socket)
         mConnectorSocket = Value
      End Set
   End Property

   Private mConnectID As ID
   ''' <summary>
   ''' Identity record filled in only after a successful connect and handed to the new
   ''' ConnectionServer; cleared in Connect's Finally.
   ''' </summary>
   Friend Property connectID() As ID
      Get
         Return mConnectID
      End Get
      Set(ByVal Value As ID)
         mConnectID = Value
      End Set
   End Property

   ''' <summary>
   ''' Prepares the connection but does not make it: it announces the request, builds both
   ''' endpoints, creates an IPv4 TCP socket, sets its options and binds it. A failure here is only
   ''' shown in a message box, and only when errMsgOn is set, so the caller cannot tell from the
   ''' constructor whether the socket was bound.
   ''' </summary>
   Friend Sub New()

      Dim errMsg As String

      Try

         '/// Set socket for connection with a remote server in application's chat mode. ///

         ReDim args(0)
         ' Control.Invoke runs the status delegate on the form's own thread, whichever thread
         ' creates the Connector.
         args(0) = "Request a connection with " & remoteServer.name & "..."
         If serverMode Then
            winServer.Invoke(winServer.dlmStatusDisplay, args)
         Else
            winClient.Invoke(winClient.dlmStatusDisplay, args)
         End If

         If serverMode Then

            localEndPoint = New IPEndPoint(localAddress, extraPort)

         Else

            localEndPoint = New IPEndPoint(localAddress, chatPort)

         End If

         remoteEndPoint = New IPEndPoint(remoteServer.IP, remoteServer.port)

         connectorSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

         '/// Don't allow other sockets to bind to this port. ///

         connectorSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ExclusiveAddressUse, 1)

         ' Address reuse is switched off along with exclusive use; these options only affect the
         ' port if they are set before the Bind below.
         connectorSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, 0)

         '/// Turn off the linger option to close the socket. ///

         connectorSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.DontLinger, 1)


         '/// Socket Bind. ///

         connectorSocket.Bind(localEndPoint)

      Catch excException As Exception

         ' The stored message is decrypted and shown with the exception text appended.
         If errMsgOn Then

            errMsg = Decrypt("gj=rSvbZOb=]k>aGHmHdK]jcRyv?rsQ@xhCMSdH\AsY[LPWBfDm[]", "", "", Nothing)
            MessageBox.Show(errMsg & excException.Message)

         End If

      End Try

   End Sub

   ''' <summary>
   ''' Attempts the connection in stages. The inner Try performs Connect and, on a socket error,
   ''' either retries once or maps the error code to a status message. The registration code after
   ''' it runs only if the socket reports Connected. The outer catches report failures of the
   ''' registration step, and the Finally always shuts the socket down and resets the form's status
   ''' LED.
   ''' </summary>
   Friend Sub Connect()

      '  Description:   Connect to a remote server.

      Dim intListIndex As Integer
      Dim intLastListIndex As Integer
      Dim errMsg As String
      Dim IDMsg As String

      Try

         ' Errors from the first Connect are handled by this block and do not reach the outer
         ' Catch blocks, so execution continues at the Connected check below.
         Try

            '/// Request a connection with a remote server through a specific remote port. ///

            connectorSocket.Connect(remoteEndPoint)

         Catch errConnection As SocketException

            Try

               ' ErrorCode is compared with SocketError values, which hold the Winsock error
               ' numbers. Each known code selects a stored message that Decrypt turns into the
               ' status text. Unknown codes also show the raw code and message when errMsgOn is
               ' set.
               Select Case errConnection.ErrorCode

                  ' For AddressAlreadyInUse the socket is closed and replaced by a new one, bound
                  ' to the same local port and connected once more; the new socket does not get
                  ' the options that New set.
                  Case SocketError.AddressAlreadyInUse

                     If serverMode Then

                        localEndPoint = New IPEndPoint(localAddress, extraPort)

                     Else

                        localEndPoint = New IPEndPoint(localAddress, chatPort)

                     End If

                     remoteEndPoint = New IPEndPoint(remoteServer.IP, remoteServer.port)
                     If Not (connectorSocket Is Nothing) Then connectorSocket.Close()
                     connectorSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

                     '/// Socket Bind. ///

                     connectorSocket.Bind(localEndPoint)
                     connectorSocket.Connect(remoteEndPoint)
                     ' Exit Try leaves this inner Try when the retry succeeds, skipping the status
                     ' report, so control goes straight to the Connected check. If the retried
                     ' Bind or Connect throws, the SocketException goes to the errConnection2
                     ' handler below.
                     Exit Try

                  Case SocketError.AccessDenied
                     IDMsg = ";?qxtNwnDD\IS?IS`pSOzeW[jR_`oFSxUkWH=HU?cpZb@q=AVt@cQ]t["
                     Exit Select

                  Case SocketError.AddressNotAvailable
                     IDMsg = ";cGyzEqdjUSjcFgf?rLSXlF;=noEcO?<IlIaIO_EYo]\DfNKW]t["
                     Exit Select

                  Case SocketError.IsConnected
                     IDMsg = ";DlZVeB;orIcEWzW<]dP;SbEc`g?MTD`i^;Sz[uHsXRS[\t`asRp]uvKk_DZR]X["
                     Exit Select

                  Case SocketError.NotConnected
                     IDMsg = "[EBADchB@bnkk`rlOxMmezDjwKIVVZlwQdeR=TX_KC?oWgH]t["
                     Exit Select

                  Case SocketError.TimedOut
                     IDMsg = "CYKH@T\sabDvunNNrwPr[@\XWGG>kpREDHvcGtLNLew=GzjVQgkXm]s[]"
                     Exit Select

                  Case SocketError.ConnectionRefused
                     IDMsg = "[]`Rd<=ZL[b[GZbY^VWhG<XqXAh`usB<>AX]AhCKRvm;DQsyCWb?hrMTLOr]OhYjeC@J>zkPU]R["
                     Exit Select

                  Case SocketError.HostUnreachable
                     IDMsg = "W]PoZMtSkxV_qaFxvHkimgvsvo=UkSjKhvMdaMv[]"
                     Exit Select

                  Case Else
                     IDMsg = "CkOphVBBUkaJH`sY=etP<IHFap`D\Je]@XQ[]"
                     If errMsgOn Then

                        errMsg = Decrypt("OM;fj_V\oyiEukiCsp_Q\praVdtbsCU<rgRr`Cnd>cL[rbwGkPmp;MI[t]jGM<nDuax[]", "", "", Nothing)
                        MessageBox.Show(errMsg & CStr(errConnection.ErrorCode) & ". " & errConnection.Message)

                     End If

               End Select

               ' Reached for every code except the retried one, because the Exit Try above
               ' bypasses it.
               args(0) = Decrypt(IDMsg, "", "", Nothing)
               If serverMode Then

                  If Not (winServer Is Nothing) Then

                     winServer.Invoke(winServer.dlmStatusDisplay, args)

                  End If

               Else

                  If Not (winClient Is Nothing) Then

                     winClient.Invoke(winClient.dlmStatusDisplay, args)

                  End If

               End If

            Catch errConnection2 As SocketException

               ' Same mapping as above, for a failure of the retry; here AddressAlreadyInUse gets
               ' its own message, because no further retry is made.
               Select Case errConnection2.ErrorCode

                  Case SocketError.AccessDenied
                     IDMsg = ";?qxtNwnDD\IS?IS`pSOzeW[jR_`oFSxUkWH=HU?cpZb@q=AVt@cQ]t["
                     Exit Select

                  Case SocketError.AddressAlreadyInUse
                     IDMsg = "g@SYS@WBm]TDbb=;<XFRs?;raoP;^m<V[F\hvpQspr^iDTqjfDC[]"
                     Exit Select

                  Case SocketError.AddressNotAvailable
                     IDMsg = ";cGyzEqdjUSjcFgf?rLSXlF;=noEcO?<IlIaIO_EYo]\DfNKW]t["
                     args(0) = Decrypt(IDMsg, "", "", Nothing)
                     Exit Select

                  Case SocketError.IsConnected
                     IDMsg = ";DlZVeB;orIcEWzW<]dP;SbEc`g?MTD`i^;Sz[uHsXRS[\t`asRp]uvKk_DZR]X["
                     Exit Select

                  Case SocketError.NotConnected
                     IDMsg = "[EBADchB@bnkk`rlOxMmezDjwKIVVZlwQdeR=TX_KC?oWgH]t["
                     Exit Select

                  Case SocketError.TimedOut
                     IDMsg = "CYKH@T\sabDvunNNrwPr[@\XWGG>kpREDHvcGtLNLew=GzjVQgkXm]s[]"
                     Exit Select

                  Case SocketError.ConnectionRefused
                     IDMsg = "[]`Rd<=ZL[b[GZbY^VWhG<XqXAh`usB<>AX]AhCKRvm;DQsyCWb?hrMTLOr]OhYjeC@J>zkPU]R["
                     Exit Select

                  Case SocketError.HostUnreachable
                     IDMsg = "W]PoZMtSkxV_qaFxvHkimgvsvo=UkSjKhvMdaMv[]"
                     Exit Select

                  Case Else
                     IDMsg = "CkOphVBBUkaJH`sY=etP<IHFap`D\Je]@XQ[]"
                     If errMsgOn Then

                        errMsg = Decrypt("[svT@\TbpUG>vFUyT^vszuRpJId;ZKEKtzoVge>fUdPss=hGfiqgNb\gHGeDJlfI^]S[", "", "", Nothing)
                        MessageBox.Show(errMsg & CStr(errConnection2.ErrorCode) & ". " & errConnection2.Message)

                     End If

               End Select

               args(0) = Decrypt(IDMsg, "", "", Nothing)
               If serverMode Then

                  If Not (winServer Is Nothing) Then

                     winServer.Invoke(winServer.dlmStatusDisplay, args)

                  End If

               Else

                  If Not (winClient Is Nothing) Then

                     winClient.Invoke(winClient.dlmStatusDisplay, args)

                  End If

               End If

            Catch excErr As Exception

               ' A non-socket failure of the retry shows the exception text itself as the status,
               ' instead of a stored message.
               If errMsgOn Then

                  errMsg = Decrypt("sibccXfPWQsYDaDhNz_EGneF;Bn\>vIR=lzOEtUmb\nFOugW];I?hdwz_jE>[ow>g^nRtKd]g[", "", "", Nothing)
                  MessageBox.Show(errMsg & excErr.Message)

               End If

               args(0) = excErr.Message
               If serverMode Then

                  If Not (winServer Is Nothing) Then

                     winServer.Invoke(winServer.dlmStatusDisplay, args)

                  End If

               Else

                  If Not (winClient Is Nothing) Then

                     winClient.Invoke(winClient.dlmStatusDisplay, args)

                  End If

               End If

            End Try

         Catch errOther As Exception

            ' Catches non-socket exceptions from the first Connect, such as a
            ' NullReferenceException when New failed before the socket was created.
            If errMsgOn Then

               errMsg = Decrypt("q\Er?u`xcsixLJ^m`x?@@DcbPdta<srAaiGb`n\KQ^X`pBExx?eLG?RiMT?Nnxylq>GGSrf]>[", "", "", Nothing)
               MessageBox.Show(errMsg & errOther.Message)

            End If

            args(0) = errOther.Message
            If serverMode Then

               If Not (winServer Is Nothing) Then

                  winServer.Invoke(winServer.dlmStatusDisplay, args)

               End If

            Else

               If Not (winClient Is Nothing) Then

                  winClient.Invoke(winClient.dlmStatusDisplay, args)

               End If

            End If

         End Try

         ' Connected is true only if the first attempt or the retry succeeded; otherwise nothing
         ' is registered and the Finally cleans up.
         If connectorSocket.Connected Then

            ' The ID describes both sides of the link: the login name for the remote server, this
            ' machine's host name and address, and the server being connected to.
            connectID = New ID
            With connectID

               .name = remoteServer.loginName
               .hostName = hostName
               ' With a local server present, its IP is used and runAsServer follows serverMode.
               ' Without one, localAddress is used and the entry is marked as a plain client.
               If Not (localServer Is Nothing) Then

                  .IP = localServer.IP
                  .runAsServer = serverMode
                  .connectAsClient = True

               Else

                  .IP = localAddress
                  .runAsServer = False
                  .connectAsClient = True

               End If

               .directConnect = False
               .serverName = remoteServer.name
               .serverHostName = remoteServer.hostName
               .connectToIP = remoteServer.IP
               .connectToPort = remoteServer.port

            End With

            '/// Re-index user input list. ///

            If (serverConnection Is Nothing) Then

               ' First connection: a one-slot array whose slot 0 receives the new entry.
               serverListIndex = 0
               ReDim serverConnection(serverListIndex)

            Else

               ' Compacts the array in place: each non-Nothing entry moves down to the next free
               ' position and its listIndex is updated to match, keeping their order. Example: for
               ' [A, Nothing, B], B moves to slot 1 and slot 2 is cleared, leaving
               ' intLastListIndex at 1.
               intLastListIndex = -1
               For intListIndex = 0 To serverConnection.Length - 1

                  If Not (serverConnection(intListIndex) Is Nothing) Then

                     intLastListIndex = intLastListIndex + 1
                     ' An entry that is already in its compacted position stays where it is.
                     If intLastListIndex < intListIndex Then

                        serverConnection(intLastListIndex) = serverConnection(intListIndex)
                        serverConnection(intLastListIndex).listIndex = intLastListIndex
                        serverConnection(intListIndex) = Nothing

                     End If

                  End If

               Next

               ' The new entry goes just after the last kept one, so in the example
               ' serverListIndex becomes 2. If every slot was Nothing, the index becomes the old
               ' length: an all-empty array of length 2 puts the new entry at index 2.
               If intLastListIndex >= 0 Then

                  serverListIndex = intLastListIndex + 1

               Else

                  serverListIndex = serverConnection.Length

               End If

               ' ReDim Preserve resizes to serverListIndex + 1 slots and keeps the compacted
               ' entries, so [A, B, Nothing] stays length 3 with slot 2 free. The Else branch is
               ' reached only when the existing array had no slots.
               If serverListIndex > 0 Then

                  ReDim Preserve serverConnection(serverListIndex)

               Else

                  ReDim serverConnection(serverListIndex)

               End If


            End If

            ' The count includes the new entry: in the example, index 2 gives a count of 3, which
            ' is compared with maxRequestLimit.
            serverListCount = serverListIndex + 1
            If serverListCount <= maxRequestLimit Then

               If serverMode Then

                  If Not (winServer Is Nothing) Then

                     If Not winServer.btnSend.Enabled Then

                        winServer.btnSend.Enabled = True

                     End If

                  End If

               Else

                  If Not (winClient Is Nothing) Then

                     If Not winClient.btnSend.Enabled Then

                        winClient.btnSend.Enabled = True

                     End If

                  End If

               End If

               ' The ConnectionServer receives the connected socket and its ID. Receiver is then
               ' called directly on this thread, and the Finally block below closes the socket
               ' only after Receiver returns or throws.
               serverConnection(serverListIndex) = New ConnectionServer(connectorSocket, connectID)
               Try

                  serverConnection(serverListIndex).Receiver()

               Catch errUserConnection As Exception

                  If errMsgOn Then

                     errMsg = Decrypt("G<;fkaI;HDUSW;><dhdtQS@M]elGi<Db?h@oCdosnDI@;T]NDbYaFcHQdTmq[QwVruE[]", "", "", Nothing)
                     MessageBox.Show(errMsg & errUserConnection.Message)

                  End If

               End Try

            Else

               ' Over the limit, no ConnectionServer is created but the Send button is still
               ' enabled; the Finally block then closes the connected socket.
               If serverMode Then

                  If Not (winServer Is Nothing) Then

                     If Not winServer.btnSend.Enabled Then

                        winServer.btnSend.Enabled = True

                     End If

                  End If

               Else

                  If Not (winClient Is Nothing) Then

                     If Not winClient.btnSend.Enabled Then

                        winClient.btnSend.Enabled = True

                     End If

                  End If

               End If

            End If

         End If

      Catch errActivity As SocketException

         '/// Who cares if the form has already closed. ///

         If Not appExit Then

            ' Socket errors that escape the stages above are mapped to the same status messages as
            ' the first attempt.
            Select Case errActivity.ErrorCode

               Case SocketError.AccessDenied
                  IDMsg = ";?qxtNwnDD\IS?IS`pSOzeW[jR_`oFSxUkWH=HU?cpZb@q=AVt@cQ]t["
                  Exit Select

               Case SocketError.AddressAlreadyInUse
                  IDMsg = "g@SYS@WBm]TDbb=;<XFRs?;raoP;^m<V[F\hvpQspr^iDTqjfDC[]"
                  Exit Select

               Case SocketError.AddressNotAvailable
                  IDMsg = ";cGyzEqdjUSjcFgf?rLSXlF;=noEcO?<IlIaIO_EYo]\DfNKW]t["
                  Exit Select

               Case SocketError.IsConnected
                  IDMsg = ";DlZVeB;orIcEWzW<]dP;SbEc`g?MTD`i^;Sz[uHsXRS[\t`asRp]uvKk_DZR]X["
                  Exit Select

               Case SocketError.NotConnected
                  IDMsg = "[EBADchB@bnkk`rlOxMmezDjwKIVVZlwQdeR=TX_KC?oWgH]t["
                  Exit Select

               Case SocketError.TimedOut
                  IDMsg = "CYKH@T\sabDvunNNrwPr[@\XWGG>kpREDHvcGtLNLew=GzjVQgkXm]s[]"
                  Exit Select

               Case SocketError.ConnectionRefused
                  IDMsg = "[]`Rd<=ZL[b[GZbY^VWhG<XqXAh`usB<>AX]AhCKRvm;DQsyCWb?hrMTLOr]OhYjeC@J>zkPU]R["
                  Exit Select

               Case SocketError.HostUnreachable
                  IDMsg = "W]PoZMtSkxV_qaFxvHkimgvsvo=UkSjKhvMdaMv[]"
                  Exit Select

               Case Else
                  IDMsg = "CkOphVBBUkaJH`sY=etP<IHFap`D\Je]@XQ[]"
                  If errMsgOn Then

                     errMsg = Decrypt("HQHHVp__P__C;CVxm]HlQnAcJAT;pPQdz\WdFmOwO^^wjmNRYXLLVvQfnTYprLJ]x[", "", "", Nothing)
                     MessageBox.Show(errMsg & CStr(errActivity.ErrorCode) & ". " & errActivity.Message)

                  End If

            End Select

            args(0) = Decrypt(IDMsg, "", "", Nothing)
            If serverMode Then

               If Not (winServer Is Nothing) Then

                  winServer.Invoke(winServer.dlmStatusDisplay, args)

               End If

            Else

               If Not (winClient Is Nothing) Then

                  winClient.Invoke(winClient.dlmStatusDisplay, args)

               End If

            End If

         End If

      Catch errOther As Exception

         ' Any other exception gets one fixed status message, plus the exception text in a message
         ' box when errMsgOn is set.
         If Not appExit Then

            IDMsg = "QG=@RqkoT;Ps_@@nHwisJUxPcA`tfCKMjiD<vgi]k["
            args(0) = Decrypt(IDMsg, "", "", Nothing)
            If serverMode Then

               If Not (winServer Is Nothing) Then

                  winServer.Invoke(winServer.dlmStatusDisplay, args)

               End If

            Else

               If Not (winClient Is Nothing) Then

                  winClient.Invoke(winClient.dlmStatusDisplay, args)

               End If

            End If

            If errMsgOn Then

               errMsg = Decrypt("_aJcA\uHFQKwrHE;]Efalfcz=fIN\qHmvp_fDb@P?ob;OCipx>JiY`P]l[", "", "", Nothing)
               MessageBox.Show(errMsg & errOther.Message)

            End If

         End If


      Finally

         ' Cleanup runs on every path, including success. Shutdown is called only on a connected
         ' socket, then the socket is closed and all connection state is cleared, so a second
         ' Connect on this instance has no socket to use.
         Try

            If Not (connectorSocket Is Nothing) Then

               If connectorSocket.Connected Then

                  connectorSocket.Shutdown(SocketShutdown.Both)

               End If

               connectorSocket.Close()
               connectorSocket = Nothing

            End If

            connectID = Nothing
            remoteEndPoint = Nothing
            localEndPoint = Nothing

         Catch errGeneral As Exception

            If errMsgOn Then

               errMsg = Decrypt("_`KJebtPVC`@iLGIojnXJ\mc^MO>[CqNLIPXae\Hgi>oPBxUDEG=?KAyH;YQs^?kfObP[qo[]", "", "", Nothing)
               MessageBox.Show(errMsg & errGeneral.Message)

            End If

         End Try

         ' Resets the status LED: stops its timer, shows the first image of imgLED if it has one,
         ' and refreshes the picture. Errors here are ignored.
         Try

            If serverMode Then

               If Not winServer Is Nothing Then

                  With winServer
                     If .tmrStatusLED.Enabled Then .tmrStatusLED.Enabled = False
                     If (.imgLED.Images.Count > 0) Then .picStatusLED.Image = .imgLED.Images(0)
                     .picStatusLED.Refresh()
                  End With

               End If

            Else

               If Not winClient Is Nothing Then

                  With winClient
                     If .tmrStatusLED.Enabled Then .tmrStatusLED.Enabled = False
                     If (.imgLED.Images.Count > 0) Then .picStatusLED.Image = .imgLED.Images(0)
                     .picStatusLED.Refresh()
                  End With

               End If

            End If

         Catch excException As Exception
         End Try

      End Try

   End Sub

End Class
