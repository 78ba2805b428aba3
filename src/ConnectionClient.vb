Option Strict On
Option Explicit On 

Imports System.Net.Sockets
Imports System.Threading
Imports System.IO

''' <summary>
''' Serves one accepted socket on its own worker thread. It waits for a login message and accepts or
''' rejects the peer. After an accept it relays chat messages and keeps the shared module-level
''' state in step until the socket drops, then announces the departure. That state is the
''' clientConnection, serverConnection, onlineList, linkServerList and disconnectClient arrays,
''' which this object reaches through listIndex.
''' </summary>
Friend Class ConnectionClient
	''' <summary>
	''' One-element argument array passed to winServer.Invoke for the display delegates. Slot 0 is
	''' overwritten before each call (a status string, the online list or a display message), so the
	''' same array is reused for every UI update made by this connection.
	''' </summary>
	Private mArgs As Object()
	Private mUser As UserInfo
	''' <summary>
	''' Socket handed to the constructor. Receiver builds the stream, reader and writer from it and
	''' closes it in its Finally block.
	''' </summary>
	Private mSocketID As Socket
	Private mConnectID As ID
	''' <summary>
	''' Created in Receiver from socketID. Other connection threads also test it for Nothing before
	''' forwarding to this peer, so clearing it during cleanup stops further forwarding.
	''' </summary>
	Private mSocketStream As NetworkStream
	''' <summary>
	''' Reads length-prefixed strings (BinaryReader.ReadString), first on the ReadLoginRequest
	''' thread and later in Receiver's main loop.
	''' </summary>
	Private mNetReader As BinaryReader
	''' <summary>
	''' Written by this object's Receiver and also by other connection threads when they relay
	''' messages to this peer. They take SyncLock on this ConnectionClient object before writing.
	''' </summary>
	Private mNetWriter As BinaryWriter
	''' <summary>
	''' Last outgoing message built for this peer. Other threads assign it too, just before writing
	''' it out, so it holds whichever message was prepared last.
	''' </summary>
	Private mSendMsg As InstantMessage
	''' <summary>
	''' Last message parsed from this peer. When another thread forwards a SendRequest here, it
	''' replaces this message's msgID with a copy of the original sender's ID and builds the
	''' outgoing message from that.
	''' </summary>
	Private mReceiveMsg As InstantMessage
	''' <summary>
	''' Slot of this connection in clientConnection and disconnectClient. It is copied from
	''' clientListIndex in the constructor and used for the rest of the connection's life to skip
	''' itself and to read its own disconnect flag.
	''' </summary>
	Private mListIndex As Integer
	''' <summary>
	''' Hand-off buffer between the ReadLoginRequest thread, which fills it, and Receiver's login
	''' wait loop, which polls its length.
	''' </summary>
	Private mReadStr As String

	Friend Property args() As Object()
		Get
			Return mArgs
		End Get
		Set(ByVal Value As Object())
			mArgs = Value
		End Set
	End Property

	Friend Property user() As UserInfo
		Get
			Return mUser
		End Get
		Set(ByVal Value As UserInfo)
			mUser = Value
		End Set
	End Property

	Friend Property socketID() As Socket
		Get
			Return mSocketID
		End Get
		Set(ByVal Value As Socket)
			mSocketID = Value
		End Set
	End Property

	Friend Property connectID() As ID
		Get
			Return mConnectID
		End Get
		Set(ByVal Value As ID)
			mConnectID = Value
		End Set
	End Property

	Friend Property socketStream() As NetworkStream
		Get
			Return mSocketStream
		End Get
		Set(ByVal Value As NetworkStream)
			mSocketStream = Value
		End Set
	End Property

	Friend Property netReader() As BinaryReader
		Get
			Return mNetReader
		End Get
		Set(ByVal Value As BinaryReader)
			mNetReader = Value
		End Set
	End Property

	Friend Property netWriter() As BinaryWriter
		Get
			Return mNetWriter
		End Get
		Set(ByVal Value As BinaryWriter)
			mNetWriter = Value
		End Set
	End Property

	Friend Property sendMsg() As InstantMessage
		Get
			Return mSendMsg
		End Get
		Set(ByVal Value As InstantMessage)
			mSendMsg = Value
		End Set
	End Property

	Friend Property receiveMsg() As InstantMessage
		Get
			Return mReceiveMsg
		End Get
		Set(ByVal Value As InstantMessage)
			mReceiveMsg = Value
		End Set
	End Property

	Friend Property listIndex() As Integer
		Get
			Return mListIndex
		End Get
		Set(ByVal Value As Integer)
			mListIndex = Value
		End Set
	End Property

	Friend Property readStr() As String
		Get
			' A Nothing value is normalised to an empty string on read, so Receiver can test
			' readStr.Length without a null check.
			If mReadStr Is Nothing Then mReadStr = String.Empty
			Return mReadStr
		End Get
		Set(ByVal Value As String)
			' Nothing is stored as an empty string here too, so the getter's normalisation holds
			' whichever path sets the value.
			If Value Is Nothing Then
				mReadStr = String.Empty
			Else
				mReadStr = Value
			End If
		End Set
	End Property
	
	''' <summary>
	''' Records the socket, claims a disconnect flag at clientListIndex and starts Receiver on a new
	''' thread, so the constructor returns at once. If connectSocket is Nothing, nothing is
	''' registered and no thread starts; only args is allocated.
	''' </summary>
	Public Sub New(ByVal connectSocket As Socket)
		Try
			' A one-element array (index 0 only), matching the single parameter of each display
			' delegate that Receiver invokes.
			args = New Object(0) {}
			If connectSocket IsNot Nothing Then
				socketID = connectSocket
				listIndex = clientListIndex
				' Resizes disconnectClient to exactly listIndex + 1 elements and keeps the lower
				' flags. For example, with listIndex 3 and a two-element array the result has four
				' elements, and flag 3 is then cleared so the read loop may run.
				ReDim Preserve disconnectClient(listIndex)
				disconnectClient(listIndex) = False

				' Receiver blocks on socket reads, so it gets its own thread instead of running on
				' the caller's.
				Dim myThread As New Thread(New ThreadStart(AddressOf Receiver))
				myThread.Start()
			End If
		Catch Except As Exception
			' Errors from setup are shown in a message box only when the global errMsgOn is set;
			' otherwise they are dropped.
			If errMsgOn = True Then
				MessageBox.Show(Decrypt("@h`m]lqi?d<TCNxp^O[The_\fcZ?Iz?Uzl[iZSFBMLjv\eoWi@ThB>Hu_^m]n[", String.Empty, String.Empty, vbNullString) & Except.Message)
			End If
		End Try
	End Sub
	
	''' <summary>
	''' Runs on its own thread so that Receiver can stop waiting for the login string after a
	''' bounded number of timeCount changes instead of blocking forever in ReadString. Any read
	''' failure is swallowed, which leaves readStr empty, and the wait loop then ends by count.
	''' </summary>
	Private Sub ReadLoginRequest()
		Try
			' Read info from client.
			readStr = netReader.ReadString
		Catch Except As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Drives the whole connection. It reads the login message and validates it against the
	''' registration key, duplicate peers, the access list and the password. It sends the login
	''' response, then loops reading messages until the socket closes or disconnectClient(listIndex)
	''' is set. The Catch blocks report failures to the status window, and Finally removes this peer
	''' from the shared lists and tells the other peers.
	''' </summary>
	Private Sub Receiver()
		Dim myThread As Thread
		Dim i As Integer
		Dim j As Integer
		Dim l As Integer
		Dim myCount As Integer
		Dim stopPar As Integer
		Dim waitCount As Long
		Dim mySocketOK As Boolean
		Dim oldLogin As Boolean
		Dim loadInfo As Boolean
		Dim onList As Boolean
		Dim dataAdded As Boolean
		Dim listChanged As Boolean
		Dim res As ResultType
		Dim rndNum As Random
		Dim idList() As ID
		Dim idShortList() As ID
		Dim removeList() As ID
		Dim sendStatus() As MemberStatus
		Dim myPrefs As Preferences
		Dim strBuild As Text.StringBuilder
		Dim tmpStr As String
		Dim cmdStr As String
		Dim statusStr As String
		Dim rejectNote As String
		Dim userName As String
		Dim myName As String
		Dim myHostName As String
		Dim myIP As String
		Dim newName As String
		Dim newHostName As String
		Dim newIP As String
		Dim newServerName As String
		Dim newServerHostName As String
		Dim newConnectIP As String
		Dim msgName As String
		Dim msgHostName As String
		Dim msgIP As String
		Dim msgServerName As String
		Dim msgServerHostName As String
		Dim msgConnectIP As String
		Dim rcvName As String
		Dim rcvHostName As String
		Dim rcvIP As String
		Dim rcvServerName As String
		Dim rcvServerHostName As String
		Dim rcvConnectIP As String
		Dim entryName As String
		Dim entryHostName As String
		Dim entryIP As String
		Dim entryServerName As String
		Dim entryServerHostName As String
		Dim entryConnectIP As String
		Dim entryLinkHost As String
		Dim entryLinkIP As String
		Dim srvLinkHost As String
		Dim srvLinkIP As String
		Dim conName As String
		Dim conHostName As String
		Dim conIP As String
		Dim conServerName As String
		Dim conServerHostName As String
		Dim conConnectIP As String
		Dim conLinkHost As String
		Dim conLinkIP As String
		' Framing markers. A received string is treated as a message only if the begin marker
		' occurs and the end marker starts past the end of the begin marker.
		Dim strMsgBegin As String = Hash("<Message>")
		Dim strMsgEnd As String = Hash("</Message>")

		Try
			oldLogin = False
			statusStr = String.Empty
			' res stays Unknown unless the login reaches the access or password checks, and the
			' final status message is chosen from it when the login was not accepted.
			res = ResultType.Unknown

			' Create stream and reader/write objects.
			socketStream = New NetworkStream(socketID)
			' Reader and writer share one NetworkStream, so requests and responses travel over the
			' same socket in both directions.
			netReader = New BinaryReader(socketStream)
			netWriter = New BinaryWriter(socketStream)
			If socketID IsNot Nothing AndAlso socketID.Connected = True Then
				readStr = String.Empty
				' Login wait. j counts changes of the shared timeCount seen since entry, and the
				' loop runs while readStr is empty and j <= 10. For example, with no data the loop
				' ends on the 11th observed change (j = 11). A login string that arrives earlier
				' ends it at once.
				myCount = 10
				j = 0
				i = timeCount
				mySocketOK = False
				Do While readStr.Length = 0 AndAlso j <= myCount
					If i <> timeCount Then
						i = timeCount : j += 1
					End If
					' mySocketOK makes the reader thread start once per login attempt, not on
					' every pass of the spinning loop.
					If mySocketOK = False Then
						mySocketOK = True
						Try
							myThread = New Thread(New ThreadStart(AddressOf ReadLoginRequest))
							myThread.Start()
						Catch Except As Exception
							If errMsgOn = True Then
								MessageBox.Show(Decrypt("pFLdyGvQkqo]ftkUeX@MgWLxw?qzW<CR^z_u?Ka@EcUl^xeig=?MyHaadF[`_yu?zZXmfYHAPkJFnvpZaTFqHtl]I[", String.Empty, String.Empty, vbNullString) & Except.Message)
							End If
						End Try
					End If
				Loop
		
				If readStr.Length > 0 Then
					' Takes the string and clears the shared buffer in one step, so the value is
					' not seen a second time.
					tmpStr = readStr : readStr = String.Empty
				Else
					tmpStr = String.Empty
				End If

				' Do we have a login request?
				If tmpStr.Trim.Length > 0 Then
					' Framing check. With the begin marker at index 0 and 10 characters long, the
					' end marker must start at index 11 or later. A string missing either marker,
					' or with them out of order, skips login handling, and the connection closes
					' without a response.
					i = tmpStr.IndexOf(strMsgBegin) : j = tmpStr.IndexOf(strMsgEnd)
					If i >= 0 AndAlso j > i + strMsgBegin.Length Then
						receiveMsg = New InstantMessage(tmpStr)
						' A login is processed only when the parsed message carries both a sender
						' ID and a login request body. Anything else falls through with oldLogin
						' False.
						If receiveMsg.msgID IsNot Nothing AndAlso receiveMsg.msgLoginRequest IsNot Nothing Then
							
							' A copy of the sender's ID is kept as connectID, so the stamps below
							' do not change the message's own ID object.
							connectID = New ID(receiveMsg.msgID)
							
							With localServer
								myName = .name : myHostName = .hostName : myIP = .IP.ToString
							End With
							
							' Marks the peer as a direct client of this server. Its server and
							' link fields point at the local server, so copies later sent to other
							' peers route back through here.
							With connectID
								.connectAsClient = True : .directConnect = True
								.serverName = myName : .serverHostName = myHostName
								.linkHost = myHostName : .linkIP = myIP
								.note = String.Empty
							End With
							
							' The received ID is stamped with this server's name and host as well,
							' keeping it consistent with connectID.
							receiveMsg.msgID.serverName = myName
							receiveMsg.msgID.serverHostName = myHostName
							
							With connectID
								' Snapshots the newcomer's name, host, IP and server fields as
								' strings. The new* values are the reference for every "is this
								' the peer on this connection" comparison in the rest of the
								' method, including cleanup in Finally.
								newName = .name : newHostName = .hostName : newIP = .IP.ToString
								newServerName = .serverName : newServerHostName = .serverHostName
								newConnectIP = .connectToIP.ToString
							End With

							' Check for valid registration info.
							rejectNote = String.Empty : loadInfo = True
							' Registration check, applied only while gbRegValid is set and the
							' peer reports regStat 1. A peer with no keyID is rejected, and so is
							' one presenting this server's own localKeyID.
							If gbRegValid = True AndAlso connectID.regStat = 1 Then
								If connectID.keyID.Length = 0 Then
									rejectNote = "Gi=NmkLQpF>pPOKeNAXPvTGRlcR>KyRroeJlkEM[]" : loadInfo = False
								ElseIf String.Equals(connectID.keyID, localKeyID) = True Then
									rejectNote = "pdKpkeGbLOHflmGb@T_lzy^goYXibf`l?Hqec[j]N[" : loadInfo = False
								End If
							End If
							' A peer that runs as a server is checked for duplicates against other
							' client connections, server connections, the link server list and the
							' online list. It counts as a duplicate when both sides are registered
							' with equal keys, or when host name (case-insensitive) and IP match.
							If connectID.runAsServer AndAlso loadInfo <> False Then
					
								' Do we already have this server connected?  Then reject.
								For i = 0 To clientConnection.Length - 1
									' Skips this connection's own slot, since it is already
									' present in clientConnection while the login is checked.
									If i <> listIndex AndAlso _
											clientConnection(i) IsNot Nothing AndAlso clientConnection(i).connectID IsNot Nothing Then
										If connectID.regStat = 1 AndAlso clientConnection(i).connectID.regStat = 1 AndAlso _
												String.Equals(connectID.keyID, clientConnection(i).connectID.keyID) = True Then
											rejectNote = "pdKpkeGbLOHflmGb@T_lzy^goYXibf`l?Hqec[j]N[" : loadInfo = False  ' already connected
											Exit For
										Else
											conHostName = String.Intern(clientConnection(i).connectID.hostName)
											conIP = String.Intern(clientConnection(i).connectID.IP.ToString)
											If String.Equals(conHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(conIP, newIP) Then
												rejectNote = ";VsLU^TAVKAVvglRLf<[^eWqQlWX=b`YebGJ]aMEzgm;LvoK>an[]" : loadInfo = False  ' already connected
												Exit For
											End If
										End If
									End If
								Next
					
								' For outgoing server connections the comparison uses their
								' serverHostName and connectToIP, the address this server dialled,
								' against the newcomer's own host and IP.
								If Not serverConnection Is Nothing Then
									If loadInfo = True Then
										For i = 0 To serverConnection.Length - 1
											If Not serverConnection(i) Is Nothing AndAlso serverConnection(i).connectID IsNot Nothing Then
												If connectID.regStat = 1 AndAlso serverConnection(i).connectID.regStat = 1 AndAlso _
														String.Equals(connectID.keyID, serverConnection(i).connectID.keyID) = True Then
													rejectNote = "pdKpkeGbLOHflmGb@T_lzy^goYXibf`l?Hqec[j]N[" : loadInfo = False  ' already connected
													Exit For
												Else
													conServerHostName = String.Intern(serverConnection(i).connectID.serverHostName)
													conConnectIP = String.Intern(serverConnection(i).connectID.connectToIP.ToString)
													If String.Equals(conServerHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(conConnectIP, newIP) Then
														rejectNote = ";VsLU^TAVKAVvglRLf<[^eWqQlWX=b`YebGJ]aMEzgm;LvoK>an[]" : loadInfo = False  ' already connected
														Exit For
													End If
												End If
											End If
										Next
									End If
								End If
								
								' A server already known through another route, found in
								' linkServerList by key or host/IP, is also refused.
								If connectID.runAsServer AndAlso Not linkServerList Is Nothing Then
									If loadInfo = True Then
										For i = 0 To linkServerList.Length - 1
											If connectID.regStat = 1 AndAlso linkServerList(i).regStat = 1 AndAlso _
													String.Equals(connectID.keyID, linkServerList(i).keyID) = True Then
												rejectNote = "pdKpkeGbLOHflmGb@T_lzy^goYXibf`l?Hqec[j]N[" : loadInfo = False  ' already connected
												Exit For
											Else
												conHostName = String.Intern(linkServerList(i).hostName)
												conIP = String.Intern(linkServerList(i).IP.ToString)
												If String.Equals(conHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(conIP, newIP) Then
													rejectNote = ";VsLU^TAVKAVvglRLf<[^eWqQlWX=b`YebGJ]aMEzgm;LvoK>an[]" : loadInfo = False  ' already connected
													Exit For
												End If
											End If
										Next
									End If
								End If
					
								' An entry already in the online list under the same key or
								' host/IP also refuses the new server.
								If connectID.runAsServer AndAlso Not onlineList Is Nothing Then
									If loadInfo = True Then
										For i = 0 To onlineList.Length - 1
											If connectID.regStat = 1 AndAlso onlineList(i).regStat = 1 AndAlso _
													String.Equals(connectID.keyID, onlineList(i).keyID) = True Then
												rejectNote = "pdKpkeGbLOHflmGb@T_lzy^goYXibf`l?Hqec[j]N[" : loadInfo = False  ' already connected
												Exit For
											Else
												conHostName = onlineList(i).hostName : conIP = onlineList(i).IP.ToString
												If String.Equals(conHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(conIP, newIP) Then
													rejectNote = ";VsLU^TAVKAVvglRLf<[^eWqQlWX=b`YebGJ]aMEzgm;LvoK>an[]" : loadInfo = False  ' already connected
													Exit For
												End If
											End If
										Next
									End If
								End If
							
							ElseIf loadInfo = True Then
								' Other users.
								For i = 0 To clientConnection.Length - 1
									' For a peer that is not a server, the duplicate test is by
									' registration key alone. Two clients on the same host and IP
									' are allowed as long as their keys differ or they are not
									' both registered.
									If i <> listIndex AndAlso _
											clientConnection(i) IsNot Nothing AndAlso clientConnection(i).connectID IsNot Nothing Then
										If connectID.regStat = 1 AndAlso clientConnection(i).connectID.regStat = 1 AndAlso _
												String.Equals(connectID.keyID, clientConnection(i).connectID.keyID) = True Then
											rejectNote = "pdKpkeGbLOHflmGb@T_lzy^goYXibf`l?Hqec[j]N[" : loadInfo = False  ' already connected
											Exit For
										End If
									End If
								Next
					
								If Not serverConnection Is Nothing Then
									If loadInfo = True Then
										For i = 0 To serverConnection.Length - 1
											If Not serverConnection(i) Is Nothing AndAlso serverConnection(i).connectID IsNot Nothing Then
												If connectID.regStat = 1 AndAlso serverConnection(i).connectID.regStat = 1 AndAlso _
														String.Equals(connectID.keyID, serverConnection(i).connectID.keyID) = True Then
													rejectNote = "pdKpkeGbLOHflmGb@T_lzy^goYXibf`l?Hqec[j]N[" : loadInfo = False  ' already connected
													Exit For
												End If
											End If
										Next
									End If
								End If
					
								If connectID.runAsServer AndAlso Not linkServerList Is Nothing Then
									If loadInfo = True Then
										For i = 0 To linkServerList.Length - 1
											If connectID.regStat = 1 AndAlso linkServerList(i).regStat = 1 AndAlso _
													String.Equals(connectID.keyID, linkServerList(i).keyID) = True Then
												rejectNote = "pdKpkeGbLOHflmGb@T_lzy^goYXibf`l?Hqec[j]N[" : loadInfo = False  ' already connected
												Exit For
											End If
										Next
									End If
								End If
				
								If connectID.runAsServer AndAlso Not onlineList Is Nothing Then
									If loadInfo = True Then
										For i = 0 To onlineList.Length - 1
											If connectID.regStat = 1 AndAlso onlineList(i).regStat = 1 AndAlso _
													String.Equals(connectID.keyID, onlineList(i).keyID) = True Then
												rejectNote = "pdKpkeGbLOHflmGb@T_lzy^goYXibf`l?Hqec[j]N[" : loadInfo = False  ' already connected
												Exit For
											End If
										Next
									End If
								End If
							End If
						
							' The access list check on the peer's host and IP runs first. If any
							' earlier check cleared loadInfo, the login is rejected even when the
							' access list passes.
							If AccessListCheckOK(serverPrefs, connectID.hostName, connectID.IP.ToString) AndAlso loadInfo <> False Then
				
								' Accepted only if the peer sent a non-empty name and its password
								' string equals localServer.pass exactly. A blank name or a wrong
								' password gets an Invalid response instead of Reject.
								If connectID.name.Length > 0 AndAlso String.Equals(receiveMsg.msgLoginRequest.pwd, localServer.pass) Then
									' Local user accept.
									res = ResultType.Accept : oldLogin = True
								Else
									' Local user reject.
									res = ResultType.Invalid
					
									' The Invalid response carries no note. oldLogin stays False,
									' so the read loop is skipped and the connection closes after
									' the status message.
									Try
										If receiveMsg.msgID IsNot Nothing AndAlso socketStream.CanWrite Then
											sendMsg = New InstantMessage(receiveMsg.msgID, MessageType.LoginResponse)
											sendMsg.msgLoginResponse.result = ResultType.Invalid : sendMsg.msgLoginResponse.note = String.Empty
											netWriter.Write(sendMsg.GetMsgStr) : netWriter.Flush()
										End If
									Catch Except As Exception
										If errMsgOn = True Then
											MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
										End If
									End Try
								End If
					
							Else
								' Reject covers an access list refusal or any duplicate or
								' registration refusal found above.
								res = ResultType.Reject
				
								Try
									If receiveMsg.msgID IsNot Nothing AndAlso socketStream.CanWrite = True Then
										' When no specific reason was recorded, for example a
										' plain access list refusal, a default note is used.
										If rejectNote.Length = 0 Then
											rejectNote = "[H;uGsPxsL_;PUTWkVmnVjExa[qyrSepBGLhykko]SKQN]ttPNjE<LFy^OdNU]v["
										End If
										sendMsg = New InstantMessage(receiveMsg.msgID, MessageType.LoginResponse)
										sendMsg.msgLoginResponse.result = ResultType.Reject
										' The note is sent to the peer exactly as stored. Decrypt
										' is applied to the same value only when it is shown
										' locally in the status window.
										sendMsg.msgLoginResponse.note = rejectNote
										netWriter.Write(sendMsg.GetMsgStr) : netWriter.Flush()
									End If
								Catch Except As Exception
									If errMsgOn = True Then
										MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
									End If
								End Try
								
							End If
						End If
					End If
				End If
			
				' Accepted logins only: announce the peer, add it to the online list, tell the
				' other peers about it, then serve its messages.
				If oldLogin = True Then
					
					If Not winConList Is Nothing Then
						' Marks this connection as present in the connection list window when that
						' window exists.
						UpdateConListWindow(connectID, True)
					End If
					
					Try
						' Keeps disconnectClient the same length as clientConnection, so indexing
						' by any client slot, including listIndex, stays in range.
						If clientConnection Is Nothing Then
							disconnectClient = Nothing
						Else
							ReDim Preserve disconnectClient(clientConnection.Length - 1)
						End If
						
						Try	' Send server response to the client.
							' Sends the Accept response. When this server holds valid
							' registration, its regStat and localKeyID travel with it so the peer
							' can run the same key checks.
							If receiveMsg.msgID IsNot Nothing AndAlso socketStream.CanWrite Then
								sendMsg = New InstantMessage(receiveMsg.msgID, MessageType.LoginResponse)
								If gbRegValid = True Then
									sendMsg.msgLoginResponse.regStat = 1 : sendMsg.msgLoginResponse.keyID = localKeyID
								End If
								sendMsg.msgLoginResponse.result = ResultType.Accept : sendMsg.msgLoginResponse.note = String.Empty
								netWriter.Write(sendMsg.GetMsgStr) : netWriter.Flush()
							End If
						Catch Except As Exception
							If errMsgOn = True Then
								MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
							End If
						End Try

						' Extract identification information from the client's request.
						user = New UserInfo
						' Session record for this peer. Its userPrefs starts empty and is replaced
						' by the access preferences the peer sends with its first
						' OnlineListRequest.
						With user
							.userID = connectID.number : .regStat = receiveMsg.msgLoginRequest.regStat : .loginName = newName
							.hostName = newHostName : .userIP = connectID.IP : .userPrefs = New Preferences
						End With
							
						' Display login status message on server message window.
						If Not winServer Is Nothing Then
							' Builds the "logged in" status line from Decrypt text, the login name
							' and a client or server suffix.
							strBuild = New Text.StringBuilder
							strBuild.Append(Decrypt("[ZoeP;aA_vN;rMYWf^DCNxWIk]l[", String.Empty, String.Empty, statusStr))
							strBuild.Append(user.loginName)
							If connectID.runAsServer = True Then
								strBuild.Append(Decrypt("acU_Woaqf^lSomKNAw[LbxxiOFKS]QARFNVp_ifEy[_]b[", String.Empty, String.Empty, statusStr))
							Else
								strBuild.Append(Decrypt(";WOw;IrhyySpyZ[Xm^>LHHJMr][W>MF]h[", String.Empty, String.Empty, statusStr))
							End If
							args(0) = strBuild.ToString : strBuild = Nothing
							' Invoke runs the display delegate on the UI thread. Failures, for
							' example when the window is closing, are ignored so they cannot end
							' the session.
							Try : winServer.Invoke(winServer.dlmStatusDisplay, args) : Catch : End Try
						End If
						
						' Update winServer's display window.
						j = 0
						' Adds the peer to onlineList unless an entry with the same host
						' (case-insensitive) and IP exists. For example, a list of 3 grows to 4
						' with the new entry at index 3, and the window is refreshed only when
						' something was added.
						If Not onlineList Is Nothing Then j = onlineList.Length
						onList = False
						If j > 0 Then
							For i = 0 To j - 1
								If String.Equals(onlineList(i).hostName.ToLower, newHostName.ToLower) AndAlso String.Equals(onlineList(i).IP.ToString, newIP) Then onList = True : Exit For
							Next
						End If
						If onList = False Then
							ReDim Preserve onlineList(j) : onlineList(j) = New ID(connectID)

							If Not winServer Is Nothing Then
								args(0) = onlineList
								Try : winServer.Invoke(winServer.dlmOnlineListDisplay, args) : Catch : End Try
							End If

						End If
						
						' Enable Connect and Disconnect button
						If Not winServer Is Nothing Then
							' The button update goes through Invoke here because the button states
							' belong to the UI thread.
							Try : winServer.Invoke(New MethodInvoker(AddressOf UpdateServerButtons)) : Catch : End Try
						End If
						
						j = 0
						' Announcement entry for the other peers: a copy of this peer marked
						' indirect, with this server as the link, so they reach the newcomer
						' through here.
						ReDim idList(j) : idList(j) = New ID(connectID) : With idList(j)
							.directConnect = False : .linkHost = myHostName : .linkIP = myIP
						End With
						
						' Update all other user list.
						For i = 0 To clientConnection.Length - 1
							
							' Tells every other live client about the newcomer with a
							' ListUpdateRequest. This connection's own slot and entries without a
							' stream are skipped.
							If (i <> listIndex) AndAlso clientConnection(i) IsNot Nothing AndAlso clientConnection(i).connectID IsNot Nothing AndAlso _
									(clientConnection(i).socketStream IsNot Nothing) Then
								
								Try
									' Locking the target connection object keeps this write from
									' interleaving with other threads that forward to the same
									' peer.
									SyncLock clientConnection(i)
										With clientConnection(i)
											.sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
											.sendMsg.msgListUpdateRequest.addEntryList = idList
											.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
										End With
									End SyncLock
								Catch Except As Exception
									If errMsgOn = True Then
										MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
									End If
								End Try
								
							End If

						Next
						
						If Not serverConnection Is Nothing Then
					
							' Update all other user list.
							For i = 0 To serverConnection.Length - 1
							
								' Server connections get the same announcement. The write is not
								' wrapped in a SyncLock here.
								If Not serverConnection(i) Is Nothing AndAlso serverConnection(i).connectID IsNot Nothing AndAlso _
										(Not serverConnection(i).socketStream Is Nothing) Then
								
									Try
										With serverConnection(i)
											.sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
											.sendMsg.msgListUpdateRequest.addEntryList = idList
											.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
										End With
									Catch Except As Exception
										If errMsgOn = True Then
											MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
										End If
									End Try
								
								End If
								
							Next
					
							idList = Nothing
						End If
					
						' Check if the client has disconnected from the server.
						Do While socketID.Connected = True AndAlso disconnectClient(listIndex) = False
							Try
								tmpStr = String.Empty
								' ReadString blocks until a whole length-prefixed string arrives.
								' A closed or broken stream throws, and the outer Catch ends the
								' session.
								If socketStream.CanRead = True Then tmpStr = netReader.ReadString
								
								If tmpStr.Trim.Length > 0 Then

									' A string containing a NUL character is a control command:
									' the text before the first NUL names it. For example, a
									' Hash("Connect To Client") value followed by NUL shows a
									' status line.
									stopPar = tmpStr.IndexOf(Chr(0))
									If stopPar >= 0 Then
					
										If stopPar > 0 Then
											cmdStr = tmpStr.Substring(0, stopPar)
											' Disconnect and Client Stops need no action of their
											' own. Like any other control string, they end the
											' loop below.
											Select Case cmdStr
												Case Hash("Disconnect")
												
												Case Hash("Connect To Client")
													If Not winServer Is Nothing Then
														args(0) = Decrypt(";<F=WU<q??=b=`p?cdqL=prv<B?<Hw>hoW;MYetxX;ugx?yL]fPL<]dfve;Z=qP[]", String.Empty, String.Empty, statusStr)
														Try : winServer.Invoke(winServer.dlmStatusDisplay, args) : Catch : End Try
													End If
											
												Case Hash("Client Stops")
					
											End Select
										End If
								
										' Any string with a NUL ends the session, whether or not
										' its command was recognised.
										disconnectClient(listIndex) = True : Exit Do
									End If
								
									' Same framing test as at login. Strings without a valid
									' begin/end marker pair are dropped silently and the loop
									' keeps reading.
									i = tmpStr.IndexOf(strMsgBegin) : j = tmpStr.IndexOf(strMsgEnd)
									If i >= 0 AndAlso j > i + strMsgBegin.Length Then

										receiveMsg = New InstantMessage(tmpStr)
										' tmpStr is cleared because it is reused below to hold the
										' message content.
										tmpStr = String.Empty
										
										' Extract ID info.
										With receiveMsg.msgID
											' Sender fields are trimmed copies. The msg* values
											' identify the sender in local display and in the
											' sender checks.
											msgName = .name.Trim : msgHostName = .hostName.Trim : msgIP = .IP.ToString
											msgServerName = .serverName.Trim : msgServerHostName = .serverHostName.Trim
											msgConnectIP = .connectToIP.ToString
										End With
											
										' When the message comes from the peer on this connection,
										' the sender name is forced to the name it logged in with,
										' and the ID is marked as a direct connection.
										If String.Equals(msgHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(msgIP, newIP) Then
											If String.Equals(msgName, newName) = False Then msgName = newName
											If receiveMsg.msgID.directConnect = False Then receiveMsg.msgID.directConnect = True
										End If
					
										' Only SendRequest, OnlineListRequest, OnlineListResponse
										' and ListUpdateRequest do work. The other message types
										' are read and ignored.
										Select Case receiveMsg.msgType
											Case MessageType.LoginRequest
											
											Case MessageType.LoginResponse
											
											Case MessageType.SendRequest	' Send the message to the correct user.
								
												' Go through the receiver list.
												tmpStr = receiveMsg.msgSendRequest.content
												' Messages with empty content are not routed.
												If tmpStr.Length > 0 Then
													j = 0 : idList = Nothing
									
													' Keeps only receivers that exist and have both IP
													' and connectToIP set, so the comparisons below can
													' call ToString on them.
													If Not receiveMsg.msgSendRequest.receiverList Is Nothing Then
														For i = 0 To receiveMsg.msgSendRequest.receiverList.Length - 1
															If Not receiveMsg.msgSendRequest.receiverList(i) Is Nothing AndAlso _
																	Not receiveMsg.msgSendRequest.receiverList(i).IP Is Nothing AndAlso _
																	Not receiveMsg.msgSendRequest.receiverList(i).connectToIP Is Nothing Then
																ReDim Preserve idList(j) : idList(j) = receiveMsg.msgSendRequest.receiverList(i) : j += 1
															End If
														Next
													End If
												
													If Not idList Is Nothing Then
											
														' Fills each receiver's linkHost and linkIP from the
														' online list entry with the same host, IP, server
														' host and server IP. The route is then known even
														' when the sender did not supply it.
														If Not onlineList Is Nothing Then
															For i = 0 To idList.Length - 1
								
																With idList(i)
																	rcvName = .name.Trim : rcvHostName = .hostName.Trim : rcvIP = .IP.ToString
																	rcvServerName = .serverName.Trim : rcvServerHostName = .serverHostName.Trim : rcvConnectIP = .connectToIP.ToString
																End With
												
																For l = 0 To onlineList.Length - 1
																	With onlineList(l)
																		entryName = .name : entryHostName = .hostName : entryIP = .IP.ToString
																		entryServerName = .serverName : entryServerHostName = .serverHostName : entryConnectIP = .connectToIP.ToString
																	End With
														
																	If String.Equals(rcvHostName.ToLower, entryHostName.ToLower) AndAlso _
																			String.Equals(rcvIP, entryIP) AndAlso _
																			String.Equals(rcvServerHostName.ToLower, entryServerHostName.ToLower) AndAlso _
																			String.Equals(rcvConnectIP, entryConnectIP) Then
																		idList(i).linkHost = onlineList(l).linkHost : idList(i).linkIP = onlineList(l).linkIP	' Update return path info.
																		Exit For
																	End If
																Next
												
															Next
														End If
												
														sendStatus = Nothing
														j = 0
									
														For i = 0 To idList.Length - 1
									
															' Routes each receiver in order. It may be the
															' sender itself, the local server, or a peer reached
															' through client or server connections. dataAdded
															' records whether a destination was found.
															dataAdded = False
											
															If Not idList(i) Is Nothing Then
									
																With idList(i)
																	rcvName = .name.Trim : rcvHostName = .hostName.Trim : rcvIP = .IP.ToString
																	entryLinkHost = .linkHost.Trim : entryLinkIP = .linkIP.Trim
																	rcvServerName = .serverName.Trim : rcvServerHostName = .serverHostName.Trim : rcvConnectIP = .connectToIP.ToString
																End With
												
																' Check local logged in user 
																If String.Equals(rcvHostName.ToLower, newHostName.ToLower) = True AndAlso String.Equals(rcvIP, newIP) = True Then
																	' A receiver equal to the peer on this connection is
																	' skipped, so the sender does not get its own
																	' message back.
																	dataAdded = True
																ElseIf String.Equals(rcvHostName.ToLower, myHostName.ToLower) AndAlso String.Equals(rcvIP, myIP) Then
											
																	' Check local users.
																	onList = False
																	' The local server is the receiver. The message is
																	' shown only if the sender appears in the server
																	' window's online list view.
																	If Not winServer Is Nothing AndAlso winServer.lvwOnlineList.Items.Count > 0 Then
																		For l = 0 To winServer.lvwOnlineList.Items.Count - 1
																			With winServer.lvwOnlineList.Items(l)
																				' Column layout of the list view depends on
																				' chatListOnly: host and IP are in columns 2 and 3
																				' in that mode, otherwise in columns 1 and 2.
																				If chatListOnly Then
																					entryHostName = .SubItems.Item(2).Text : entryIP = .SubItems.Item(3).Text
																				Else
																					entryHostName = .SubItems.Item(1).Text : entryIP = .SubItems.Item(2).Text
																				End If
																			End With
									
																			If String.Equals(entryHostName.ToLower, msgHostName.ToLower) AndAlso String.Equals(entryIP, msgIP) Then
																				onList = True : Exit For
																			End If
																		Next
																	End If
															
																	' Even a listed sender must pass the server's access
																	' list on its host and IP before anything is shown.
																	If onList = True AndAlso AccessListCheckOK(serverPrefs, receiveMsg.msgID.hostName, receiveMsg.msgID.IP.ToString) Then
											
																		If chatListOnly = True Then
											
																			' In chat-list mode a sender on the chat list gets
																			' the message displayed. Otherwise the message is
																			' stored as a note on the sender's online list
																			' entry.
																			If SenderInChatList(msgHostName, msgIP, entryLinkHost, entryLinkIP, msgServerHostName, msgConnectIP) = True Then
					
																				If Not winServer Is Nothing Then
																					' Ticks And &H7FFFFFFF keeps the low 31 bits, so
																					' CInt cannot overflow. The random msgNumber tags
																					' the display message.
																					rndNum = New Random(CInt(DateTime.Now.Ticks And &H7FFFFFFF))
			
																					With dispMsg
																						.msgNumber = rndNum.Next : .msgSender = msgName : .msgContent = tmpStr
																						.msgDateTime = Now
																					End With
		
																					args(0) = dispMsg
																					
																					Try
																						waitCount = 0
																						' Spins while another thread holds msgDispBusy,
																						' giving up after 10,000,000,000 passes, and then
																						' displays anyway.
																						Do While msgDispBusy = True
																							waitCount += 1 : If waitCount = 10000000000 Then Exit Do
																						Loop
																						winServer.Invoke(winServer.dlmMessageDisplay, args)
																					Catch : End Try
																				End If
													
																			ElseIf Not onlineList Is Nothing Then
																				' Looks for the sender in onlineList by host and IP
																				' to attach the message as a note.
																				For l = 0 To onlineList.Length - 1
																					With onlineList(l)
																						entryHostName = .hostName : entryIP = .IP.ToString : entryServerHostName = .serverHostName : entryConnectIP = .connectToIP.ToString
																					End With
																
																					If String.Equals(msgHostName.ToLower, entryHostName.ToLower) AndAlso String.Equals(msgIP, entryIP) Then
																						' AndAlso binds tighter than OrElse, so the note is
																						' stored in any of three cases: the sender is its
																						' own server; the sender's server matches the
																						' entry's server; or the receiver's link host/IP
																						' equals the entry's server host/IP.
																						If String.Equals(msgHostName.ToLower, msgServerHostName.ToLower) AndAlso String.Equals(msgIP, msgConnectIP) OrElse _
																								(String.Equals(msgServerHostName.ToLower, entryServerHostName.ToLower) AndAlso String.Equals(msgConnectIP, entryConnectIP) OrElse _
																								String.Equals(entryLinkHost.ToLower, entryServerHostName.ToLower) AndAlso String.Equals(entryLinkIP, entryConnectIP)) Then
																							With onlineList(l)
																								' Note text is "(" + sender name + ". " + date in
																								' MMM dd, yyyy form + ". " + long time + ")", then a
																								' line break and the content. It replaces any
																								' earlier note.
																								.note = "(" & msgName & ". "
																								.note &= Format(Now, "MMM dd, yyyy") & ". " & Now.ToLongTimeString & ")"
																								.note &= vbCrLf & tmpStr
																							End With
																							Exit For
																						End If
																					End If
																				Next
																			End If
											
																		ElseIf Not winServer Is Nothing Then
																			' Outside chat-list mode, a listed and permitted
																			' sender has the message shown in the server window
																			' directly.
																			rndNum = New Random(CInt(DateTime.Now.Ticks And &H7FFFFFFF))
																		
																			With dispMsg
																				.msgNumber = rndNum.Next : .msgSender = msgName : .msgContent = tmpStr
																				.msgDateTime = Now
																			End With
			
																			args(0) = dispMsg
																	
																			Try
																				waitCount = 0
																				Do While msgDispBusy = True
																					waitCount += 1 : If waitCount = 10000000000 Then Exit Do
																				Loop
																				winServer.Invoke(winServer.dlmMessageDisplay, args)
																			Catch : End Try
																		
																		End If
																	
																	End If
																
																	' A message for the local server counts as handled
																	' even if the sender was not listed, so it is not
																	' forwarded elsewhere.
																	dataAdded = True
																End If
															
																' Forwarding search. It tries client connections in
																' three passes: a direct match, a client acting as
																' the receiver's server, then a client matching the
																' receiver's link. It then tries server connections
																' the same way. The first hit sends the message and
																' stops.
																If dataAdded = False Then
								
																	' Check other clients.
																	ReDim idShortList(0) : idShortList(0) = New ID(idList(i))
																	idShortList(0).linkHost = myHostName : idShortList(0).linkIP = myIP
																	If Not clientConnection Is Nothing AndAlso Not disconnectClient Is Nothing Then
											
																		For l = 0 To clientConnection.Length - 1
																			' Skips empty slots and connections flagged for
																			' disconnect; l < disconnectClient.Length keeps the
																			' flag lookup in range.
																			If (Not clientConnection(l) Is Nothing) AndAlso l < disconnectClient.Length AndAlso clientConnection(l).connectID IsNot Nothing AndAlso _
																					(disconnectClient(l) = False) Then
			
																				With clientConnection(l).connectID
																					conName = .name : conHostName = .hostName : conIP = .IP.ToString
																					conServerName = .serverName : conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																				End With
								
																				' Pass 1: the receiver is itself a directly
																				' connected client, matched by host name
																				' (case-insensitive) and IP.
																				If String.Equals(rcvHostName.ToLower, conHostName.ToLower) AndAlso String.Equals(rcvIP, conIP) Then
								
																					Try
																						SyncLock clientConnection(l)
																							With clientConnection(l)
																								If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
																									' The original sender's ID is copied into the
																									' target's receiveMsg, so the forwarded SendRequest
																									' carries the sender's identity.
																									.receiveMsg.msgID = New ID(receiveMsg.msgID)
																									.sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
																									.sendMsg.msgSendRequest.content = tmpStr
																									.sendMsg.msgSendRequest.receiverList = idShortList
																									.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																								End If
																							End With
																						End SyncLock
																					Catch Except As Exception
																						' A failed write leaves its text in statusStr, which
																						' becomes the note of the error entry recorded
																						' below.
																						statusStr = Except.Message
																						If errMsgOn = True Then
																							MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																						End If
																					End Try
										
																					' Reaching here marks the receiver handled even when
																					' the write threw or the target had no stream, so
																					' later passes are not tried.
																					dataAdded = True : Exit For
										
																				End If
																			End If
																		Next
										
																		' Pass 2: a client that runs as a server and is the
																		' receiver's server, matched on serverHostName and
																		' connectToIP.
																		If dataAdded = False Then
																			For l = 0 To clientConnection.Length - 1
																				If (Not clientConnection(l) Is Nothing) AndAlso l < disconnectClient.Length AndAlso clientConnection(l).connectID IsNot Nothing AndAlso _
																						(disconnectClient(l) = False) Then
			
																					With clientConnection(l).connectID
																						conName = .name : conHostName = .hostName : conIP = .IP.ToString
																						conServerName = .serverName : conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																					End With
								
																					If clientConnection(l).connectID.runAsServer AndAlso _
																							String.Equals(rcvServerHostName.ToLower, conHostName.ToLower) AndAlso _
																							String.Equals(rcvConnectIP, conIP) Then
																						Try
																							SyncLock clientConnection(l)
																								With clientConnection(l)
																									If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
																										.receiveMsg.msgID = New ID(receiveMsg.msgID)
																										.sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
																										.sendMsg.msgSendRequest.content = tmpStr
																										.sendMsg.msgSendRequest.receiverList = idShortList
																										.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																									End If
																								End With
																							End SyncLock
																						Catch Except As Exception
																							statusStr = Except.Message
																							If errMsgOn = True Then
																								MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																							End If
																						End Try
										
																						dataAdded = True : Exit For
										
																					End If
																				End If
																			Next
																		End If
										
																		' Pass 3: a client that runs as a server and is the
																		' receiver's link. Blank link values never match,
																		' because of the Length > 0 tests.
																		If dataAdded = False Then
																			For l = 0 To clientConnection.Length - 1
																				If (Not clientConnection(l) Is Nothing) AndAlso l < disconnectClient.Length AndAlso clientConnection(l).connectID IsNot Nothing AndAlso _
																						(disconnectClient(l) = False) Then
			
																					With clientConnection(l).connectID
																						conName = .name : conHostName = .hostName : conIP = .IP.ToString
																						conServerName = .serverName : conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																					End With
								
																					If clientConnection(l).connectID.runAsServer AndAlso _
																							String.Equals(entryLinkHost, conHostName) AndAlso entryLinkHost.Length > 0 AndAlso _
																							String.Equals(entryLinkIP, conIP) AndAlso entryLinkIP.Length > 0 Then
								
																						Try
																							SyncLock clientConnection(l)
																								With clientConnection(l)
																									If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
																										.receiveMsg.msgID = New ID(receiveMsg.msgID)
																										.sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
																										.sendMsg.msgSendRequest.content = tmpStr
																										.sendMsg.msgSendRequest.receiverList = idShortList
																										.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																									End If
																								End With
																							End SyncLock
																						Catch Except As Exception
																							statusStr = Except.Message
																							If errMsgOn = True Then
																								MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																							End If
																						End Try
										
																						dataAdded = True : Exit For
										
																					End If
																				End If
																			Next
																		End If
															
																	End If
							
																	' Server connections are tried next, again in three
																	' passes, with the disconnectServer flags used the
																	' same way as disconnectClient.
																	If dataAdded = False AndAlso Not serverConnection Is Nothing AndAlso Not disconnectServer Is Nothing Then
			
																		For l = 0 To serverConnection.Length - 1
								
																			If (Not serverConnection(l) Is Nothing) AndAlso l < disconnectServer.Length AndAlso serverConnection(l).connectID IsNot Nothing AndAlso _
																					(disconnectServer(l) = False) Then
			
																				With serverConnection(l).connectID
																					conName = .name : conHostName = .hostName : conIP = .IP.ToString
																					conServerName = .serverName : conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																				End With
									
																				' Pass 4: the receiver is the server this connection
																				' dialled, compared against the connection's
																				' serverHostName and connectToIP.
																				If String.Equals(rcvHostName.ToLower, conServerHostName.ToLower) AndAlso _
																						String.Equals(rcvIP, conConnectIP) Then
																			
																					Try
																						With serverConnection(l)
																							If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
																								.receiveMsg.msgID = New ID(receiveMsg.msgID)
																								.sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
																								.sendMsg.msgSendRequest.content = tmpStr
																								.sendMsg.msgSendRequest.receiverList = idShortList
																								.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																							End If
																						End With
																					Catch Except As Exception
																						statusStr = Except.Message
																						If errMsgOn = True Then
																							MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																						End If
																					End Try
									
																					dataAdded = True : Exit For
																
																				End If
																			End If
																		Next
		
																		If dataAdded = False Then
																			For l = 0 To serverConnection.Length - 1
								
																				If (Not serverConnection(l) Is Nothing) AndAlso l < disconnectServer.Length AndAlso serverConnection(l).connectID IsNot Nothing AndAlso _
																						(disconnectServer(l) = False) Then
			
																					With serverConnection(l).connectID
																						conName = .name : conHostName = .hostName : conIP = .IP.ToString
																						conServerName = .serverName : conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																					End With
								
																					' Pass 5: the receiver's server is the server this
																					' connection dialled.
																					If String.Equals(rcvServerHostName.ToLower, conServerHostName.ToLower) AndAlso _
																							String.Equals(rcvConnectIP, conConnectIP) Then
																				
																						Try
																							With serverConnection(l)
																								If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
																									.receiveMsg.msgID = New ID(receiveMsg.msgID)
																									.sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
																									.sendMsg.msgSendRequest.content = tmpStr
																									.sendMsg.msgSendRequest.receiverList = idShortList
																									.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																								End If
																							End With
																						Catch Except As Exception
																							statusStr = Except.Message
																							If errMsgOn = True Then
																								MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																							End If
																						End Try
																				
																						dataAdded = True : Exit For
																
																					End If
																				End If
																			Next
																		End If
																	
																		If dataAdded = False Then
																			For l = 0 To serverConnection.Length - 1
								
																				If (Not serverConnection(l) Is Nothing) AndAlso l < disconnectServer.Length AndAlso serverConnection(l).connectID IsNot Nothing AndAlso _
																						(disconnectServer(l) = False) Then
			
																					With serverConnection(l).connectID
																						conName = .name : conHostName = .hostName : conIP = .IP.ToString
																						conServerName = .serverName : conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																					End With
								
																					' Pass 6: the receiver's link host and IP equal the
																					' dialled server. Blank link values are excluded.
																					If String.Equals(entryLinkHost, conServerHostName) AndAlso entryLinkHost.Length > 0 AndAlso _
																							String.Equals(entryLinkIP, conConnectIP) AndAlso entryLinkIP.Length > 0 Then
								
																						Try
																							With serverConnection(l)
																								If Not receiveMsg.msgID Is Nothing AndAlso Not .socketStream Is Nothing Then
																									.receiveMsg.msgID = New ID(receiveMsg.msgID)
																									.sendMsg = New InstantMessage(.receiveMsg.msgID, MessageType.SendRequest)
																									.sendMsg.msgSendRequest.content = tmpStr
																									.sendMsg.msgSendRequest.receiverList = idShortList
																									.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																								End If
																							End With
																						Catch Except As Exception
																							statusStr = Except.Message
																							If errMsgOn = True Then
																								MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																							End If
																						End Try
									
																						dataAdded = True : Exit For
																
																					End If
																				End If
																			Next
																		End If
																	End If
																End If
															
																' No route was found. A MemberStatus with result Err
																' and the last write error text (statusStr) is
																' appended for this receiver.
																If dataAdded = False Then
																	ReDim Preserve sendStatus(j) : sendStatus(j) = New MemberStatus
																	sendStatus(j).result = ResultType.Err : sendStatus(j).note = statusStr
																	j += 1
																End If
															End If
														Next
													End If
												End If
												idList = Nothing
									
											Case MessageType.SendResponse
								
											Case MessageType.OnlineListRequest
												' The peer's preferences sent with the request
												' become its access list for filtering the entries
												' returned to it.
												user.userPrefs = receiveMsg.msgOnlineListRequest.userPrefs
					
												' Set up for the online list request.
												newHostName = receiveMsg.msgID.hostName : idList = Nothing
												' Builds the list to send back. Three kinds of entry
												' are excluded: the peer itself, entries whose
												' server is the peer, and entries linked through the
												' peer. Entries refused by the peer's own access
												' list are also dropped.
												j = 0
												If Not onlineList Is Nothing Then
													For i = 0 To onlineList.Length - 1
														With onlineList(i)
															entryHostName = .hostName : entryIP = .IP.ToString : entryLinkHost = .linkHost : entryLinkIP = .linkIP
															entryServerHostName = .serverHostName : entryConnectIP = .connectToIP.ToString
														End With
														' Do not send the clients info that are not visible to the other user.
														If (String.Equals(entryHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(entryIP, newIP)) = False Then
															If (String.Equals(entryServerHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(entryConnectIP, newIP)) = False Then
																If (String.Equals(entryLinkHost, newHostName) AndAlso entryLinkHost.Length > 0 AndAlso _
																		String.Equals(entryLinkIP, newIP) AndAlso entryLinkIP.Length > 0) = False Then
																	If Not user.userPrefs Is Nothing AndAlso _
																			AccessListCheckOK(user.userPrefs, onlineList(i).hostName, onlineList(i).IP.ToString) = True Then
																		ReDim Preserve idList(j) : idList(j) = New ID(onlineList(i))
																		' Update online list in order to send the server's
																		' usable link host and IP to the client.
																		With idList(j)
																			' Each returned entry is rewritten as indirect with
																			' this server as its link, so the client routes
																			' through here.
																			.directConnect = False : .linkHost = myHostName : .linkIP = myIP : .note = String.Empty
																		End With
																		j += 1
																	End If
																End If
															End If
														End If
													Next
												End If
								
												' Add the server's service to the request.
												ReDim Preserve idList(j) : idList(j) = New ID
												' This server's own entry goes last. For example,
												' with 3 entries kept, idList has 4 and the server
												' is at index 3. It is marked as a server reachable
												' at localServer's IP and port.
												With idList(j)
													' If server isn't a direct link, the client will use the IP specified in the "link Host" and "link IP" to create a direct link.
													.name = myName : .hostName = myHostName : .IP = localServer.IP
													.linkHost = myHostName : .linkIP = myIP
													.runAsServer = True : .connectAsClient = False : .directConnect = False
													.serverName = myName : .serverHostName = myHostName : .connectToIP = localServer.IP : .connectToPort = localServer.port
												End With
											
												' Send the online list and list of link host servers to the client.
												Try
													If socketStream.CanWrite = True AndAlso Not connectID Is Nothing Then
														sendMsg = New InstantMessage(connectID, MessageType.OnlineListResponse)
														' The localUpdate flag is echoed back so the peer
														' can tell a reply to its own local request from a
														' broadcast.
														If receiveMsg.msgOnlineListRequest.localUpdate = True Then
															sendMsg.msgOnlineListResponse.localUpdate = True
														End If
														sendMsg.msgOnlineListResponse.onlineList = idList
														netWriter.Write(sendMsg.GetMsgStr) : netWriter.Flush()
													End If
												Catch Except As Exception
													If errMsgOn = True Then
														MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
													End If
												End Try
												
											Case MessageType.OnlineListResponse
												' One lock with ConnectionServer, so one connection thread at a time rewrites the online list.
												SyncLock ConnectionServer.mListLock
												waitCount = 0
												' Waits while another list update is marked busy,
												' giving up after 10,000,000,000 passes. It then
												' clears both flags itself before taking
												' onlineListBusy.
												Do While onlineListBusy = True OrElse listUpdateBusy = True
													waitCount += 1
													If waitCount = 10000000000 Then
														If onlineListBusy = True Then onlineListBusy = False
														If listUpdateBusy = True Then listUpdateBusy = False
														Exit Do
													End If
												Loop
												onlineListBusy = True
												Try
													' Update online list.
													' Set current user as link host and IP for local clients.
													idList = Nothing : j = 0
													If Not onlineList Is Nothing Then
								
														For i = 0 To onlineList.Length - 1
															With onlineList(i)
																entryHostName = .hostName : entryIP = .IP.ToString : entryLinkHost = .linkHost : entryLinkIP = .linkIP
																entryServerHostName = .serverHostName : entryConnectIP = .connectToIP.ToString
															End With
															' Drops everything learned earlier through this
															' peer: entries served by it or linked through it.
															' The peer's own entry is kept (the inner test), and
															' unrelated entries are kept unchanged.
															If (String.Equals(entryHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(entryIP, newIP)) OrElse _
																	(String.Equals(entryServerHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(entryConnectIP, newIP)) OrElse _
																	(String.Equals(entryLinkHost, newHostName) AndAlso entryLinkHost.Length > 0 AndAlso String.Equals(entryLinkIP, newIP) AndAlso entryLinkIP.Length > 0) Then
										
																If String.Equals(entryHostName.ToLower, newHostName.ToLower) AndAlso String.Equals(entryIP, newIP) Then
																	ReDim Preserve idList(j) : idList(j) = New ID(onlineList(i))
																	j += 1
																End If
															Else
																ReDim Preserve idList(j) : idList(j) = New ID(onlineList(i))
																j += 1
															End If
														Next
									
														If Not idList Is Nothing Then
															' Rebuilds onlineList from the survivors. j ends as
															' its length, so new entries are appended after
															' them. If nothing survived, the list becomes
															' Nothing and j is 0.
															j = idList.Length : ReDim onlineList(j - 1)
															For i = 0 To j - 1
																onlineList(i) = New ID(idList(i))
															Next i
														Else
															onlineList = Nothing : j = 0
														End If
	                   
														idList = Nothing
													End If
								
													If Not receiveMsg.msgOnlineListResponse.onlineList Is Nothing Then
	    
														' Check if the connected persons are directly connected with server.
														For i = 0 To receiveMsg.msgOnlineListResponse.onlineList.Length - 1
															' Marks incoming entries as directConnect when they
															' match a local client connection by host and IP.
															' Server entries are also marked when they match a
															' dialled server connection.
															If Not receiveMsg.msgOnlineListResponse.onlineList(i) Is Nothing AndAlso _
																	Not receiveMsg.msgOnlineListResponse.onlineList(i).IP Is Nothing AndAlso _
																	Not receiveMsg.msgOnlineListResponse.onlineList(i).connectToIP Is Nothing Then
																With receiveMsg.msgOnlineListResponse.onlineList(i)
																	entryHostName = .hostName.Trim : entryIP = .IP.ToString
																End With
	                            
																onList = False
																For l = 0 To clientConnection.Length - 1
																	If Not clientConnection(l) Is Nothing AndAlso Not clientConnection(l).connectID Is Nothing Then
																		With clientConnection(l).connectID
																			conHostName = .hostName : conIP = .IP.ToString
																		End With
																		' Client is a direct link.
																		If String.Equals(entryHostName.ToLower, conHostName.ToLower) AndAlso String.Equals(entryIP, conIP) Then
																			receiveMsg.msgOnlineListResponse.onlineList(i).directConnect = True : onList = True : Exit For
																		End If
																	End If
																Next
				                  
																If onList = False AndAlso receiveMsg.msgOnlineListResponse.onlineList(i).runAsServer = True Then
																	If Not serverConnection Is Nothing Then
																		' Look for direct link servers.
																		For l = 0 To serverConnection.Length - 1
																			If Not serverConnection(l) Is Nothing AndAlso Not serverConnection(l).connectID Is Nothing Then
																				With serverConnection(l).connectID
																					conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																				End With
																				' Server is a direct link.
																				If String.Equals(entryHostName.ToLower, conServerHostName.ToLower) AndAlso _
																						String.Equals(entryIP, conConnectIP) Then
																					receiveMsg.msgOnlineListResponse.onlineList(i).directConnect = True : Exit For
																				End If
																			End If
																		Next
																	End If
																End If
															End If
														Next
			  
														' Update online list if any.
														For i = 0 To receiveMsg.msgOnlineListResponse.onlineList.Length - 1
															' Merges the incoming entries. An entry is skipped
															' when it is this server, already in onlineList by
															' host/IP, or refused by the server access list.
															If Not receiveMsg.msgOnlineListResponse.onlineList(i) Is Nothing AndAlso _
																	Not receiveMsg.msgOnlineListResponse.onlineList(i).IP Is Nothing AndAlso _
																	Not receiveMsg.msgOnlineListResponse.onlineList(i).connectToIP Is Nothing Then
																With receiveMsg.msgOnlineListResponse.onlineList(i)
																	entryName = .name.Trim : entryHostName = .hostName.Trim : entryIP = .IP.ToString
																End With
																onList = False
																' Is it local user/server? if so, skip the user/server.
																If String.Equals(entryHostName.ToLower, myHostName.ToLower) AndAlso String.Equals(entryIP, myIP) Then
																	onList = True
																ElseIf Not onlineList Is Nothing Then
																	'  Any duplicated clients?
																	For l = 0 To onlineList.Length - 1
																		With onlineList(l)
																			If String.Equals(.hostName.ToLower, entryHostName.ToLower) AndAlso String.Equals(.IP.ToString, entryIP) Then
																				onList = True : Exit For
																			End If
																		End With
																	Next
																End If

																'  Add if the user is not in list.
																If onList = False AndAlso AccessListCheckOK(serverPrefs, entryHostName, entryIP) = True Then
				                      
																	' Appended at index j, the current length, so the
																	' list grows by one per accepted entry.
																	ReDim Preserve onlineList(j) : onlineList(j) = New ID(receiveMsg.msgOnlineListResponse.onlineList(i))
				                     
																	' The entry for the peer on this connection keeps
																	' the name it logged in with when it is a server. It
																	' is also marked for the server-field rewrite below.
																	If String.Equals(entryHostName.ToLower, newHostName.ToLower) = True AndAlso String.Equals(entryIP, newIP) Then
																		If onlineList(j).runAsServer AndAlso String.Equals(entryName.ToLower, newName.ToLower) = False Then onlineList(j).name = newName
																		onList = True
																	End If
			                    
																	If onList = False Then
																		' Look for direct link clients.
																		For l = 0 To clientConnection.Length - 1
																			If Not clientConnection(l) Is Nothing AndAlso Not clientConnection(l).connectID Is Nothing Then
																				With clientConnection(l).connectID
																					conHostName = .hostName : conIP = .IP.ToString
																				End With
																				' An entry matching a direct client connection gets
																				' its server fields rewritten to this server as
																				' well.
																				If String.Equals(entryHostName.ToLower, conHostName.ToLower) AndAlso String.Equals(entryIP, conIP) Then
																					onList = True : Exit For
																				End If
																			End If
																		Next
																	End If
				                      
																	If onList = False AndAlso receiveMsg.msgOnlineListResponse.onlineList(i).runAsServer = True Then
																		If Not serverConnection Is Nothing Then
																			' Look for direct link servers.
																			For l = 0 To serverConnection.Length - 1
																				If Not serverConnection(l) Is Nothing AndAlso Not serverConnection(l).connectID Is Nothing Then
																					With serverConnection(l).connectID
																						conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																					End With
																					If String.Equals(entryHostName.ToLower, conServerHostName.ToLower) AndAlso String.Equals(entryIP, conConnectIP) Then
																						Exit For
																					End If
																				End If
																			Next
																		End If
																	End If
			                 
																	' Entries for directly connected peers are rewritten
																	' to name this server as their server, so other
																	' peers route to them through here.
																	If onList = True Then
																		' Update server info.
																		If String.Equals(onlineList(j).serverName.ToLower, myName.ToLower) = False OrElse _
																				String.Equals(onlineList(j).serverHostName.ToLower, myHostName.ToLower) = False OrElse _
																				String.Equals(onlineList(j).connectToIP.ToString, myIP) = False Then
																			With onlineList(j)
																				.serverName = myName : .serverHostName = myHostName
																				.connectToIP = localServer.IP
																			End With
																		End If
																	End If
																
																	j += 1
																End If
															End If
														Next
													End If
		 
													' Update link server list.
													j = 0
													' Compacts linkServerList in place, removing servers
													' tied to this peer by host/IP, server host/IP or
													' link. For example, [S1, X, S2] with X tied becomes
													' [S1, S2]: S2 is copied down to slot 1 and the
													' array is trimmed to two.
													If (Not linkServerList Is Nothing) AndAlso connectID.runAsServer Then
														For i = 0 To linkServerList.Length - 1
															With linkServerList(i)	
																conHostName = .hostName : conIP = .IP.ToString : conLinkHost = .linkHost : conLinkIP = .linkIP
																conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
															End With
															If (Not String.Equals(conHostName.ToLower, newHostName.ToLower) OrElse Not String.Equals(conIP, newIP)) AndAlso _
																	(Not String.Equals(conServerHostName.ToLower, newHostName.ToLower) OrElse Not String.Equals(conConnectIP, newIP)) AndAlso _
																	Not (String.Equals(conLinkHost, newHostName) AndAlso conLinkHost.Length > 0 AndAlso _
																	String.Equals(conLinkIP, newIP) AndAlso conLinkIP.Length > 0) Then
																If j < i Then linkServerList(j) = New ID(linkServerList(i))
																j += 1
															End If
														Next
 
														If j > 0 Then
															' The array is trimmed only when something was
															' removed. When every entry was removed, the list
															' becomes Nothing.
															If j < linkServerList.Length Then ReDim Preserve linkServerList(j - 1)
														Else
															linkServerList = Nothing
														End If
													End If
													
													' Check if direct link exists (add or delete a server).
													loadInfo = False
													For i = 0 To clientConnection.Length - 1
														If Not clientConnection(i) Is Nothing AndAlso Not clientConnection(i).connectID Is Nothing Then
															loadInfo = True : Exit For
														End If
													Next
													If loadInfo = False AndAlso Not serverConnection Is Nothing Then
														For i = 0 To serverConnection.Length - 1
															If Not serverConnection(i) Is Nothing AndAlso Not serverConnection(i).connectID Is Nothing Then
																loadInfo = True : Exit For
															End If
														Next
													End If

													' j starts at the current link list length, so new
													' servers are appended after the existing ones.
													j = 0
													If loadInfo = True Then
														If Not linkServerList Is Nothing Then
															j = linkServerList.Length
														End If
													Else
														linkServerList = Nothing
													End If
													' Adds each incoming server entry not yet in
													' linkServerList. A match needs host, IP, link host,
													' link IP, server host and server IP to agree.
													If Not receiveMsg.msgOnlineListResponse.onlineList Is Nothing Then
														For i = 0 To receiveMsg.msgOnlineListResponse.onlineList.Length - 1
															If Not receiveMsg.msgOnlineListResponse.onlineList(i) Is Nothing AndAlso _
																	Not receiveMsg.msgOnlineListResponse.onlineList(i).IP Is Nothing AndAlso _
																	Not receiveMsg.msgOnlineListResponse.onlineList(i).connectToIP Is Nothing AndAlso _
																	receiveMsg.msgOnlineListResponse.onlineList(i).runAsServer = True Then
				                   
																With receiveMsg.msgOnlineListResponse.onlineList(i)
																	entryHostName = .hostName.Trim : entryIP = .IP.ToString : srvLinkHost = .linkHost.Trim : srvLinkIP = .linkIP.Trim
																	entryServerHostName = .serverHostName.Trim : entryConnectIP = .connectToIP.ToString
																End With
														
																onList = False
																If Not linkServerList Is Nothing Then
																	For l = 0 To linkServerList.Length - 1
																		With linkServerList(l)
																			conHostName = .hostName : conIP = .IP.ToString : conLinkHost = .linkHost : conLinkIP = .linkIP
																			conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																		End With
																		If String.Equals(entryHostName.ToLower, conHostName.ToLower) AndAlso _
																				String.Equals(entryIP, conIP) AndAlso _
																				String.Equals(srvLinkHost.ToLower, conLinkHost.ToLower) AndAlso _
																				String.Equals(srvLinkIP, conLinkIP) AndAlso _
																				String.Equals(entryServerHostName.ToLower, conServerHostName.ToLower) AndAlso _
																				String.Equals(entryConnectIP, conConnectIP) Then
																			onList = True : Exit For
																		End If
																	Next
																End If
																If onList = False Then
																	ReDim Preserve linkServerList(j)
																	linkServerList(j) = New ID(receiveMsg.msgOnlineListResponse.onlineList(i))
																	j += 1
																End If
															End If
														Next
													End If
		 
													' The window shows the merged online list, then the
													' buttons are refreshed to match the new list state.
													If Not winServer Is Nothing Then
														args(0) = onlineList
														Try
															winServer.Invoke(winServer.dlmOnlineListDisplay, args)
														Catch
														End Try
													
														' Enable Connect and Disconnect button
														UpdateServerButtons()
													End If
													
													' A list that is not a local update is rebroadcast
													' to the other clients and servers. It is rewritten
													' with this server as link and ends with this
													' server's own entry, as in the OnlineListRequest
													' reply.
													If receiveMsg.msgOnlineListResponse.localUpdate = False Then
		
														' Send update info to all other local connected users.
														idList = Nothing : j = 0
														If Not onlineList Is Nothing Then
															For i = 0 To onlineList.Length - 1
																ReDim Preserve idList(j) : idList(j) = New ID(onlineList(i))
																With idList(j)
																	.directConnect = False : .linkHost = myHostName : .linkIP = myIP : .note = String.Empty
																End With
																j += 1
															Next
														End If

														' Include the server service.
														ReDim Preserve idList(j) : idList(j) = New ID
														With idList(j)
															.name = myName : .hostName = myHostName : .IP = localServer.IP
															.linkHost = myHostName : .linkIP = myIP
															.runAsServer = True : .connectAsClient = False : .directConnect = False
															.serverName = myName : .serverHostName = myHostName : .connectToIP = localServer.IP : .connectToPort = localServer.port
														End With

														' Sends the rebroadcast to every other client with a
														' stream, skipping this connection's slot.
														For i = 0 To clientConnection.Length - 1
															If (i <> listIndex) AndAlso Not clientConnection(i) Is Nothing AndAlso Not clientConnection(i).connectID Is Nothing AndAlso _
																	(Not clientConnection(i).socketStream Is Nothing) Then
																Try
																	SyncLock clientConnection(i)
																		With clientConnection(i)
																			.sendMsg = New InstantMessage(.connectID, MessageType.OnlineListResponse)
																			.sendMsg.msgOnlineListResponse.onlineList = idList
																			.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																		End With
																	End SyncLock
																Catch Except As Exception
																	If errMsgOn = True Then
																		MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																	End If
																End Try
															End If
														Next
														' Sends the same list to every server connection
														' that has a stream.
														If Not serverConnection Is Nothing Then
															For i = 0 To serverConnection.Length - 1
																If Not serverConnection(i) Is Nothing AndAlso Not serverConnection(i).connectID Is Nothing AndAlso _
																		(Not serverConnection(i).socketStream Is Nothing) Then
																	Try
																		With serverConnection(i)
																			.sendMsg = New InstantMessage(.connectID, MessageType.OnlineListResponse)
																			.sendMsg.msgOnlineListResponse.onlineList = idList
																			.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																		End With
																	Catch Except As Exception
																		If errMsgOn = True Then
																			MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																		End If
																	End Try
																End If
															Next
															idList = Nothing
														End If
													End If
													
												Catch
												End Try
												' Set here inside the lock, and again in Finally, so
												' a later update is not left waiting on this flag.
												onlineListBusy = False
												End SyncLock
									
											Case MessageType.ListUpdateRequest
												' Applies a peer's incremental change: removals
												' first, then additions, then the link list rebuild,
												' then forwarding to the other peers. The same lock
												' and busy-flag wait as OnlineListResponse apply.
												SyncLock ConnectionServer.mListLock
												waitCount = 0
												Do While onlineListBusy = True OrElse listUpdateBusy = True
													waitCount += 1
													If waitCount = 10000000000 Then
														If onlineListBusy = True Then onlineListBusy = False
														If listUpdateBusy = True Then listUpdateBusy = False
														Exit Do
													End If
												Loop
												listUpdateBusy = True
												Try
													listChanged = False
													' Removes each listed entry by host/IP with an
													' in-place shift. For example, [A, B, C, D] removing
													' B: the match at l = 1 sets j = 1, then C and D
													' move to slots 1 and 2. The array is trimmed to [A,
													' C, D].
													If Not receiveMsg.msgListUpdateRequest.removeEntryList Is Nothing AndAlso Not onlineList Is Nothing Then
														For i = 0 To receiveMsg.msgListUpdateRequest.removeEntryList.Length - 1
															' An earlier removal may have emptied the list, in
															' which case the remaining removals are skipped.
															If onlineList Is Nothing Then Exit For
															If Not receiveMsg.msgListUpdateRequest.removeEntryList(i) Is Nothing AndAlso _
																	Not receiveMsg.msgListUpdateRequest.removeEntryList(i).IP Is Nothing AndAlso _
																	Not receiveMsg.msgListUpdateRequest.removeEntryList(i).connectToIP Is Nothing Then
																With receiveMsg.msgListUpdateRequest.removeEntryList(i)
																	conHostName = .hostName.Trim : conIP = .IP.ToString
																End With
																onList = False
																For l = 0 To onlineList.Length - 1
																	If Not onlineList(l) Is Nothing Then
																		With onlineList(l)
																			entryHostName = .hostName : entryIP = .IP.ToString
																		End With
																		If onList = True Then
																			onlineList(j) = New ID(onlineList(l)) : j += 1
																		ElseIf String.Equals(conHostName.ToLower, entryHostName.ToLower) AndAlso String.Equals(conIP, entryIP) Then
																			j = l
																			If listChanged = False Then listChanged = True
																			If onList = False Then onList = True
																		End If
																	End If
																Next
																' When the removed entry was the only one (j = 0),
																' the list becomes Nothing instead of an empty
																' array.
																If onList = True Then
																	If j > 0 Then
																		ReDim Preserve onlineList(j - 1)
																	Else
																		onlineList = Nothing
																	End If
																End If
															End If
														Next
													End If

													' Appends each listed entry that passes the server
													' access list and is not already present by host and
													' IP. listChanged records whether anything changed.
													If Not receiveMsg.msgListUpdateRequest.addEntryList Is Nothing Then
														If onlineList Is Nothing Then
															j = 0
														Else
															j = onlineList.Length
														End If
														For i = 0 To receiveMsg.msgListUpdateRequest.addEntryList.Length - 1
															If Not receiveMsg.msgListUpdateRequest.addEntryList(i) Is Nothing AndAlso _
																	Not receiveMsg.msgListUpdateRequest.addEntryList(i).IP Is Nothing AndAlso _
																	Not receiveMsg.msgListUpdateRequest.addEntryList(i).connectToIP Is Nothing Then
																With receiveMsg.msgListUpdateRequest.addEntryList(i)
																	conHostName = .hostName.Trim : conIP = .IP.ToString
																End With
																If AccessListCheckOK(serverPrefs, conHostName, conIP) Then
																	onList = False
																	If Not onlineList Is Nothing Then
																		For l = 0 To onlineList.Length - 1
																			If Not onlineList(l) Is Nothing Then
																				With onlineList(l)
																					entryHostName = .hostName : entryIP = .IP.ToString
																				End With
																				If String.Equals(conHostName.ToLower, entryHostName.ToLower) AndAlso String.Equals(conIP, entryIP) Then
																					onList = True : Exit For
																				End If
																			End If
																		Next
																	End If
																	If onList = False Then
																		ReDim Preserve onlineList(j) : onlineList(j) = New ID(receiveMsg.msgListUpdateRequest.addEntryList(i))
																		j += 1
																		If listChanged = False Then listChanged = True
																	End If
																End If
															End If
														Next
													End If

													' The window and buttons are refreshed only when the
													' list actually changed.
													If listChanged = True Then
														If Not winServer Is Nothing Then
															args(0) = onlineList
															Try
																winServer.Invoke(winServer.dlmOnlineListDisplay, args)
															Catch
															End Try
														End If
														If Not winServer Is Nothing Then
															' Enable Connect and Disconnect button
															UpdateServerButtons()
														End If
													End If

													' Update link server list.
													j = 0
													' linkServerList is rebuilt from scratch from the
													' server entries in onlineList, deduplicated on the
													' same six fields used in OnlineListResponse.
													linkServerList = Nothing
													If Not onlineList Is Nothing Then
														For i = 0 To onlineList.Length - 1
															If Not onlineList(i) Is Nothing AndAlso Not onlineList(i).IP Is Nothing AndAlso _
																	Not onlineList(i).connectToIP Is Nothing AndAlso onlineList(i).runAsServer Then
																With onlineList(i)
																	entryHostName = .hostName : entryIP = .IP.ToString : srvLinkHost = .linkHost : srvLinkIP = .linkIP
																	entryServerHostName = .serverHostName : entryConnectIP = .connectToIP.ToString
																End With
																onList = False
																If Not linkServerList Is Nothing Then
																	For l = 0 To linkServerList.Length - 1
																		With linkServerList(l)
																			conHostName = .hostName : conIP = .IP.ToString : conLinkHost = .linkHost : conLinkIP = .linkIP
																			conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
																		End With
																		If String.Equals(entryHostName.ToLower, conHostName.ToLower) AndAlso _
																				String.Equals(entryIP, conIP) AndAlso _
																				String.Equals(srvLinkHost.ToLower, conLinkHost.ToLower) AndAlso _
																				String.Equals(srvLinkIP, conLinkIP) AndAlso _
																				String.Equals(entryServerHostName.ToLower, conServerHostName.ToLower) AndAlso _
																				String.Equals(entryConnectIP, conConnectIP) Then
																			onList = True : Exit For
																		End If
																	Next
																End If
																If onList = False Then
																	ReDim Preserve linkServerList(j)
																	linkServerList(j) = New ID(onlineList(i))
																	j += 1
																End If
															End If
														Next
													End If

													' Pass the changes on to the other connections.
													j = 0
													' Forwarded removals are copies of the received
													' ones, rewritten with this server as link.
													removeList = Nothing
													If Not receiveMsg.msgListUpdateRequest.removeEntryList Is Nothing Then
														For i = 0 To receiveMsg.msgListUpdateRequest.removeEntryList.Length - 1
															If Not receiveMsg.msgListUpdateRequest.removeEntryList(i) Is Nothing AndAlso _
																	Not receiveMsg.msgListUpdateRequest.removeEntryList(i).IP Is Nothing AndAlso _
																	Not receiveMsg.msgListUpdateRequest.removeEntryList(i).connectToIP Is Nothing Then
																ReDim Preserve removeList(j) : removeList(j) = New ID(receiveMsg.msgListUpdateRequest.removeEntryList(i))
																With removeList(j)
																	.directConnect = False : .linkHost = myHostName : .linkIP = myIP
																End With
																j += 1
															End If
														Next
													End If

													j = 0
													' Forwarded additions are limited to entries that
													' passed the access list here. They are also
													' rewritten with this server as link.
													idList = Nothing
													If Not receiveMsg.msgListUpdateRequest.addEntryList Is Nothing Then
														For i = 0 To receiveMsg.msgListUpdateRequest.addEntryList.Length - 1
															If Not receiveMsg.msgListUpdateRequest.addEntryList(i) Is Nothing AndAlso _
																	Not receiveMsg.msgListUpdateRequest.addEntryList(i).IP Is Nothing AndAlso _
																	Not receiveMsg.msgListUpdateRequest.addEntryList(i).connectToIP Is Nothing Then
																With receiveMsg.msgListUpdateRequest.addEntryList(i)
																	conHostName = .hostName.Trim : conIP = .IP.ToString
																End With
																If AccessListCheckOK(serverPrefs, conHostName, conIP) Then
																	ReDim Preserve idList(j) : idList(j) = New ID(receiveMsg.msgListUpdateRequest.addEntryList(i))
																	With idList(j)
																		.directConnect = False : .linkHost = myHostName : .linkIP = myIP
																	End With
																	j += 1
																End If
															End If
														Next
													End If

													' Passes the change on to every other client with a
													' stream, skipping the peer that sent it.
													For i = 0 To clientConnection.Length - 1
														If (i <> listIndex) AndAlso Not clientConnection(i) Is Nothing AndAlso Not clientConnection(i).connectID Is Nothing AndAlso _
																(Not clientConnection(i).socketStream Is Nothing) Then
															Try
																SyncLock clientConnection(i)
																	With clientConnection(i)
																		.sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
																		.sendMsg.msgListUpdateRequest.addEntryList = idList
																		.sendMsg.msgListUpdateRequest.removeEntryList = removeList
																		.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																	End With
																End SyncLock
															Catch Except As Exception
																If errMsgOn = True Then
																	MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																End If
															End Try
														End If
													Next

													' Passes the same change to every server connection
													' with a stream.
													If Not serverConnection Is Nothing Then
														For i = 0 To serverConnection.Length - 1
															If Not serverConnection(i) Is Nothing AndAlso Not serverConnection(i).connectID Is Nothing AndAlso _
																	(Not serverConnection(i).socketStream Is Nothing) Then
																Try
																	With serverConnection(i)
																		.sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
																		.sendMsg.msgListUpdateRequest.addEntryList = idList
																		.sendMsg.msgListUpdateRequest.removeEntryList = removeList
																		.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
																	End With
																Catch Except As Exception
																	If errMsgOn = True Then
																		MessageBox.Show(Decrypt("M>EQvO\IMhcfB=NnuBCbzfc^YvwBTMB=qoyhFiavpLEIZqwgrXLXKtg`UlaKgpRLRsBndOA@qdH]v[", String.Empty, String.Empty, vbNullString) & Except.Message)
																	End If
																End Try
															End If
														Next
														idList = Nothing
														removeList = Nothing
													End If
												Catch
												End Try
												listUpdateBusy = False
												End SyncLock

											Case MessageType.ListUpdateResponse

											Case MessageType.Unknown

										End Select
									End If
								End If
						
							Catch Except As Exception
								' Any exception in the loop, including a failed read when the peer
								' goes away, flags this slot for disconnect and ends the loop.
								If disconnectClient IsNot Nothing AndAlso listIndex < disconnectClient.Length Then disconnectClient(listIndex) = True
								Exit Do
							End Try
						Loop 

					Catch Except As Exception
						If errMsgOn = True Then
							MessageBox.Show(Decrypt("KAMJPz\^ABnUTFr^tHPTpf[IDgNf?MVLHH@]nPRqOaSpek@mqMBswOg=LcjEyRlDOLz@fE@XY=FiK\w]M[", String.Empty, String.Empty, vbNullString) & Except.Message)
						End If
					End Try
				
				End If
			
				' Final status line. The peer is named by login name, falling back to host name
				' and then IP when the earlier value is empty.
				If Not winServer Is Nothing AndAlso connectID IsNot Nothing Then	' Display status message on server message window.
					userName = connectID.name
					If userName.Length = 0 Then userName = connectID.hostName
					If userName.Length = 0 Then userName = connectID.IP.ToString
	 
					strBuild = New Text.StringBuilder
					
					' An accepted session that has ended reports a disconnect line with a client
					' or server suffix.
					If oldLogin = True Then
						strBuild.Append(Decrypt("cFAixBtL<KUWED?ljaVqsHo]M[", String.Empty, String.Empty, statusStr))
						strBuild.Append(userName)
						If connectID.runAsServer = True Then
							strBuild.Append(Decrypt("CSt]YM\N[mTc>hNqexx`qzYwYIW=`nPqZsPTW^hhMv^]Z[", String.Empty, String.Empty, statusStr))
						Else
							strBuild.Append(Decrypt("Z]apPqoyHQ`]J]WHhw>m>BP@^>q]gYr]l[", String.Empty, String.Empty, statusStr))
						End If
						args(0) = strBuild.ToString
					Else
						' A login that was not accepted is reported by result. Accept, Receive and
						' Offline produce an empty line, and the others add the name, IP and host.
						Select Case res
							Case ResultType.Accept : args(0) = String.Empty
							' The stored reject note is passed through Decrypt only here, for
							' local display.
							Case ResultType.Reject : strBuild.Append(Decrypt(rejectNote, String.Empty, String.Empty, statusStr))
								strBuild.Append(" ") : strBuild.Append(newName) : strBuild.Append(" (")
								strBuild.Append(connectID.IP.ToString) : strBuild.Append(") ") : strBuild.Append(connectID.hostName)
								args(0) = strBuild.ToString
							Case ResultType.Invalid
								strBuild.Append(Decrypt("OPMKs?`<][qGSt]C=EC;>yTXcNJYhQeTkd@iU=c[]", String.Empty, String.Empty, statusStr))
								strBuild.Append(" ") : strBuild.Append(newName) : strBuild.Append(" (") : strBuild.Append(connectID.IP.ToString) : strBuild.Append(") ")
								strBuild.Append(connectID.hostName) : args(0) = strBuild.ToString
							Case ResultType.Receive : args(0) = String.Empty
							Case ResultType.Offline : args(0) = String.Empty
							Case ResultType.Err
								strBuild.Append(Decrypt("dbachMQznrmnD?ghgwa@emW]?[", String.Empty, String.Empty, statusStr))
								strBuild.Append(" ") : strBuild.Append(newName) : strBuild.Append(" (")
								strBuild.Append(connectID.IP.ToString) : strBuild.Append(") ") : strBuild.Append(connectID.hostName)
								args(0) = strBuild.ToString
							Case ResultType.Unknown
								strBuild.Append(Decrypt("OjAoHNOgsMZIxDx\gJjcGbYEUq_fJC[Q^xQ[]", String.Empty, String.Empty, statusStr))
								strBuild.Append(" ") : strBuild.Append(newName) : strBuild.Append(" (") : strBuild.Append(connectID.IP.ToString) : strBuild.Append(") ")
								strBuild.Append(connectID.hostName) : args(0) = strBuild.ToString
							Case Else
								strBuild.Append(Decrypt("OjAoHNOgsMZIxDx\gJjcGbYEUq_fJC[Q^xQ[]", String.Empty, String.Empty, statusStr))
								strBuild.Append(" ") : strBuild.Append(newName) : strBuild.Append(" (") : strBuild.Append(connectID.IP.ToString) : strBuild.Append(") ")
								strBuild.Append(connectID.hostName) : args(0) = strBuild.ToString
						End Select
					End If
					strBuild = Nothing
					Try
						winServer.Invoke(winServer.dlmStatusDisplay, args)
					Catch
					End Try
				End If
			End If
			
		Catch Error1 As SocketException
		
			' Socket failures are reported in the status window. The listed Winsock error codes
			' each choose their own status text.
			If Not winServer Is Nothing Then
				If connectID IsNot Nothing Then
					userName = connectID.name
					If userName.Length = 0 Then userName = connectID.hostName
					If userName.Length = 0 Then userName = connectID.IP.ToString
					userName = userName & ". "
				Else
					userName = String.Empty
				End If
				' Any other error code gets a generic text and, when errMsgOn is set, also a
				' message box with the numeric code.
				Select Case Error1.ErrorCode
					Case 10013 : tmpStr = "[m=rZrfpT^oAU]vr\xoVI_r<c]sEQX\NWQFokxjeTYTQOJxMvvZTO]_["
					Case 10048 : tmpStr = "SUdv[A=IV\OJs@WnL;FEe=<FecrcWdJnAjJg<=MZhljE`pVLfZN[]"
					Case 10049 : tmpStr = ";PnvoS<EEqQLgyddSrb_pDzK]re<YQ>ZXVuN[eXWAYnUg;vKx]=["
					Case 10056 : tmpStr = "kje[LnXxZVK>[P\_wwfrhZM[v^]gMwt_tk@hsxr=BvGx;@=yogG;>FsLWM`hX]B["
					Case 10057 : tmpStr = "aoDCf>[SwXU[FPjQeVjDc`Hjv>NTGFG;HqUs^MhBdPae=>I]t["
					Case 10060 : tmpStr = "W?FmErQI^[JRqitc[o_FgQ>brSMdbsBb;KIxvCBUlImmtuomE@prZvY[]"
					Case 10061 : tmpStr = "[dmLTjIv>Qmt=]rjjZVyswsMYhy\w]f]>^hQDbdDwLAmRRSXvc<GHzVqzUiJ>srpLWOeU=ADz]x["
					Case Else
						tmpStr = "[R?djSFBZZjDQB=FrsMx>bvgZXlMw^Ey`cJ[]"
						If errMsgOn = True Then
							MessageBox.Show(Decrypt("Kg[<LgRcsKQzFXNSVQF[;Lw`DLkCPFi_]IDugr>cfHzAcWFnYHvZeaAV<q@R@kgpN\<MBxOpse\[]", String.Empty, String.Empty, vbNullString) & CStr(Error1.ErrorCode) & ". " & Error1.Message)
						End If
				End Select
			
				Try
					args(0) = userName & Decrypt(tmpStr, String.Empty, String.Empty, statusStr)
					winServer.Invoke(winServer.dlmStatusDisplay, args)
				Catch : End Try
			End If
		
		Catch Error2 As Exception
			' Other failures are reported only when a name could be found, with a client or server
			' wording chosen by connectID.
			If Not winServer Is Nothing Then
				If connectID IsNot Nothing Then
					userName = connectID.name
					If userName.Length = 0 Then userName = connectID.hostName
					If userName.Length = 0 Then userName = connectID.IP.ToString
				Else
					userName = String.Empty
				End If
				If userName.Length > 0 Then
					strBuild = New Text.StringBuilder
					strBuild.Append(Decrypt("k=DZANShWJ?]Uc;vq@V?TsM][X=vsYVlpSEdd;C@>=^iYRaib]Z[", String.Empty, String.Empty, statusStr))
					strBuild.Append(userName) : strBuild.Append(" ")
					If connectID Is Nothing Then
						strBuild.Append(Decrypt("KBmjzj;t=jgleO@bpKYWtvbHGKkuSPM[]", String.Empty, String.Empty, statusStr))
					ElseIf connectID.runAsServer = True Then
						strBuild.Append(Decrypt("KF>;QVLN>HdOQj@zylQTbp@[k;Mny]V[", String.Empty, String.Empty, statusStr))
						strBuild.Append(connectID.IP.ToString) : strBuild.Append("  ") : strBuild.Append(connectID.hostName.Trim)
						strBuild.Append(Decrypt("KEFdrLNV[Q>[BKw>WaHP?Ur<q?lgj;c@G]\[", String.Empty, String.Empty, statusStr))
					Else
						strBuild.Append(Decrypt(";AcRJp]^;LNHFPTbyyWWVVjLq_zqI]W[", String.Empty, String.Empty, statusStr))
						strBuild.Append(connectID.IP.ToString) : strBuild.Append("  ") : strBuild.Append(connectID.hostName.Trim)
						strBuild.Append(Decrypt("KEFdrLNV[Q>[BKw>WaHP?Ur<q?lgj;c@G]\[", String.Empty, String.Empty, statusStr))
					End If
					args(0) = strBuild.ToString : strBuild = Nothing
					Try
						winServer.Invoke(winServer.dlmStatusDisplay, args)
					Catch : End Try
				End If
			End If
			If errMsgOn = True Then
				MessageBox.Show(Decrypt("ONymf_Q@dKwvuTPYJDx^fdpgCo?\][K^GAa?@^wm@pk=jPYSl^PxrHS@>zLDZSCwCpv[]", String.Empty, String.Empty, vbNullString) & Error2.Message)
			End If

		Finally
			' Finally runs for every exit path. Departure cleanup of the shared lists happens only
			' while the application is not exiting and only for an accepted login.
			Try
				If appExit = False Then
					If oldLogin = True Then
					
						' Delete this server from the link server list.
						j = 0
						' Removes from linkServerList the servers tied to this departing server,
						' with the same in-place compaction used in OnlineListResponse.
						If Not linkServerList Is Nothing AndAlso connectID.runAsServer = True Then
							For i = 0 To linkServerList.Length - 1
								With linkServerList(i)	
									conHostName = .hostName : conIP = .IP.ToString : conLinkHost = .linkHost : conLinkIP = .linkIP
									conServerHostName = .serverHostName : conConnectIP = .connectToIP.ToString
								End With
								If (Not String.Equals(conHostName.ToLower, newHostName.ToLower) OrElse Not String.Equals(conIP, newIP)) AndAlso _
										(Not String.Equals(conServerHostName.ToLower, newHostName.ToLower) OrElse Not String.Equals(conConnectIP, newIP)) AndAlso _
										Not (String.Equals(conLinkHost, newHostName) AndAlso conLinkHost.Length > 0 AndAlso _
										String.Equals(conLinkIP, newIP) AndAlso conLinkIP.Length > 0) Then
									If j < i Then linkServerList(j) = New ID(linkServerList(i))
									j += 1
								End If
							Next
	  
							If j > 0 Then
								If j < linkServerList.Length Then ReDim Preserve linkServerList(j - 1)
							Else
								linkServerList = Nothing
							End If
						End If
			
						' Check if direct link list is empty, if it is, delete all in-direct links.
						idList = Nothing : j = 0 : removeList = Nothing : l = 0
						' A departing server takes with it every entry it served or linked. Those
						' entries go to removeList with this server as link, and the rest stay in
						' onlineList.
						If connectID.runAsServer = True Then

							If Not onlineList Is Nothing Then
							
								For i = 0 To onlineList.Length - 1
									If Not onlineList(i) Is Nothing AndAlso Not onlineList(i).IP Is Nothing AndAlso _
											Not onlineList(i).connectToIP Is Nothing Then
		
										With onlineList(i)
											entryHostName = .hostName : entryIP = .IP.ToString : entryLinkHost = .linkHost : entryLinkIP = .linkIP
											entryServerHostName = .serverHostName : entryConnectIP = .connectToIP.ToString
										End With
	
										If (String.Equals(entryHostName.ToLower, newHostName.ToLower) AndAlso _
												String.Equals(entryIP, newIP)) OrElse (String.Equals(entryServerHostName.ToLower, newHostName.ToLower) AndAlso _
												String.Equals(entryConnectIP, newIP)) OrElse (String.Equals(entryLinkHost, newHostName) AndAlso _
												entryLinkHost.Length > 0 AndAlso String.Equals(entryLinkIP, newIP) AndAlso entryLinkIP.Length > 0) Then
						
											' Move in-direct links to the remove list.
											ReDim Preserve removeList(l) : removeList(l) = New ID(onlineList(i))
											With removeList(l)
												.directConnect = False : .linkHost = myHostName : .linkIP = myIP : .note = String.Empty
											End With
											l += 1
									
										Else
											ReDim Preserve idList(j) : idList(j) = New ID(onlineList(i))
											j += 1
										End If
									End If
								Next

								' onlineList is rebuilt only when entries were removed. When none
								' remain it becomes Nothing, and when none were removed it is left
								' as is.
								If Not idList Is Nothing AndAlso idList.Length <> onlineList.Length Then
									j = idList.Length : ReDim onlineList(j - 1)
									For i = 0 To j - 1
										onlineList(i) = New ID(idList(i))
									Next
								ElseIf idList Is Nothing Then
									onlineList = Nothing : j = 0
								Else
									j = onlineList.Length
								End If
							End If
							
						Else
						
							' A departing client removes just its own entry. That entry is
							' announced for removal with this server as link.
							l = 0 : ReDim removeList(l) : removeList(l) = New ID(connectID)
							With removeList(l)
								.directConnect = False : .linkHost = myHostName : .linkIP = myIP
							End With
							l += 1
								
							If Not onlineList Is Nothing Then
								onList = False        ' delete indirect links.
								For i = 0 To onlineList.Length - 1
									
									If Not onlineList(i) Is Nothing AndAlso Not onlineList(i).IP Is Nothing AndAlso _
											Not onlineList(i).connectToIP Is Nothing Then
											
										With onlineList(i)
											entryHostName = .hostName : entryIP = .IP.ToString
										End With
										
										' Shifts the entries after the departing client down by
										' one, the same compaction as in ListUpdateRequest. For
										' example, [A, B, C] losing B becomes [A, C].
										If onList = True Then	' move the old clients to the list
											onlineList(j) = New ID(onlineList(i)) : j += 1
										ElseIf String.Equals(entryHostName.ToLower, newHostName.ToLower) AndAlso _
												String.Equals(entryIP, newIP) = True Then
											j = i : onList = True
										End If
								
									End If
									
								Next
							
								If onList = True Then
									If j > 0 Then
										ReDim Preserve onlineList(j - 1)
									Else
										onlineList = Nothing
									End If
								End If
							End If
												
						End If
						
						If Not winServer Is Nothing Then
							Try
								args(0) = onlineList
								winServer.Invoke(winServer.dlmOnlineListDisplay, args)
							Catch
							End Try
						End If
				
						' Announces the removals to every other live client and every live server
						' connection.
						If Not removeList Is Nothing Then
							' Send in-direct links to other local clients.
							For i = 0 To clientConnection.Length - 1
								' The bounds check on disconnectClient keeps a shorter flag array
								' from being indexed past its end.
								If i <> listIndex AndAlso Not clientConnection(i) Is Nothing AndAlso i < disconnectClient.Length AndAlso clientConnection(i).connectID IsNot Nothing AndAlso _
										disconnectClient(i) = False AndAlso (Not clientConnection(i).socketStream Is Nothing) Then
												
									Try
										SyncLock clientConnection(i)
											With clientConnection(i)
												.sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
												.sendMsg.msgListUpdateRequest.removeEntryList = removeList
												.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
											End With
										End SyncLock
									Catch Except As Exception
										If errMsgOn = True Then
											MessageBox.Show(Decrypt("hR^FAGSsI<NKqEumTEZZdFWoz]yafhNEL<ecKjKldaaRRqYZYthIR^uXYGhyUgYEilEZ\agB=s?]D[", String.Empty, String.Empty, vbNullString) & Except.Message)
										End If
									End Try
		
								End If
							Next
						
							If Not serverConnection Is Nothing Then
								For i = 0 To serverConnection.Length - 1
									If Not serverConnection(i) Is Nothing AndAlso i < disconnectServer.Length AndAlso serverConnection(i).connectID IsNot Nothing AndAlso _
											disconnectServer(i) = False AndAlso (Not serverConnection(i).socketStream Is Nothing) Then
												
										Try
											With serverConnection(i)
												.sendMsg = New InstantMessage(.connectID, MessageType.ListUpdateRequest)
												.sendMsg.msgListUpdateRequest.removeEntryList = removeList
												.netWriter.Write(.sendMsg.GetMsgStr) : .netWriter.Flush()
											End With
										Catch Except As Exception
											If errMsgOn = True Then
												MessageBox.Show(Decrypt("hR^FAGSsI<NKqEumTEZZdFWoz]yafhNEL<ecKjKldaaRRqYZYthIR^uXYGhyUgYEilEZ\agB=s?]D[", String.Empty, String.Empty, vbNullString) & Except.Message)
											End If
										End Try
		
									End If
								Next
							End If
							
						End If
			
						removeList = Nothing
					
					End If
				
				End If
			Catch Error2 As Exception
				If errMsgOn = True Then
					MessageBox.Show(Decrypt("^Lu_dqYUXKS@mtVf;Nx@KbGQPmksQXQDwOPbvuA[>[P>nfAmnr>LgtMKS]Jaessl_^R`;w=OTVme>MX]O[", String.Empty, String.Empty, vbNullString) & Error2.Message)
				End If
			End Try
				
			' Cleared on every exit path, so other threads' wait loops do not spin until their
			' counter limit because of a flag this thread left set.
			onlineListBusy = False
				
			' Closes the reader, writer, stream and socket in that order, clearing each field.
			' Other threads then see a Nothing stream and stop forwarding to this slot.
			Try
				If Not netReader Is Nothing Then
					netReader.Close() : netReader = Nothing
				End If
				
				If Not netWriter Is Nothing Then
					netWriter.Close() : netWriter = Nothing
				End If
				
				If Not socketStream Is Nothing Then
					socketStream.Close() : socketStream = Nothing
				End If

				If Not socketID Is Nothing Then
					' Shutdown is attempted only while the socket still reports connected.
					If socketID.Connected = True Then socketID.Shutdown(SocketShutdown.Both)
					socketID.Close() : socketID = Nothing
				End If
				
			Catch Error1 As Exception
				If errMsgOn = True Then
					MessageBox.Show(Decrypt("KgWx^SzRAXuswupZcy>R^HwhQAafrQJNv<OR>e^k[XugM@BJDwDmSdHTSuaKlRz?LrmiXa@v]uN<xukw?]=[", String.Empty, String.Empty, vbNullString) & Error1.Message)
				End If
			End Try
		
			' Marks this connection as gone in the connection list window.
			If Not winConList Is Nothing Then
				UpdateConListWindow(connectID, False)
			End If
			
			' Dispose the client connection.
			If Not clientConnection Is Nothing AndAlso Not clientConnection(listIndex) Is Nothing Then clientConnection(listIndex) = Nothing
			
			' Resets this slot's disconnect flag and resizes the flag array to match
			' clientConnection, so the slot can be reused by a later connection.
			If clientConnection Is Nothing Then
				disconnectClient = Nothing
			Else
				If Not disconnectClient Is Nothing AndAlso listIndex < disconnectClient.Length Then disconnectClient(listIndex) = False
				ReDim Preserve disconnectClient(clientConnection.Length - 1)
			End If
			
			myPrefs = Nothing : idList = Nothing : idShortList = Nothing : removeList = Nothing : sendStatus = Nothing : sendMsg = Nothing : receiveMsg = Nothing
			user = Nothing : connectID = Nothing : loadInfo = False
			
			' When no client or server connection remains, the link server list is cleared, since
			' no route to a linked server is left.
			If Not clientConnection Is Nothing Then
				For i = 0 To clientConnection.Length - 1
					If Not clientConnection(i) Is Nothing AndAlso Not clientConnection(i).connectID Is Nothing Then loadInfo = True : Exit For
				Next
			End If
			If loadInfo = False AndAlso Not serverConnection Is Nothing Then
				For i = 0 To serverConnection.Length - 1
					If Not serverConnection(i) Is Nothing AndAlso Not serverConnection(i).connectID Is Nothing Then loadInfo = True : Exit For
				Next
			End If
			If loadInfo = False Then linkServerList = Nothing
				
			If Not winServer Is Nothing Then
				' Enable Connect and Disconnect button
				UpdateServerButtons()
			End If
				
			' Forces a garbage collection after the connection's objects have been released.
			System.GC.Collect()
		
		End Try
	End Sub

	''' <summary>
	''' Sets the server window's buttons from the shared state. Connect follows OkToConnect.
	''' Disconnect and the connection-list menu item are enabled while either onlineList or
	''' linkServerList exists.
	''' </summary>
	Private Sub UpdateServerButtons()
		If winServer Is Nothing Then Return
		With winServer
			' Each control's Enabled property is written only when its value actually changes.
			If OkToConnect() = True Then        '  Add or delete servers.
				If .btnConnect.Enabled = False Then .btnConnect.Enabled = True
			ElseIf .btnConnect.Enabled <> False Then
				.btnConnect.Enabled = False
			End If
			If onlineList Is Nothing AndAlso linkServerList Is Nothing Then        '  Disconnect
				If .btnDisconnect.Enabled <> False Then .btnDisconnect.Enabled = False
				If .mniTooConList.Enabled <> False Then .mniTooConList.Enabled = False
			Else
				If .btnDisconnect.Enabled = False Then .btnDisconnect.Enabled = True
				If .mniTooConList.Enabled = False Then .mniTooConList.Enabled = True
			End If
		End With
	End Sub
End Class
