Option Strict On
Option Explicit On 

Imports System.Text

''' <summary>
''' Holds one message exchanged between client and server: an ID block describing a connection, a
''' message type, and a payload object of the kind that type names. The first constructor prepares
''' an empty outgoing message for a given type. The second rebuilds a message from received text,
''' and GetMsgStr turns the object back into text. Both sides build the same tag set, each tag
''' passed through Hash, and pass every field value except SendRequest content through Encrypt or
''' Decrypt with homeSite. The parser reads with a single cursor that only moves forward, so
''' GetMsgStr must write fields in the order the parser looks for them. Exceptions on either side
''' are caught and, when errMsgOn is set, shown in a message box instead of being thrown.
''' </summary>
Friend Class InstantMessage
 ' Used by clients and servers to set up enhanced instant messages

 Private mMsgID As ID
 ''' <summary>
 ''' Selects which payload slot below is meaningful. GetMsgStr switches on this value and reads only
 ''' the matching payload, so a type set without its payload makes GetMsgStr throw inside its own
 ''' Try and end in its Catch.
 ''' </summary>
 Private mMsgType As MessageType
 ''' <summary>
 ''' One payload slot per message type. Both constructors fill only the slot that matches msgType
 ''' and leave the others Nothing. The setters do not enforce this, so a caller could fill several
 ''' slots, but GetMsgStr writes out only the one named by msgType.
 ''' </summary>
 Private mMsgLoginRequest As LoginRequest
 Private mMsgLoginResponse As LoginResponse
 Private mMsgSendRequest As SendRequest
 Private mMsgSendResponse As SendResponse
 Private mMsgOnlineListRequest As OnlineListRequest
 Private mMsgOnlineListResponse As OnlineListResponse
 Private mMsgListUpdateRequest As ListUpdateRequest
 Private mMsgListUpdateResponse As ListUpdateResponse
 Private mMsgConfigUpdateRequest As ConfigUpdateRequest
 Private mMsgConfigUpdateResponse As ConfigUpdateResponse

 ' define the properties
 Friend Property msgID() As ID
  Get
   Return mMsgID
  End Get ' get
  Set(ByVal value As ID)
   mMsgID = value
  End Set ' set
 End Property ' msgID

 ''' <summary>
 ''' Changing msgType through this setter does not create or clear any payload. Whoever changes it
 ''' must also set the matching payload property before GetMsgStr is called.
 ''' </summary>
 Friend Property msgType() As MessageType
  Get
   Return mMsgType
  End Get ' get
  Set(ByVal value As MessageType)
   mMsgType = value
  End Set ' set
 End Property ' msgType

 Friend Property msgLoginRequest() As LoginRequest
  Get
   Return mMsgLoginRequest
  End Get ' get
  Set(ByVal value As LoginRequest)
   mMsgLoginRequest = value
  End Set ' set
 End Property ' msgLoginRequest

 Friend Property msgLoginResponse() As LoginResponse
  Get
   Return mMsgLoginResponse
  End Get ' get
  Set(ByVal value As LoginResponse)
   mMsgLoginResponse = value
  End Set ' set
 End Property ' msgLoginResponse

 Friend Property msgSendRequest() As SendRequest
  Get
   Return mMsgSendRequest
  End Get ' get
  Set(ByVal value As SendRequest)
   mMsgSendRequest = value
  End Set ' set
 End Property ' msgSendRequest

 Friend Property msgSendResponse() As SendResponse
  Get
   Return mMsgSendResponse
  End Get ' get
  Set(ByVal value As SendResponse)
   mMsgSendResponse = value
  End Set ' set
 End Property ' msgSendResponse

 Friend Property msgOnlineListRequest() As OnlineListRequest
  Get
   Return mMsgOnlineListRequest
  End Get ' get
  Set(ByVal value As OnlineListRequest)
   mMsgOnlineListRequest = value
  End Set ' set
 End Property ' msgOnlineListRequest

 Friend Property msgOnlineListResponse() As OnlineListResponse
  Get
   Return mMsgOnlineListResponse
  End Get ' get
  Set(ByVal value As OnlineListResponse)
   mMsgOnlineListResponse = value
  End Set ' set
 End Property ' msgOnlineListResponse

 Friend Property msgListUpdateRequest() As ListUpdateRequest
  Get
   Return mMsgListUpdateRequest
  End Get ' get
  Set(ByVal value As ListUpdateRequest)
   mMsgListUpdateRequest = value
  End Set ' set
 End Property ' msgListUpdateRequest

 Friend Property msgListUpdateResponse() As ListUpdateResponse
  Get
   Return mMsgListUpdateResponse
  End Get ' get
  Set(ByVal value As ListUpdateResponse)
   mMsgListUpdateResponse = value
  End Set ' set
 End Property ' msgListUpdateResponse

 Friend Property msgConfigUpdateRequest() As ConfigUpdateRequest
  Get
   Return mMsgConfigUpdateRequest
  End Get ' get
  Set(ByVal value As ConfigUpdateRequest)
   mMsgConfigUpdateRequest = value
  End Set ' set
 End Property ' msgConfigUpdateRequest

 Friend Property msgConfigUpdateResponse() As ConfigUpdateResponse
  Get
   Return mMsgConfigUpdateResponse
  End Get ' get
  Set(ByVal value As ConfigUpdateResponse)
   mMsgConfigUpdateResponse = value
  End Set ' set
 End Property ' msgConfigUpdateResponse

 ' create a message with the given ID and with the initialized, empty message object
 ' appropriate to the given message type
 Friend Sub New(ByVal connectID As ID, ByVal mType As MessageType)
  Dim errKey As String = vbNullString
  Try

   ' A missing connection ID makes the constructor return with msgID still Nothing, msgType unset
   ' by this code and no payload. GetMsgStr checks msgID first and returns empty text for such an
   ' object, so nothing is sent.
   If connectID Is Nothing Then
    Exit Sub
   End If

   ' initialize the message object for the appropriate message
   msgID = New ID(connectID)
   ' The type is stored before the Select below so the payload chosen there always agrees with
   ' msgType.
   msgType = mType ' default type

   ' Each known type gets a fresh, empty payload of its own kind, and the constructor exits at
   ' once. Only that one slot is non-Nothing afterwards, and the caller is expected to fill the
   ' payload's fields before calling GetMsgStr.
   Select Case msgType
    Case MessageType.LoginRequest
     msgLoginRequest = New LoginRequest()
     Exit Sub
    Case MessageType.LoginResponse
     msgLoginResponse = New LoginResponse()
     Exit Sub
    Case MessageType.SendRequest
     msgSendRequest = New SendRequest()
     Exit Sub
    Case MessageType.SendResponse
     msgSendResponse = New SendResponse()
     Exit Sub
    Case MessageType.OnlineListRequest
     msgOnlineListRequest = New OnlineListRequest()
     Exit Sub
    Case MessageType.OnlineListResponse
     msgOnlineListResponse = New OnlineListResponse()
     Exit Sub
    Case MessageType.ListUpdateRequest
     msgListUpdateRequest = New ListUpdateRequest()
     Exit Sub
    Case MessageType.ListUpdateResponse
     msgListUpdateResponse = New ListUpdateResponse()
     Exit Sub
    Case MessageType.ConfigUpdateRequest
     msgConfigUpdateRequest = New ConfigUpdateRequest()
     Exit Sub
    Case MessageType.ConfigUpdateResponse
     msgConfigUpdateResponse = New ConfigUpdateResponse()
     Exit Sub
    Case Else
     ' Any type value not listed above leaves every payload slot Nothing. GetMsgStr's own Case
     ' Else then renders such a message as empty text instead of a half-written frame.
     msgLoginRequest = Nothing
     msgLoginResponse = Nothing
     msgSendRequest = Nothing
     msgSendResponse = Nothing
     msgOnlineListRequest = Nothing
     msgOnlineListRequest = Nothing
     msgOnlineListResponse = Nothing
     msgListUpdateRequest = Nothing
     msgListUpdateResponse = Nothing
     msgConfigUpdateRequest = Nothing
     msgConfigUpdateResponse = Nothing
   End Select
  Catch e As Exception
   ' The exception is swallowed, so the caller still receives an object, possibly only partly set
   ' up. A message box appears only when errMsgOn is set; it shows a decrypted prefix followed by
   ' the exception's own text.
   If errMsgOn Then
    MessageBox.Show(Decrypt(";]ehC_mEhiAcrWXnkh\\SRaKNj@aVgMfCaULe[ZZORE;qjsTGJHWJ`G`n]\[", String.Empty, String.Empty, errKey) & e.Message)
   End If
  End Try
 End Sub

 ' parse a message object from the given string
 Friend Sub New(ByVal msgText As String)
  ' indB and indE hold the positions of the start and end tags most recently found by IndexOf. ii
  ' is the read cursor, and every search starts from it, so the parse never looks back at text it
  ' has already passed.
  Dim indB As Integer, indE As Integer
  Dim ii As Integer
  ' iii first holds the index of the ID end tag, which bounds the ID fields. The list loops later
  ' reuse it as the index of the last filled array element, starting from -1. jjj holds the end of
  ' a whole list, kkk the end of one list entry, and lenTxt the length of the text being parsed.
  Dim iii As Integer, jjj As Integer, kkk As Integer, lenTxt As Integer

  ' done stops the frame checks and, later, each list loop. anotherOne records whether the current
  ' list entry had a non-blank name and was therefore appended.
  Dim done As Boolean
  Dim anotherOne As Boolean

  ' define the XML tags for the various quantities
  Dim mTag As String = Hash("<Message>")
  Dim mETag As String = Hash("</Message>")
  ' ID
  Dim iTag As String = Hash("<ID>")
  Dim iETag As String = Hash("</ID>")
  ' name
  Dim n1Tag As String = Hash("<Name>")
  Dim nE1Tag As String = Hash("</Name>")
  ' hostName
  Dim n2Tag As String = Hash("<HostName>")
  Dim nE2Tag As String = Hash("</HostName>")
  ' IP
  Dim n3Tag As String = Hash("<IP>")
  Dim nE3Tag As String = Hash("</IP>")
  ' linkHost
  Dim n4Tag As String = Hash("<LinkHost>")
  Dim nE4Tag As String = Hash("</LinkHost>")
  ' linkIP
  Dim n5Tag As String = Hash("<LinkIP>")
  Dim nE5Tag As String = Hash("</LinkIP>")
  ' runAsServer
  Dim r1Tag As String = Hash("<RunAsServer>")
  Dim rE1Tag As String = Hash("</RunAsServer>")
  ' connectAsClient
  Dim r2Tag As String = Hash("<ConnectAsClient>")
  Dim rE2tag As String = Hash("</ConnectAsClient>")
  ' directConnect
  Dim r3Tag As String = Hash("<DirectConnect>")
  Dim rE3Tag As String = Hash("</DirectConnect>")
  ' serverName
  Dim r4Tag As String = Hash("<ServerName>")
  Dim rE4Tag As String = Hash("</ServerName>")
  ' serverHostName
  Dim r5Tag As String = Hash("<ServerHostName>")
  Dim rE5Tag As String = Hash("</ServerHostName>")
  ' connectToIP
  Dim r6Tag As String = Hash("<ConnectToIP>")
  Dim rE6Tag As String = Hash("</ConnectToIP>")
  ' connectToPort
  Dim r7Tag As String = Hash("<ConnectToPort>")
  Dim rE7Tag As String = Hash("</ConnectToPort>")
  ' msgDateTime
  Dim bTag As String = Hash("<MsgDateTime>")
  Dim eBTag As String = Hash("</MsgDateTime>")
  ' number
  Dim n6Tag As String = Hash("<Number>")
  Dim nE6Tag As String = Hash("</Number>")
  ' extended part of ID done
  Dim mTypeTag As String = Hash("<MsgType>")
  Dim eMTypeTag As String = Hash("</MsgType>")
  ' specific values from the message
  ' regStat
  Dim mRTag As String = Hash("<RegStat>")
  Dim eRTag As String = Hash("</RegStat>")
  ' keyID
  Dim mKTag As String = Hash("<KeyID>")
  Dim eKTag As String = Hash("</KeyID>")
  ' pwd
  Dim mPTag As String = Hash("<LogPass>")
  Dim ePTag As String = Hash("</LogPass>")
  ' result
  Dim mRtTag As String = Hash("<Result>")
  Dim eRtTag As String = Hash("</Result>")
  ' note
  Dim nTag As String = Hash("<Note>")
  Dim eNTag As String = Hash("</Note>")
  ' receiverlist
  Dim rListTag As String = Hash("<ReceiverList>")
  Dim eRListtag As String = Hash("</ReceiverList>")
  ' userID
  Dim uTag As String = Hash("<UserID>")
  Dim uEtag As String = Hash("</UserID>")
  ' content
  Dim cTag As String = Hash("<Content>")
  Dim cETag As String = Hash("</Content>")
  ' receiver
  Dim rTag As String = Hash("<Receiver>")
  Dim rETag As String = Hash("</Receiver>")
  ' localUpate
  Dim lTag As String = Hash("<LocalUpdate>")
  Dim lETag As String = Hash("</LocalUpdate>")
  ' userprefs
  Dim prefTag As String = Hash("<Preferences>")
  Dim ePrefTag As String = Hash("</Preferences>")
  ' online list
  Dim oLTag As String = Hash("<OnlineList>")
  Dim eOLTag As String = Hash("</OnlineList>")
  ' addEntryList
  Dim aETag As String = Hash("<Add>")
  Dim eAETag As String = Hash("</Add>")
  ' connectID
  Dim conITag As String = Hash("<ConnectID>")
  Dim eConITag As String = Hash("</ConnectID>")
  ' removeEntryList
  Dim remE1Tag As String = Hash("<Remove>")
  Dim eRemE1Tag As String = Hash("</Remove>")
  ' config data
  Dim cfgTag As String = Hash("<Config>")
  Dim eCfgTag As String = Hash("</Config>")
  ' option
  Dim cfgOTag As String = Hash("<Option>")
  Dim eCfgOTag As String = Hash("</Option>")

  Dim decryptKey As String = vbNullString
  Dim errKey As String = vbNullString

  Dim parseStr As String
  Dim fieldStr As String
  ' errStr ends up holding the decrypted message type name read from the MsgType element. It
  ' drives the Select below, and while it stays empty the Case Else branch marks the message
  ' Unknown.
  Dim errStr As String

  Try
   ' msgID is created before any check, so even empty or unframed text yields an object with a
   ' non-Nothing ID whose properties keep the defaults New ID() gives them.
   msgID = New ID()

   errStr = String.Empty

   ' Nothing is treated as empty text. That case, and text holding only whitespace, end
   ' construction before any type is set here and with no payload created.
   If msgText Is Nothing Then
    msgText = String.Empty
   End If
   If msgText.Trim().Length <= 0 Then
    Exit Sub
   End If

   ' check XML validity
   done = False
   lenTxt = msgText.Length
   indB = msgText.IndexOf(mTag)
   ' Without the Message start tag the body is not parsed at all, and the object stays as it was
   ' after msgID was created.
   If indB < 0 OrElse indB + mTag.Length > lenTxt Then
    done = True
   End If

   If Not done Then
    ' check XML wellformedness
    indE = msgText.IndexOf(mETag, indB + mTag.Length)
    If indE < 0 Then
     done = True
    End If
   End If

   If Not done Then
    ' prepare the overall message for parsing
    If indB > 0 AndAlso indE + mETag.Length < lenTxt Then
     msgText = msgText.Substring(indB + mTag.Length, indE - (indB + mTag.Length))
     lenTxt = msgText.Length
    End If

    ' retrieve and load the ID contents
    ii = 0
    ' find the start and end tags
    indB = msgText.IndexOf(iTag, ii)
    ' IndexOf returns -1 when a tag is absent, and a search begun at ii can only return ii or
    ' later. This test therefore just confirms the tag was found. Without an ID block the cursor
    ' stays at 0, and the message type is searched for from the start.
    If indB >= ii Then
     ' get the ID contents
     ii = indB + iTag.Length
     ' The cursor now sits just past the ID start tag. iii is set to the ID end tag's index, and
     ' each field below is read only while the cursor is still before it; the IndexOf searches
     ' themselves are not limited to that range.
     If ii < lenTxt Then
      indE = msgText.IndexOf(iETag, ii)
      If indE >= ii Then
       ' find the next field within the end tags
       iii = indE

       ' Every field follows one pattern: find the start tag from the cursor, step past it, find
       ' the end tag, take the text between the two, decrypt it, then move the cursor past the end
       ' tag. Example: a start tag at 40 with length 12 gives ii = 52, an end tag at 60 gives
       ' Substring(52, 8), and ii becomes 60 plus the end tag's length.
       If ii < iii Then
        indB = msgText.IndexOf(n1Tag, ii)
        If indB >= ii Then
         ' get the field contents
         ii = indB + n1Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(nE1Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           ' Decrypt gets the same homeSite argument that GetMsgStr passes to Encrypt for this
           ' field.
           msgID.name = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ii = indE + nE1Tag.Length
          End If
         End If
        End If
       End If

       ' Fields are searched for in the order GetMsgStr writes them. When a start tag is absent
       ' the cursor stays put and the ID property keeps whatever value New ID() gave it.
       If ii < iii Then
        indB = msgText.IndexOf(n2Tag, ii)
        If indB >= ii Then
         ii = indB + n2Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(nE2Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           msgID.hostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ii = indE + nE2Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(n3Tag, ii)
        If indB >= ii Then
         ii = indB + n3Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(nE3Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           ' The decrypted text is parsed separately so that a bad address can be caught on its
           ' own.
           fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ' convert to IP
           Try
            ' If IPAddress.Parse rejects the text, the inner Catch ignores it, and msgID.IP keeps
            ' its previous value. The cursor still moves past the field, so later fields are read
            ' normally.
            msgID.IP = Net.IPAddress.Parse(fieldStr)
           Catch e As Exception
           End Try
           ii = indE + nE3Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(n4Tag, ii)
        If indB >= ii Then
         ii = indB + n4Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(nE4Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           ' linkHost and linkIP are kept as decrypted text. GetMsgStr trims both before
           ' encrypting, so leading or trailing spaces do not survive a round trip.
           msgID.linkHost = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ii = indE + nE4Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(n5Tag, ii)
        If indB >= ii Then
         ii = indB + n5Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(nE5Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           msgID.linkIP = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ii = indE + nE5Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(r1Tag, ii)
        If indB >= ii Then
         ii = indB + r1Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(rE1Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ' Boolean.ToString writes exactly True or False. This case-sensitive comparison with
           ' True restores the flag, and any other text, including an empty value, gives False.
           If String.Equals(fieldStr, "True") Then
            msgID.runAsServer = True
           Else
            msgID.runAsServer = False
           End If
           ii = indE + rE1Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(r2Tag, ii)
        If indB >= ii Then
         ii = indB + r2Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(rE2tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ' Same rule as runAsServer: only the exact text True sets connectAsClient, and any
           ' other decrypted value clears it.
           If String.Equals(fieldStr, "True") Then
            msgID.connectAsClient = True
           Else
            msgID.connectAsClient = False
           End If
           ii = indE + rE2tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(r3Tag, ii)
        If indB >= ii Then
         ii = indB + r3Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(rE3Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ' Only the exact text True sets directConnect. A value in another case, such as true,
           ' reads as False.
           If String.Equals(fieldStr, "True") Then
            msgID.directConnect = True
           Else
            msgID.directConnect = False
           End If
           ii = indE + rE3Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(r4Tag, ii)
        If indB >= ii Then
         ii = indB + r4Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(rE4Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           ' serverName and serverHostName are stored as decrypted text without any check or
           ' trimming.
           msgID.serverName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ii = indE + rE4Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(r5Tag, ii)
        If indB >= ii Then
         ii = indB + r5Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(rE5Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           msgID.serverHostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ii = indE + rE5Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(r6Tag, ii)
        If indB >= ii Then
         ii = indB + r6Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(rE6Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           Try
            ' connectToIP is parsed like IP. A failed parse is ignored silently and leaves the
            ' previous address in place.
            msgID.connectToIP = Net.IPAddress.Parse(fieldStr)
           Catch e As Exception
           End Try
           ii = indE + rE6Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(r7Tag, ii)
        If indB >= ii Then
         ii = indB + r7Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(rE7Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ' IsNumeric keeps CInt away from non-numeric text. CInt still rounds a decimal, for
           ' example 8080.5 becomes 8080 under banker's rounding, and it throws on values beyond
           ' Integer range. That exception reaches the outer Catch and ends the whole parse,
           ' leaving only the fields read so far.
           If IsNumeric(fieldStr) Then
            msgID.connectToPort = CInt(fieldStr)
           End If
           ii = indE + rE7Tag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(bTag, ii)
        If indB >= ii Then
         ii = indB + bTag.Length
         If ii < iii Then
          indE = msgText.IndexOf(eBTag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           ' IsDate and DateTime.Parse read the current culture's formats, the same ones
           ' DateTime.ToString uses in GetMsgStr. Text that fails IsDate leaves msgDateTime
           ' unchanged.
           If IsDate(fieldStr) Then
            msgID.msgDateTime = DateTime.Parse(fieldStr)
           End If
           ii = indE + eBTag.Length
          End If
         End If
        End If
       End If

       If ii < iii Then
        indB = msgText.IndexOf(n6Tag, ii)
        If indB >= ii Then
         ii = indB + n6Tag.Length
         If ii < iii Then
          indE = msgText.IndexOf(nE6Tag, ii)
          If indE >= ii Then
           parseStr = msgText.Substring(ii, indE - ii)
           fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
           If IsNumeric(fieldStr) Then
            ' number follows the same IsNumeric and CInt rules as connectToPort, including
            ' rounding of decimals and an overflow that aborts the parse.
            msgID.number = CInt(fieldStr)
           End If
           ii = indE + nE6Tag.Length
          End If
         End If
        End If
       End If

       ' done with ID
       ii = indE + iETag.Length
      End If
     End If
    End If

    ' get the message type
    If ii < lenTxt Then
     ' find the start and end tags
     indB = msgText.IndexOf(mTypeTag, ii)
     ' The message type is looked for after the ID block. Its decrypted name lands in errStr, and
     ' the cursor moves past the MsgType end tag so that payload fields are searched for only
     ' after it.
     If indB >= ii Then
      ' get the field contents
      ii = indB + mTypeTag.Length
      If ii < lenTxt Then
       indE = msgText.IndexOf(eMTypeTag, ii)
       If indE >= ii Then
        parseStr = msgText.Substring(ii, indE - ii)
        errStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
        ii = indE + eMTypeTag.Length
       End If
      End If
     End If
    End If

    ' get the specific content
    Select Case errStr
     ' The Case strings are the literal type names GetMsgStr encrypts into MsgType, so a type must
     ' be renamed in both places together. An unmatched or missing name falls to Case Else.
     Case "LoginRequest"
      msgType = MessageType.LoginRequest
      ' The payload is created and given empty defaults first, so a field missing from the text
      ' still has a defined value.
      msgLoginRequest = New LoginRequest()
      With msgLoginRequest
       .regStat = 0
       .keyID = String.Empty
       .pwd = String.Empty
      End With

      ' LoginRequest fields are read in the order RegStat, KeyID, LogPass. Only the end of the
      ' text bounds them, since there is no enclosing payload element.
      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(mRTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + mRTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eRTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          ' RegStat text that is not numeric leaves regStat at the 0 set above.
          If IsNumeric(fieldStr) Then
           msgLoginRequest.regStat = CInt(fieldStr)
          End If
          ii = indE + eRTag.Length
         End If
        End If
       End If
      End If

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(mKTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + mKTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eKTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          ' keyID is kept exactly as decrypted. GetMsgStr trims it when writing, so it normally
          ' arrives without surrounding spaces.
          msgLoginRequest.keyID = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          ii = indE + eKTag.Length
         End If
        End If
       End If
      End If

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(mPTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + mPTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(ePTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          ' The password is decrypted and stored untrimmed, matching GetMsgStr, which does not
          ' trim it either.
          msgLoginRequest.pwd = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          ii = indE + ePTag.Length
         End If
        End If
       End If
      End If

      ' regStat and keyID are also copied onto msgID. This happens even when the fields were
      ' absent, in which case msgID gets 0 and empty text.
      msgID.regStat = msgLoginRequest.regStat
      msgID.keyID = msgLoginRequest.keyID

      ' done
     Case "LoginResponse"
      msgType = MessageType.LoginResponse
      msgLoginResponse = New LoginResponse()
      ' Defaults for a LoginResponse: regStat 0, empty keyID and note, and result Unknown until a
      ' Result element says otherwise.
      With msgLoginResponse
       .regStat = 0
       .keyID = String.Empty
       .result = ResultType.Unknown
       .note = String.Empty
      End With

      ' The fields are read in the order RegStat, KeyID, Result, Note, the same order GetMsgStr
      ' writes them. A field found out of order would be passed over by the forward-only cursor.
      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(mRTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + mRTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eRTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          If IsNumeric(fieldStr) Then
           msgLoginResponse.regStat = CInt(fieldStr)
          End If
          ii = indE + eRTag.Length
         End If
        End If
       End If
      End If

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(mKTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + mKTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eKTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          msgLoginResponse.keyID = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          ii = indE + eKTag.Length
         End If
        End If
       End If
      End If

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(mRtTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + mRtTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eRtTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          With msgLoginResponse
           ' The result text is matched against the ResultType member names that ToString writes
           ' in GetMsgStr. This branch also recognises Invalid, and any name not listed becomes
           ' Unknown.
           Select Case fieldStr
            Case "Accept"
             .result = ResultType.Accept
            Case "Reject"
             .result = ResultType.Reject
            Case "Invalid"
             .result = ResultType.Invalid
            Case "Receive"
             .result = ResultType.Receive
            Case "Offline"
             .result = ResultType.Offline
            Case "Err"
             .result = ResultType.Err
            Case Else
             .result = ResultType.Unknown
           End Select
          End With
          ii = indE + eRtTag.Length
         End If
        End If
       End If
      End If

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(nTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + nTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eNTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          ' The note is stored exactly as decrypted, with no trimming.
          msgLoginResponse.note = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          ii = indE + eNTag.Length
         End If
        End If
       End If
      End If

      ' done
     Case "SendRequest"
      msgType = MessageType.SendRequest
      msgSendRequest = New SendRequest()
      ' content starts empty, so a SendRequest without a Content element still renders later as an
      ' empty content pair.
      msgSendRequest.content = String.Empty

      ' Receivers are read only from a ReceiverList element found after the ID and type. Without
      ' one, receiverList is not touched here.
      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(rListTag, ii)
       If indB >= ii Then
        ' get the list contents
        ii = indB + rListTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eRListtag, ii)
         If indE >= ii Then
          ' jjj marks the ReceiverList end tag and iii counts the last filled index from -1. Each
          ' pass of the loop reads one UserID block, and the loop stops when the cursor reaches
          ' jjj or when a UserID start or end tag cannot be found.
          jjj = indE
          iii = -1
          done = False
          While Not done
           anotherOne = False
           If ii < jjj Then
            indB = msgText.IndexOf(uTag, ii)
            If indB >= ii Then
             ii = indB + uTag.Length
             If ii < jjj Then
              indE = msgText.IndexOf(uEtag, ii)
              If indE >= ii Then
               ' find the next field within the end tags
               kkk = indE
               ' kkk is this entry's UserID end tag index, the bound the cursor is checked against
               ' for every field of the entry.
               If ii < kkk Then
                indB = msgText.IndexOf(n1Tag, ii)
                If indB >= ii Then
                 ' get the field contents
                 ii = indB + n1Tag.Length
                 If ii < kkk Then
                  indE = msgText.IndexOf(nE1Tag, ii)
                  If indE >= ii Then
                   parseStr = msgText.Substring(ii, indE - ii)
                   fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                   ' Only a non-blank name creates a receiver. iii goes up by one and ReDim
                   ' Preserve grows the array to iii + 1 elements, keeping the earlier entries.
                   ' Example: entries named a, blank and b produce a two-element array with a at 0
                   ' and b at 1.
                   If fieldStr.Trim().Length > 0 Then
                    iii += 1
                    ReDim Preserve msgSendRequest.receiverList(iii)
                    msgSendRequest.receiverList(iii) = New ID()
                    msgSendRequest.receiverList(iii).name = fieldStr
                    anotherOne = True
                   End If
                   ii = indE + nE1Tag.Length
                  End If
                 End If
                End If
               End If

               ' An entry whose name is blank or missing skips all its other fields, because
               ' anotherOne stays False. The cursor then jumps past the entry's end tag.
               If anotherOne Then
                ' Defaults are set here so fields absent from the text end up empty, False or the
                ' type's default. Assigning Nothing to a value-type property gives that type's
                ' zero value.
                With msgSendRequest.receiverList(iii)
                 .hostName = String.Empty
                 .IP = Nothing
                 .runAsServer = False
                 .connectAsClient = False
                 .directConnect = False
                 .serverName = String.Empty
                 .serverHostName = String.Empty
                 .connectToIP = Nothing
                 .connectToPort = Nothing
                 .msgDateTime = Nothing
                 .number = Nothing
                End With

                ' load this receiver's IDs
                If ii < kkk Then
                 indB = msgText.IndexOf(n2Tag, ii)
                 If indB >= ii Then
                  ii = indB + n2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE2Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendRequest.receiverList(iii).hostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE2Tag.Length
                   End If
                  End If
                 End If
                End If

                ' As in the ID block, an IP that fails to parse is dropped silently and the
                ' entry's IP stays Nothing.
                If ii < kkk Then
                 indB = msgText.IndexOf(n3Tag, ii)
                 If indB >= ii Then
                  ii = indB + n3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ' convert to IP
                    Try
                     msgSendRequest.receiverList(iii).IP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + nE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n4Tag, ii)
                 If indB >= ii Then
                  ii = indB + n4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendRequest.receiverList(iii).linkHost = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n5Tag, ii)
                 If indB >= ii Then
                  ii = indB + n5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendRequest.receiverList(iii).linkIP = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r1Tag, ii)
                 If indB >= ii Then
                  ii = indB + r1Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE1Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ' Only True is written, because the flag was already set to False above. Any
                    ' other text leaves it False.
                    If String.Equals(fieldStr, "True") Then
                     msgSendRequest.receiverList(iii).runAsServer = True
                    End If
                    ii = indE + rE1Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r2Tag, ii)
                 If indB >= ii Then
                  ii = indB + r2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE2tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgSendRequest.receiverList(iii).connectAsClient = True
                    End If
                    ii = indE + rE2tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r3Tag, ii)
                 If indB >= ii Then
                  ii = indB + r3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgSendRequest.receiverList(iii).directConnect = True
                    End If
                    ii = indE + rE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r4Tag, ii)
                 If indB >= ii Then
                  ii = indB + r4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendRequest.receiverList(iii).serverName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r5Tag, ii)
                 If indB >= ii Then
                  ii = indB + r5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendRequest.receiverList(iii).serverHostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r6Tag, ii)
                 If indB >= ii Then
                  ii = indB + r6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    Try
                     msgSendRequest.receiverList(iii).connectToIP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + rE6Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r7Tag, ii)
                 If indB >= ii Then
                  ii = indB + r7Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE7Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ' The port uses the same numeric guard as the ID block. An out-of-range value
                    ' throws to the outer Catch and ends the whole parse.
                    If IsNumeric(fieldStr) Then
                     msgSendRequest.receiverList(iii).connectToPort = CInt(fieldStr)
                    End If
                    ii = indE + rE7Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(bTag, ii)
                 If indB >= ii Then
                  ii = indB + bTag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(eBTag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsDate(fieldStr) Then
                     msgSendRequest.receiverList(iii).msgDateTime = DateTime.Parse(fieldStr)
                    End If
                    ii = indE + eBTag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n6Tag, ii)
                 If indB >= ii Then
                  ii = indB + n6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsNumeric(fieldStr) Then
                     msgSendRequest.receiverList(iii).number = CInt(fieldStr)
                    End If
                    ii = indE + nE6Tag.Length
                   End If
                  End If
                 End If
                End If
               End If
               ' increment to examine next receiver
               ii = indE + uEtag.Length
              Else
               ' A missing tag, or a cursor at or past a bound, ends the loop. Any malformed text
               ' left inside the list is therefore ignored rather than reported.
               done = True
              End If
             Else
              done = True
             End If
            Else
             done = True
            End If
           Else
            done = True
           End If
          End While ' done check
         End If
        End If
       End If
      End If

      ' The Content element is searched for after the receiver list. Its text is taken without
      ' Decrypt, matching GetMsgStr, which appends content unencrypted.
      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(cTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + cTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(cETag, ii)
         If indE >= ii Then
          ' The first occurrence of the Content end tag ends the content. Content that contains
          ' that tag's text would therefore be cut short at that point.
          msgSendRequest.content = msgText.Substring(ii, indE - ii)
          ii = indE + cETag.Length
         End If
        End If
       End If
      End If

      ' done
     Case "SendResponse"
      msgType = MessageType.SendResponse
      ' SendResponse entries use Receiver elements instead of UserID. Each one wraps a
      ' MemberStatus whose ID is built field by field, followed by that receiver's own Result and
      ' Note.
      msgSendResponse = New SendResponse()

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(rListTag, ii)
       If indB >= ii Then
        ' get the list contents
        ii = indB + rListTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eRListtag, ii)
         If indE >= ii Then
          jjj = indE
          ' Same loop shape as the SendRequest receiver list: iii restarts at -1, and each
          ' accepted Receiver grows receiverList by one element.
          iii = -1
          done = False
          While Not done
           anotherOne = False
           If ii < jjj Then
            indB = msgText.IndexOf(rTag, ii)
            If indB >= ii Then
             ii = indB + rTag.Length
             If ii < jjj Then
              indE = msgText.IndexOf(rETag, ii)
              If indE >= ii Then
               ' find the next field within the end tags
               kkk = indE
               If ii < kkk Then
                indB = msgText.IndexOf(n1Tag, ii)
                If indB >= ii Then
                 ' get the field contents
                 ii = indB + n1Tag.Length
                 If ii < kkk Then
                  indE = msgText.IndexOf(nE1Tag, ii)
                  If indE >= ii Then
                   parseStr = msgText.Substring(ii, indE - ii)
                   fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                   ' A blank name skips the entry. Otherwise the MemberStatus gets a new ID
                   ' holding the name, result Unknown and an empty note, so entries missing those
                   ' elements still have defined values.
                   If fieldStr.Trim().Length > 0 Then
                    iii += 1
                    ReDim Preserve msgSendResponse.receiverList(iii)
                    msgSendResponse.receiverList(iii) = New MemberStatus()
                    With msgSendResponse.receiverList(iii)
                     .userID = New ID()
                     .userID.name = fieldStr
                     .result = ResultType.Unknown
                     .note = String.Empty
                    End With
                    anotherOne = True
                   End If
                   ii = indE + nE1Tag.Length
                  End If
                 End If
                End If
               End If

               If anotherOne Then
                ' The ID defaults here mirror those used for SendRequest receivers, so both kinds
                ' of list read back with the same empty state for absent fields.
                With msgSendResponse.receiverList(iii).userID
                 .hostName = String.Empty
                 .IP = Nothing
                 .runAsServer = False
                 .connectAsClient = False
                 .directConnect = False
                 .serverName = String.Empty
                 .serverHostName = String.Empty
                 .connectToIP = Nothing
                 .connectToPort = Nothing
                 .msgDateTime = Nothing
                 .number = Nothing
                End With

                ' load this receiver's IDs
                If ii < kkk Then
                 indB = msgText.IndexOf(n2Tag, ii)
                 If indB >= ii Then
                  ii = indB + n2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE2Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendResponse.receiverList(iii).userID.hostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE2Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n3Tag, ii)
                 If indB >= ii Then
                  ii = indB + n3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ' convert to IP
                    Try
                     msgSendResponse.receiverList(iii).userID.IP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + nE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n4Tag, ii)
                 If indB >= ii Then
                  ii = indB + n4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendResponse.receiverList(iii).userID.linkHost = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n5Tag, ii)
                 If indB >= ii Then
                  ii = indB + n5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendResponse.receiverList(iii).userID.linkIP = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r1Tag, ii)
                 If indB >= ii Then
                  ii = indB + r1Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE1Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgSendResponse.receiverList(iii).userID.runAsServer = True
                    End If
                    ii = indE + rE1Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r2Tag, ii)
                 If indB >= ii Then
                  ii = indB + r2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE2tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgSendResponse.receiverList(iii).userID.connectAsClient = True
                    End If
                    ii = indE + rE2tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r3Tag, ii)
                 If indB >= ii Then
                  ii = indB + r3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgSendResponse.receiverList(iii).userID.directConnect = True
                    End If
                    ii = indE + rE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r4Tag, ii)
                 If indB >= ii Then
                  ii = indB + r4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendResponse.receiverList(iii).userID.serverName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r5Tag, ii)
                 If indB >= ii Then
                  ii = indB + r5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgSendResponse.receiverList(iii).userID.serverHostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r6Tag, ii)
                 If indB >= ii Then
                  ii = indB + r6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    Try
                     msgSendResponse.receiverList(iii).userID.connectToIP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + rE6Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r7Tag, ii)
                 If indB >= ii Then
                  ii = indB + r7Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE7Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsNumeric(fieldStr) Then
                     msgSendResponse.receiverList(iii).userID.connectToPort = CInt(fieldStr)
                    End If
                    ii = indE + rE7Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(bTag, ii)
                 If indB >= ii Then
                  ii = indB + bTag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(eBTag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsDate(fieldStr) Then
                     msgSendResponse.receiverList(iii).userID.msgDateTime = DateTime.Parse(fieldStr)
                    End If
                    ii = indE + eBTag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n6Tag, ii)
                 If indB >= ii Then
                  ii = indB + n6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsNumeric(fieldStr) Then
                     msgSendResponse.receiverList(iii).userID.number = CInt(fieldStr)
                    End If
                    ii = indE + nE6Tag.Length
                   End If
                  End If
                 End If
                End If

                ' Result and Note come after the ID fields inside each Receiver and must appear in
                ' that order. The cursor cannot go back to find them earlier.
                If ii < kkk Then
                 indB = msgText.IndexOf(mRtTag, ii)
                 If indB >= ii Then
                  ii = indB + mRtTag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(eRtTag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    With msgSendResponse.receiverList(iii)
                     ' Unlike the LoginResponse branch, this match has no case for Invalid. A
                     ' receiver result of Invalid therefore reads back as Unknown.
                     Select Case fieldStr
                      Case "Accept"
                       .result = ResultType.Accept
                      Case "Receive"
                       .result = ResultType.Receive
                      Case "Reject"
                       .result = ResultType.Reject
                      Case "Offline"
                       .result = ResultType.Offline
                      Case "Err"
                       .result = ResultType.Err
                      Case Else
                       .result = ResultType.Unknown
                     End Select
                    End With
                    ii = indE + eRtTag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(nTag, ii)
                 If indB >= ii Then
                  ii = indB + nTag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(eNTag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    ' The note is stored as decrypted and can stay empty when the Note element is
                    ' absent.
                    msgSendResponse.receiverList(iii).note = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + eNTag.Length
                   End If
                  End If
                 End If
                End If
               End If
               ' increment to examine next receiver
               ii = indE + rETag.Length
              Else
               done = True
              End If
             Else
              done = True
             End If
            Else
             done = True
            End If
           Else
            done = True
           End If
          End While ' done loop
         End If
        End If
       End If
      End If

      ' done
     Case "OnlineListRequest"
      msgType = MessageType.OnlineListRequest
      msgOnlineListRequest = New OnlineListRequest()
      ' localUpdate starts False and is set only by the exact decrypted text True.
      msgOnlineListRequest.localUpdate = False

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(lTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + lTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(lETag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          If String.Equals(fieldStr, "True") Then
           msgOnlineListRequest.localUpdate = True
          End If
          ii = indE + lETag.Length
         End If
        End If
       End If
      End If

      ' The Preferences element is only checked for presence. A found pair creates a default
      ' Preferences object, nothing between the tags is read, and the cursor is not moved. This
      ' matches GetMsgStr, which writes the pair empty.
      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(prefTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + prefTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(ePrefTag, ii)
         If indE >= ii Then
          jjj = indE
          msgOnlineListRequest.userPrefs = New Preferences()
         End If
        End If
       End If
      End If

     Case "OnlineListResponse"
      ' initialize the message
      msgType = MessageType.OnlineListResponse
      msgOnlineListResponse = New OnlineListResponse()
      ' onlineList starts as Nothing, so a response with no named users keeps it Nothing rather
      ' than an empty array. GetMsgStr treats Nothing as a list with no entries.
      msgOnlineListResponse.localUpdate = False
      msgOnlineListResponse.onlineList = Nothing

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(lTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + lTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(lETag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          If String.Equals(fieldStr, "True") Then
           msgOnlineListResponse.localUpdate = True
          End If
          ii = indE + lETag.Length
         End If
        End If
       End If
      End If

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(oLTag, ii)
       If indB >= ii Then
        ' set the start of this tag
        ii = indB + oLTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eOLTag, ii)
         If indE >= ii Then
          ' The OnlineList loop has the same shape as the receiver loop: jjj marks the list end,
          ' iii counts from -1, and each UserID block with a non-blank name adds one element to
          ' onlineList.
          jjj = indE
          iii = -1
          done = False
          While Not done
           anotherOne = False
           If ii < jjj Then
            indB = msgText.IndexOf(uTag, ii)
            If indB >= ii Then
             ii = indB + uTag.Length
             If ii < jjj Then
              indE = msgText.IndexOf(uEtag, ii)
              If indE >= ii Then
               ' find the next field within the end tags
               kkk = indE
               If ii < kkk Then
                indB = msgText.IndexOf(n1Tag, ii)
                If indB >= ii Then
                 ' get the field contents
                 ii = indB + n1Tag.Length
                 If ii < kkk Then
                  indE = msgText.IndexOf(nE1Tag, ii)
                  If indE >= ii Then
                   parseStr = msgText.Substring(ii, indE - ii)
                   fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                   ' A blank user name adds nothing, and that block's remaining fields are
                   ' skipped.
                   If fieldStr.Trim().Length > 0 Then
                    iii += 1
                    ReDim Preserve msgOnlineListResponse.onlineList(iii)
                    msgOnlineListResponse.onlineList(iii) = New ID()
                    msgOnlineListResponse.onlineList(iii).name = fieldStr
                    anotherOne = True
                   End If
                   ii = indE + nE1Tag.Length
                  End If
                 End If
                End If
               End If

               If anotherOne Then
                ' Defaults for each listed user mirror those for receivers, so any missing field
                ' reads as empty, False or the type's default.
                With msgOnlineListResponse.onlineList(iii)
                 .hostName = String.Empty
                 .IP = Nothing
                 .runAsServer = False
                 .connectAsClient = False
                 .directConnect = False
                 .serverName = String.Empty
                 .serverHostName = String.Empty
                 .connectToIP = Nothing
                 .connectToPort = Nothing
                 .msgDateTime = Nothing
                 .number = Nothing
                End With

                ' load this user's IDs
                If ii < kkk Then
                 indB = msgText.IndexOf(n2Tag, ii)
                 If indB >= ii Then
                  ii = indB + n2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE2Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgOnlineListResponse.onlineList(iii).hostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE2Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n3Tag, ii)
                 If indB >= ii Then
                  ii = indB + n3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ' convert to IP
                    Try
                     msgOnlineListResponse.onlineList(iii).IP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + nE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n4Tag, ii)
                 If indB >= ii Then
                  ii = indB + n4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgOnlineListResponse.onlineList(iii).linkHost = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n5Tag, ii)
                 If indB >= ii Then
                  ii = indB + n5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgOnlineListResponse.onlineList(iii).linkIP = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r1Tag, ii)
                 If indB >= ii Then
                  ii = indB + r1Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE1Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgOnlineListResponse.onlineList(iii).runAsServer = True
                    End If
                    ii = indE + rE1Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r2Tag, ii)
                 If indB >= ii Then
                  ii = indB + r2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE2tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgOnlineListResponse.onlineList(iii).connectAsClient = True
                    End If
                    ii = indE + rE2tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r3Tag, ii)
                 If indB >= ii Then
                  ii = indB + r3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgOnlineListResponse.onlineList(iii).directConnect = True
                    End If
                    ii = indE + rE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r4Tag, ii)
                 If indB >= ii Then
                  ii = indB + r4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgOnlineListResponse.onlineList(iii).serverName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r5Tag, ii)
                 If indB >= ii Then
                  ii = indB + r5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgOnlineListResponse.onlineList(iii).serverHostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r6Tag, ii)
                 If indB >= ii Then
                  ii = indB + r6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    Try
                     msgOnlineListResponse.onlineList(iii).connectToIP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + rE6Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r7Tag, ii)
                 If indB >= ii Then
                  ii = indB + r7Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE7Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsNumeric(fieldStr) Then
                     msgOnlineListResponse.onlineList(iii).connectToPort = CInt(fieldStr)
                    End If
                    ii = indE + rE7Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(bTag, ii)
                 If indB >= ii Then
                  ii = indB + bTag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(eBTag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsDate(fieldStr) Then
                     msgOnlineListResponse.onlineList(iii).msgDateTime = DateTime.Parse(fieldStr)
                    End If
                    ii = indE + eBTag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n6Tag, ii)
                 If indB >= ii Then
                  ii = indB + n6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsNumeric(fieldStr) Then
                     msgOnlineListResponse.onlineList(iii).number = CInt(fieldStr)
                    End If
                    ii = indE + nE6Tag.Length
                   End If
                  End If
                 End If
                End If
               End If
               ' increment to examine next user
               ii = indE + uEtag.Length
              Else
               done = True
              End If
             Else
              done = True
             End If
            Else
             done = True
            End If
           Else
            done = True
           End If
          End While ' done check
         End If
        End If
       End If
      End If

     Case "ListUpdateRequest"
      msgType = MessageType.ListUpdateRequest
      msgListUpdateRequest = New ListUpdateRequest()
      ' addEntryList starts as Nothing and stays Nothing when no named ConnectID entry is found.
      ' The Add list is read first and the Remove list second, both made of ConnectID blocks.
      msgListUpdateRequest.addEntryList = Nothing

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(aETag, ii)
       If indB >= ii Then
        ' get the list contents
        ii = indB + aETag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eAETag, ii)
         If indE >= ii Then
          ' jjj marks the Add end tag, and iii restarts at -1 so addEntryList is indexed from 0.
          jjj = indE
          iii = -1
          done = False
          While Not done
           anotherOne = False
           If ii < jjj Then
            indB = msgText.IndexOf(conITag, ii)
            If indB >= ii Then
             ii = indB + conITag.Length
             If ii < jjj Then
              indE = msgText.IndexOf(eConITag, ii)
              If indE >= ii Then
               ' find the next field within the end tags
               kkk = indE
               If ii < kkk Then
                indB = msgText.IndexOf(n1Tag, ii)
                If indB >= ii Then
                 ' get the field contents
                 ii = indB + n1Tag.Length
                 If ii < kkk Then
                  indE = msgText.IndexOf(nE1Tag, ii)
                  If indE >= ii Then
                   parseStr = msgText.Substring(ii, indE - ii)
                   fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                   ' As in the other ID lists, only a non-blank name creates an entry. A blank one
                   ' is skipped whole.
                   If fieldStr.Trim().Length > 0 Then
                    iii += 1
                    ReDim Preserve msgListUpdateRequest.addEntryList(iii)
                    msgListUpdateRequest.addEntryList(iii) = New ID()
                    msgListUpdateRequest.addEntryList(iii).name = fieldStr
                    anotherOne = True
                   End If
                   ii = indE + nE1Tag.Length
                  End If
                 End If
                End If
               End If

               If anotherOne Then
                With msgListUpdateRequest.addEntryList(iii)
                 .hostName = String.Empty
                 .IP = Nothing
                 .runAsServer = False
                 .connectAsClient = False
                 .directConnect = False
                 .serverName = String.Empty
                 .serverHostName = String.Empty
                 .connectToIP = Nothing
                 .connectToPort = Nothing
                 .msgDateTime = Nothing
                 .number = Nothing
                End With

                ' load this user's IDs
                If ii < kkk Then
                 indB = msgText.IndexOf(n2Tag, ii)
                 If indB >= ii Then
                  ii = indB + n2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE2Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.addEntryList(iii).hostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE2Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n3Tag, ii)
                 If indB >= ii Then
                  ii = indB + n3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ' convert to IP
                    Try
                     msgListUpdateRequest.addEntryList(iii).IP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + nE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n4Tag, ii)
                 If indB >= ii Then
                  ii = indB + n4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.addEntryList(iii).linkHost = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n5Tag, ii)
                 If indB >= ii Then
                  ii = indB + n5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.addEntryList(iii).linkIP = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r1Tag, ii)
                 If indB >= ii Then
                  ii = indB + r1Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE1Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgListUpdateRequest.addEntryList(iii).runAsServer = True
                    End If
                    ii = indE + rE1Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r2Tag, ii)
                 If indB >= ii Then
                  ii = indB + r2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE2tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgListUpdateRequest.addEntryList(iii).connectAsClient = True
                    End If
                    ii = indE + rE2tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r3Tag, ii)
                 If indB >= ii Then
                  ii = indB + r3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgListUpdateRequest.addEntryList(iii).directConnect = True
                    End If
                    ii = indE + rE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r4Tag, ii)
                 If indB >= ii Then
                  ii = indB + r4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.addEntryList(iii).serverName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r5Tag, ii)
                 If indB >= ii Then
                  ii = indB + r5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.addEntryList(iii).serverHostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r6Tag, ii)
                 If indB >= ii Then
                  ii = indB + r6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    Try
                     msgListUpdateRequest.addEntryList(iii).connectToIP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + rE6Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r7Tag, ii)
                 If indB >= ii Then
                  ii = indB + r7Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE7Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsNumeric(fieldStr) Then
                     msgListUpdateRequest.addEntryList(iii).connectToPort = CInt(fieldStr)
                    End If
                    ii = indE + rE7Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(bTag, ii)
                 If indB >= ii Then
                  ii = indB + bTag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(eBTag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsDate(fieldStr) Then
                     msgListUpdateRequest.addEntryList(iii).msgDateTime = DateTime.Parse(fieldStr)
                    End If
                    ii = indE + eBTag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n6Tag, ii)
                 If indB >= ii Then
                  ii = indB + n6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsNumeric(fieldStr) Then
                     msgListUpdateRequest.addEntryList(iii).number = CInt(fieldStr)
                    End If
                    ii = indE + nE6Tag.Length
                   End If
                  End If
                 End If
                End If
               End If
               ' increment to examine next user
               ii = indE + eConITag.Length
              Else
               done = True
              End If
             Else
              done = True
             End If
            Else
             done = True
            End If
           Else
            done = True
           End If
          End While ' done loop
         End If
        End If
       End If
      End If

      ' The Remove list is searched for only after the cursor has passed the Add list. A Remove
      ' element placed before Add would not be found.
      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(remE1Tag, ii)
       If indB >= ii Then
        ' get the list contents
        ii = indB + remE1Tag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eRemE1Tag, ii)
         If indE >= ii Then
          jjj = indE
          ' iii restarts at -1 so removeEntryList gets its own indexes from 0, independent of how
          ' many entries the Add list had.
          iii = -1
          done = False
          While Not done
           anotherOne = False
           If ii < jjj Then
            indB = msgText.IndexOf(conITag, ii)
            If indB >= ii Then
             ii = indB + conITag.Length
             If ii < jjj Then
              indE = msgText.IndexOf(eConITag, ii)
              If indE >= ii Then
               ' find the next field within the end tags
               kkk = indE
               If ii < kkk Then
                indB = msgText.IndexOf(n1Tag, ii)
                If indB >= ii Then
                 ' get the field contents
                 ii = indB + n1Tag.Length
                 If ii < kkk Then
                  indE = msgText.IndexOf(nE1Tag, ii)
                  If indE >= ii Then
                   parseStr = msgText.Substring(ii, indE - ii)
                   fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                   ' A blank name adds nothing to removeEntryList, and the rest of that ConnectID
                   ' block is skipped.
                   If fieldStr.Trim().Length > 0 Then
                    iii += 1
                    ReDim Preserve msgListUpdateRequest.removeEntryList(iii)
                    msgListUpdateRequest.removeEntryList(iii) = New ID()
                    msgListUpdateRequest.removeEntryList(iii).name = fieldStr
                    anotherOne = True
                   End If
                   ii = indE + nE1Tag.Length
                  End If
                 End If
                End If
               End If

               If anotherOne Then
                With msgListUpdateRequest.removeEntryList(iii)
                 .hostName = String.Empty
                 .IP = Nothing
                 .runAsServer = False
                 .connectAsClient = False
                 .directConnect = False
                 .serverName = String.Empty
                 .serverHostName = String.Empty
                 .connectToIP = Nothing
                 .connectToPort = Nothing
                 .msgDateTime = Nothing
                 .number = Nothing
                End With

                ' load this user's IDs
                If ii < kkk Then
                 indB = msgText.IndexOf(n2Tag, ii)
                 If indB >= ii Then
                  ii = indB + n2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE2Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.removeEntryList(iii).hostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE2Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n3Tag, ii)
                 If indB >= ii Then
                  ii = indB + n3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ' convert to IP
                    Try
                     msgListUpdateRequest.removeEntryList(iii).IP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + nE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n4Tag, ii)
                 If indB >= ii Then
                  ii = indB + n4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.removeEntryList(iii).linkHost = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n5Tag, ii)
                 If indB >= ii Then
                  ii = indB + n5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.removeEntryList(iii).linkIP = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + nE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r1Tag, ii)
                 If indB >= ii Then
                  ii = indB + r1Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE1Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgListUpdateRequest.removeEntryList(iii).runAsServer = True
                    End If
                    ii = indE + rE1Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r2Tag, ii)
                 If indB >= ii Then
                  ii = indB + r2Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE2tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgListUpdateRequest.removeEntryList(iii).connectAsClient = True
                    End If
                    ii = indE + rE2tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r3Tag, ii)
                 If indB >= ii Then
                  ii = indB + r3Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE3Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If String.Equals(fieldStr, "True") Then
                     msgListUpdateRequest.removeEntryList(iii).directConnect = True
                    End If
                    ii = indE + rE3Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r4Tag, ii)
                 If indB >= ii Then
                  ii = indB + r4Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE4Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.removeEntryList(iii).serverName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE4Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r5Tag, ii)
                 If indB >= ii Then
                  ii = indB + r5Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE5Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    msgListUpdateRequest.removeEntryList(iii).serverHostName = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    ii = indE + rE5Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r6Tag, ii)
                 If indB >= ii Then
                  ii = indB + r6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    Try
                     msgListUpdateRequest.removeEntryList(iii).connectToIP = Net.IPAddress.Parse(fieldStr)
                    Catch e As Exception
                    End Try
                    ii = indE + rE6Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(r7Tag, ii)
                 If indB >= ii Then
                  ii = indB + r7Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(rE7Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsNumeric(fieldStr) Then
                     msgListUpdateRequest.removeEntryList(iii).connectToPort = CInt(fieldStr)
                    End If
                    ii = indE + rE7Tag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(bTag, ii)
                 If indB >= ii Then
                  ii = indB + bTag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(eBTag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsDate(fieldStr) Then
                     msgListUpdateRequest.removeEntryList(iii).msgDateTime = DateTime.Parse(fieldStr)
                    End If
                    ii = indE + eBTag.Length
                   End If
                  End If
                 End If
                End If

                If ii < kkk Then
                 indB = msgText.IndexOf(n6Tag, ii)
                 If indB >= ii Then
                  ii = indB + n6Tag.Length
                  If ii < kkk Then
                   indE = msgText.IndexOf(nE6Tag, ii)
                   If indE >= ii Then
                    parseStr = msgText.Substring(ii, indE - ii)
                    fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
                    If IsNumeric(fieldStr) Then
                     msgListUpdateRequest.removeEntryList(iii).number = CInt(fieldStr)
                    End If
                    ii = indE + nE6Tag.Length
                   End If
                  End If
                 End If
                End If
               End If
               ' increment to examine next user
               ii = indE + eConITag.Length
              Else
               done = True
              End If
             Else
              done = True
             End If
            Else
             done = True
            End If
           Else
            done = True
           End If
          End While ' done loop
         End If
        End If
       End If
      End If

     Case "ListUpdateResponse"
      msgType = MessageType.ListUpdateResponse
      msgListUpdateResponse = New ListUpdateResponse()
      ' Defaults: result Unknown and an empty note, kept whenever the matching element is missing.
      msgListUpdateResponse.result = ResultType.Unknown
      msgListUpdateResponse.note = String.Empty

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(mRtTag, ii)
       ' This test accepts any found position, but IndexOf was started at ii, so a found tag still
       ' lies at or after the cursor, as in the other branches.
       If indB >= 0 Then
        ' get the field contents
        ii = indB + mRtTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eRtTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          With msgListUpdateResponse
           ' Like SendResponse, this match has no case for Invalid, so that value reads back as
           ' Unknown.
           Select Case fieldStr
            Case "Accept"
             .result = ResultType.Accept
            Case "Receive"
             .result = ResultType.Receive
            Case "Reject"
             .result = ResultType.Reject
            Case "Offline"
             .result = ResultType.Offline
            Case "Err"
             .result = ResultType.Err
            Case Else
             .result = ResultType.Unknown
           End Select
          End With
          ii = indE + eRtTag.Length
         End If
        End If
       End If
      End If

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(nTag, ii)
       If indB >= 0 Then
        ' get the field contents
        ii = indB + nTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eNTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          msgListUpdateResponse.note = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          ii = indE + eNTag.Length
         End If
        End If
       End If
      End If

     Case "ConfigUpdateRequest"
      msgType = MessageType.ConfigUpdateRequest
      msgConfigUpdateRequest = New ConfigUpdateRequest()
      ' config starts as Nothing and stays Nothing when the Config element has no Option entries.
      msgConfigUpdateRequest.config = Nothing

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(cfgTag, ii)
       If indB >= ii Then
        ' get the field contents
        ii = indB + cfgTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eCfgTag, ii)
         If indE >= ii Then
          ' Each pass reads one Option element inside Config. The loop ends at the Config end tag
          ' or when an Option start or end tag is missing.
          jjj = indE
          iii = -1
          done = False
          While Not done
           anotherOne = False
           If ii < jjj Then
            ' find the start and end tags
            indB = msgText.IndexOf(cfgOTag, ii)
            If indB >= ii Then
             ii = indB + cfgOTag.Length
             If ii < jjj Then
              indE = msgText.IndexOf(eCfgOTag, ii)
              If indE >= ii Then
               parseStr = msgText.Substring(ii, indE - ii)
               fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
               ' Every Option is appended, including empty ones, unlike the name-based lists,
               ' which skip blank entries. Example: three Option elements, one of them empty, give
               ' a three-element array in their original order.
               iii += 1
               ReDim Preserve msgConfigUpdateRequest.config(iii)
               msgConfigUpdateRequest.config(iii) = fieldStr
               ii = indE + eCfgOTag.Length
              Else
               done = True
              End If
             Else
              done = True
             End If
            Else
             done = True
            End If
           Else
            done = True
           End If
          End While ' done check
         End If
        End If
       End If
      End If

     Case "ConfigUpdateResponse"
      msgType = MessageType.ConfigUpdateResponse
      msgConfigUpdateResponse = New ConfigUpdateResponse()
      ' Defaults: result Unknown and an empty note, as in the ListUpdateResponse branch.
      msgConfigUpdateResponse.result = ResultType.Unknown
      msgConfigUpdateResponse.note = String.Empty

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(mRtTag, ii)
       If indB >= 0 Then
        ' get the field contents
        ii = indB + mRtTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eRtTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          fieldStr = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          With msgConfigUpdateResponse
           ' Like the other responses except LoginResponse, this match has no case for Invalid, so
           ' that value reads back as Unknown.
           Select Case fieldStr
            Case "Accept"
             .result = ResultType.Accept
            Case "Receive"
             .result = ResultType.Receive
            Case "Reject"
             .result = ResultType.Reject
            Case "Offline"
             .result = ResultType.Offline
            Case "Err"
             .result = ResultType.Err
            Case Else
             .result = ResultType.Unknown
           End Select
          End With
          ii = indE + eRtTag.Length
         End If
        End If
       End If
      End If

      If ii < lenTxt Then
       ' find the start and end tags
       indB = msgText.IndexOf(nTag, ii)
       If indB >= 0 Then
        ' get the field contents
        ii = indB + nTag.Length
        If ii < lenTxt Then
         indE = msgText.IndexOf(eNTag, ii)
         If indE >= ii Then
          parseStr = msgText.Substring(ii, indE - ii)
          msgConfigUpdateResponse.note = Decrypt(parseStr, String.Empty, homeSite, decryptKey)
          ii = indE + eNTag.Length
         End If
        End If
       End If
      End If

      ' unknown message
     Case Else
      ' An unknown or missing type name sets msgType to Unknown and clears every payload slot. The
      ' ID parsed above is kept.
      msgType = MessageType.Unknown
      msgLoginRequest = Nothing
      msgLoginResponse = Nothing
      msgSendRequest = Nothing
      msgSendResponse = Nothing
      msgOnlineListRequest = Nothing
      msgOnlineListRequest = Nothing
      msgOnlineListResponse = Nothing
      msgListUpdateRequest = Nothing
      msgListUpdateResponse = Nothing
      msgConfigUpdateRequest = Nothing
      msgConfigUpdateResponse = Nothing
    End Select

   End If ' message frame check
  Catch e As Exception
   ' The exception is swallowed, so the object keeps whatever was parsed before the failure,
   ' including a payload that may be only partly filled. The message box appears only when
   ' errMsgOn is set.
   If errMsgOn Then
    MessageBox.Show(Decrypt(";]ehC_mEhiAcrWXnkh\\SRaKNj@aVgMfCaULe[ZZORE;qjsTGJHWJ`G`n]\[", String.Empty, String.Empty, errKey) & e.Message)
   End If
  End Try
 End Sub

 ' get the string containing the message and its contents, to be sent by the client or server 
 Friend Function GetMsgStr() As String
  Dim decryptKey As String = vbNullString
  Dim errKey As String = vbNullString

  ' define the XML tags for the various quantities
  Dim mTag As String = Hash("<Message>")
  Dim mETag As String = Hash("</Message>")
  ' ID
  Dim iTag As String = Hash("<ID>")
  Dim iETag As String = Hash("</ID>")
  ' name
  Dim n1Tag As String = Hash("<Name>")
  Dim nE1Tag As String = Hash("</Name>")
  ' hostName
  Dim n2Tag As String = Hash("<HostName>")
  Dim nE2Tag As String = Hash("</HostName>")
  ' IP
  Dim n3Tag As String = Hash("<IP>")
  Dim nE3Tag As String = Hash("</IP>")
  ' linkHost
  Dim n4Tag As String = Hash("<LinkHost>")
  Dim nE4Tag As String = Hash("</LinkHost>")
  ' linkIP
  Dim n5Tag As String = Hash("<LinkIP>")
  Dim nE5Tag As String = Hash("</LinkIP>")
  ' runAsServer
  Dim r1Tag As String = Hash("<RunAsServer>")
  Dim rE1Tag As String = Hash("</RunAsServer>")
  ' connectAsClient
  Dim r2Tag As String = Hash("<ConnectAsClient>")
  Dim rE2tag As String = Hash("</ConnectAsClient>")
  ' directConnect
  Dim r3Tag As String = Hash("<DirectConnect>")
  Dim rE3Tag As String = Hash("</DirectConnect>")
  ' serverName
  Dim r4Tag As String = Hash("<ServerName>")
  Dim rE4Tag As String = Hash("</ServerName>")
  ' serverHostName
  Dim r5Tag As String = Hash("<ServerHostName>")
  Dim rE5Tag As String = Hash("</ServerHostName>")
  ' connectToIP
  Dim r6Tag As String = Hash("<ConnectToIP>")
  Dim rE6Tag As String = Hash("</ConnectToIP>")
  ' connectToPort
  Dim r7Tag As String = Hash("<ConnectToPort>")
  Dim rE7Tag As String = Hash("</ConnectToPort>")
  ' msgDateTime
  Dim bTag As String = Hash("<MsgDateTime>")
  Dim eBTag As String = Hash("</MsgDateTime>")
  ' number
  Dim n6Tag As String = Hash("<Number>")
  Dim nE6Tag As String = Hash("</Number>")
  ' extended part of ID done
  Dim mTypeTag As String = Hash("<MsgType>")
  Dim eMTypeTag As String = Hash("</MsgType>")
  ' specific values from the message
  ' regStat
  Dim mRTag As String = Hash("<RegStat>")
  Dim eRTag As String = Hash("</RegStat>")
  ' keyID
  Dim mKTag As String = Hash("<KeyID>")
  Dim eKTag As String = Hash("</KeyID>")
  ' pwd
  Dim mPTag As String = Hash("<LogPass>")
  Dim ePTag As String = Hash("</LogPass>")
  ' result
  Dim mRtTag As String = Hash("<Result>")
  Dim eRtTag As String = Hash("</Result>")
  ' note
  Dim nTag As String = Hash("<Note>")
  Dim eNTag As String = Hash("</Note>")
  ' receiverlist
  Dim rListTag As String = Hash("<ReceiverList>")
  Dim eRListtag As String = Hash("</ReceiverList>")
  ' userID
  Dim uTag As String = Hash("<UserID>")
  Dim uEtag As String = Hash("</UserID>")
  ' content
  Dim cTag As String = Hash("<Content>")
  Dim cETag As String = Hash("</Content>")
  ' receiver
  Dim rTag As String = Hash("<Receiver>")
  Dim rETag As String = Hash("</Receiver>")
  ' localUpate
  Dim lTag As String = Hash("<LocalUpdate>")
  Dim lETag As String = Hash("</LocalUpdate>")
  ' userprefs
  Dim prefTag As String = Hash("<Preferences>")
  Dim ePrefTag As String = Hash("</Preferences>")
  ' online list
  Dim oLTag As String = Hash("<OnlineList>")
  Dim eOLTag As String = Hash("</OnlineList>")
  ' addEntryList
  Dim aETag As String = Hash("<Add>")
  Dim eAETag As String = Hash("</Add>")
  ' connectID
  Dim conITag As String = Hash("<ConnectID>")
  Dim eConITag As String = Hash("</ConnectID>")
  ' removeEntryList
  Dim remE1Tag As String = Hash("<Remove>")
  Dim eRemE1Tag As String = Hash("</Remove>")
  ' config data
  Dim cfgTag As String = Hash("<Config>")
  Dim eCfgTag As String = Hash("</Config>")
  ' option
  Dim cfgOTag As String = Hash("<Option>")
  Dim eCfgOTag As String = Hash("</Option>")

  Try
   ' A message from the first constructor with a Nothing connection ID has no msgID and renders as
   ' empty text.
   If msgID Is Nothing Then
    Return String.Empty
   End If

   Dim sbAddElem As StringBuilder = New StringBuilder()

   ' construct a message for the given server and port
   sbAddElem.Append(mTag)
   ' The frame start tag and ID start tag are written first. The frame end tag is added only after
   ' a known type's payload, so the Case Else return below never hands out a partial frame.
   sbAddElem.Append(iTag)

   With msgID
    ' Every ID field is written in the order the parser searches for them. Because the parser only
    ' moves forward, a field written out of order would be skipped when read back.
    sbAddElem.Append(n1Tag)
    sbAddElem.Append(Encrypt(.name, String.Empty, homeSite, decryptKey))
    sbAddElem.Append(nE1Tag)
    sbAddElem.Append(n2Tag)
    sbAddElem.Append(Encrypt(.hostName, String.Empty, homeSite, decryptKey))
    sbAddElem.Append(nE2Tag)
    sbAddElem.Append(n3Tag)
    ' IP and, below, connectToIP are converted with ToString, so both must be set. A Nothing
    ' address throws, and the whole call ends in the Catch.
    sbAddElem.Append(Encrypt(.IP.ToString(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(nE3Tag)
    sbAddElem.Append(n4Tag)
    ' Trim is called on linkHost and linkIP, so neither may be Nothing. The trimmed text is what
    ' the receiver sees.
    sbAddElem.Append(Encrypt(.linkHost.Trim(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(nE4Tag)
    sbAddElem.Append(n5Tag)
    sbAddElem.Append(Encrypt(.linkIP.Trim(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(nE5Tag)
    sbAddElem.Append(r1Tag)
    ' The Booleans are written as True or False, the exact text the parser compares against.
    sbAddElem.Append(Encrypt(.runAsServer.ToString(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(rE1Tag)
    sbAddElem.Append(r2Tag)
    sbAddElem.Append(Encrypt(.connectAsClient.ToString(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(rE2tag)
    sbAddElem.Append(r3Tag)
    sbAddElem.Append(Encrypt(.directConnect.ToString(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(rE3Tag)
    sbAddElem.Append(r4Tag)
    sbAddElem.Append(Encrypt(.serverName, String.Empty, homeSite, decryptKey))
    sbAddElem.Append(rE4Tag)
    sbAddElem.Append(r5Tag)
    sbAddElem.Append(Encrypt(.serverHostName, String.Empty, homeSite, decryptKey))
    sbAddElem.Append(rE5Tag)
    sbAddElem.Append(r6Tag)
    sbAddElem.Append(Encrypt(.connectToIP.ToString(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(rE6Tag)
    sbAddElem.Append(r7Tag)
    ' The port and number are written with Integer-style ToString, and the parser reads them back
    ' through IsNumeric and CInt.
    sbAddElem.Append(Encrypt(.connectToPort.ToString(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(rE7Tag)
    sbAddElem.Append(bTag)
    ' msgDateTime is written in the current culture's default format, which the parser reads back
    ' with IsDate and DateTime.Parse.
    sbAddElem.Append(Encrypt(.msgDateTime.ToString(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(eBTag)
    sbAddElem.Append(n6Tag)
    sbAddElem.Append(Encrypt(.number.ToString(), String.Empty, homeSite, decryptKey))
    sbAddElem.Append(nE6Tag)
   End With
   ' done with ID
   sbAddElem.Append(iETag)
   ' Only the payload matching msgType is read. If that payload is Nothing, the first member
   ' access throws and the Catch handles it.
   Select Case msgType
    Case MessageType.LoginRequest
     ' load the LoginRequest data
     sbAddElem.Append(mTypeTag)
     ' The type name written here must equal the matching Case string in the parser, or the
     ' receiver treats the message as Unknown.
     sbAddElem.Append(Encrypt("LoginRequest", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     sbAddElem.Append(mRTag)
     ' The LoginRequest fields are written in the order RegStat, KeyID, LogPass, the order the
     ' parser searches for them.
     sbAddElem.Append(Encrypt(msgLoginRequest.regStat.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eRTag)

     sbAddElem.Append(mKTag)
     ' keyID is trimmed before encrypting, so it must not be Nothing.
     sbAddElem.Append(Encrypt(msgLoginRequest.keyID.Trim(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eKTag)

     sbAddElem.Append(mPTag)
     ' The password is encrypted without trimming, so spaces in it are preserved.
     sbAddElem.Append(Encrypt(msgLoginRequest.pwd, String.Empty, homeSite, decryptKey))
     sbAddElem.Append(ePTag)

     ' done
    Case MessageType.LoginResponse
     ' load the LoginResponse data
     sbAddElem.Append(mTypeTag)
     sbAddElem.Append(Encrypt("LoginResponse", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     sbAddElem.Append(mRTag)
     sbAddElem.Append(Encrypt(msgLoginResponse.regStat.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eRTag)

     sbAddElem.Append(mKTag)
     sbAddElem.Append(Encrypt(msgLoginResponse.keyID.Trim(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eKTag)

     sbAddElem.Append(mRtTag)
     ' ResultType.ToString gives the member name, such as Accept, which the parser maps back to
     ' the same member.
     sbAddElem.Append(Encrypt(msgLoginResponse.result.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eRtTag)

     sbAddElem.Append(nTag)
     ' Calling ToString on the note requires it to be non-Nothing; for a String it returns the
     ' same text.
     sbAddElem.Append(Encrypt(msgLoginResponse.note.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eNTag)
     ' done

    Case MessageType.SendRequest
     ' load the SendRequest data
     sbAddElem.Append(mTypeTag)
     sbAddElem.Append(Encrypt("SendRequest", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     ' add the receiverList
     sbAddElem.Append(rListTag)
     ' A Nothing receiverList still produces an empty ReceiverList pair, which the parser reads as
     ' no receivers.
     If Not msgSendRequest.receiverList Is Nothing Then
      For count As Integer = 0 To msgSendRequest.receiverList.Length - 1
       ' add this receiver
       sbAddElem.Append(uTag)
       ' Each receiver's fields are written in the same order as the ID block. The parser reads
       ' them inside each UserID pair with the same forward-only cursor.
       With msgSendRequest.receiverList(count)
        sbAddElem.Append(n1Tag)
        sbAddElem.Append(Encrypt(.name, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE1Tag)
        sbAddElem.Append(n2Tag)
        sbAddElem.Append(Encrypt(.hostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE2Tag)
        sbAddElem.Append(n3Tag)
        sbAddElem.Append(Encrypt(.IP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE3Tag)
        sbAddElem.Append(n4Tag)
        sbAddElem.Append(Encrypt(.linkHost.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE4Tag)
        sbAddElem.Append(n5Tag)
        sbAddElem.Append(Encrypt(.linkIP.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE5Tag)
        sbAddElem.Append(r1Tag)
        sbAddElem.Append(Encrypt(.runAsServer.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE1Tag)
        sbAddElem.Append(r2Tag)
        sbAddElem.Append(Encrypt(.connectAsClient.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE2tag)
        sbAddElem.Append(r3Tag)
        sbAddElem.Append(Encrypt(.directConnect.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE3Tag)
        sbAddElem.Append(r4Tag)
        sbAddElem.Append(Encrypt(.serverName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE4Tag)
        sbAddElem.Append(r5Tag)
        sbAddElem.Append(Encrypt(.serverHostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE5Tag)
        sbAddElem.Append(r6Tag)
        sbAddElem.Append(Encrypt(.connectToIP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE6Tag)
        sbAddElem.Append(r7Tag)
        sbAddElem.Append(Encrypt(.connectToPort.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE7Tag)
        sbAddElem.Append(bTag)
        sbAddElem.Append(Encrypt(.msgDateTime.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(eBTag)
        sbAddElem.Append(n6Tag)
        sbAddElem.Append(Encrypt(.number.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE6Tag)
       End With
       sbAddElem.Append(uEtag)
      Next count
     End If
     sbAddElem.Append(eRListtag)

     ' add the content
     sbAddElem.Append(cTag)
     ' Content is appended without Encrypt, and the parser reads it back without Decrypt.
     sbAddElem.Append(msgSendRequest.content)
     sbAddElem.Append(cETag)
     ' done

    Case MessageType.SendResponse
     ' load the SendResponse data
     sbAddElem.Append(mTypeTag)
     sbAddElem.Append(Encrypt("SendResponse", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     ' add the receiverList
     sbAddElem.Append(rListTag)
     If Not msgSendResponse.receiverList Is Nothing Then
      For count As Integer = 0 To msgSendResponse.receiverList.Length - 1
       ' add this receiver
       sbAddElem.Append(rTag)
       ' Each Receiver holds its userID fields followed by its own Result and Note. The parser
       ' expects exactly this order within every Receiver pair.
       With msgSendResponse.receiverList(count)
        sbAddElem.Append(n1Tag)
        sbAddElem.Append(Encrypt(.userID.name, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE1Tag)
        sbAddElem.Append(n2Tag)
        sbAddElem.Append(Encrypt(.userID.hostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE2Tag)
        sbAddElem.Append(n3Tag)
        sbAddElem.Append(Encrypt(.userID.IP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE3Tag)
        sbAddElem.Append(n4Tag)
        sbAddElem.Append(Encrypt(.userID.linkHost.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE4Tag)
        sbAddElem.Append(n5Tag)
        sbAddElem.Append(Encrypt(.userID.linkIP.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE5Tag)
        sbAddElem.Append(r1Tag)
        sbAddElem.Append(Encrypt(.userID.runAsServer.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE1Tag)
        sbAddElem.Append(r2Tag)
        sbAddElem.Append(Encrypt(.userID.connectAsClient.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE2tag)
        sbAddElem.Append(r3Tag)
        sbAddElem.Append(Encrypt(.userID.directConnect.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE3Tag)
        sbAddElem.Append(r4Tag)
        sbAddElem.Append(Encrypt(.userID.serverName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE4Tag)
        sbAddElem.Append(r5Tag)
        sbAddElem.Append(Encrypt(.userID.serverHostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE5Tag)
        sbAddElem.Append(r6Tag)
        sbAddElem.Append(Encrypt(.userID.connectToIP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE6Tag)
        sbAddElem.Append(r7Tag)
        sbAddElem.Append(Encrypt(.userID.connectToPort.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE7Tag)
        sbAddElem.Append(bTag)
        sbAddElem.Append(Encrypt(.userID.msgDateTime.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(eBTag)
        sbAddElem.Append(n6Tag)
        sbAddElem.Append(Encrypt(.userID.number.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE6Tag)
        sbAddElem.Append(mRtTag)
        ' The per-receiver result is written by name. Invalid is written like any other member,
        ' but the SendResponse parser maps it to Unknown.
        sbAddElem.Append(Encrypt(.result.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(eRtTag)
        sbAddElem.Append(nTag)
        sbAddElem.Append(Encrypt(.note.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(eNTag)
       End With
       sbAddElem.Append(rETag)
      Next count
     End If
     sbAddElem.Append(eRListtag)
     ' done

    Case MessageType.OnlineListRequest
     ' load the OnlineListRequest data
     sbAddElem.Append(mTypeTag)
     sbAddElem.Append(Encrypt("OnlineListRequest", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     sbAddElem.Append(lTag)
     ' localUpdate is written as True or False, the exact text the parser compares with.
     sbAddElem.Append(Encrypt(msgOnlineListRequest.localUpdate.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(lETag)

     ' add the user's preferences
     sbAddElem.Append(prefTag)
     ' Preferences are written as an empty pair, so userPrefs content is never sent. The parser
     ' only checks that the pair exists.
     sbAddElem.Append(ePrefTag)
     ' done

    Case MessageType.OnlineListResponse
     ' load the OnlineListResponse data
     sbAddElem.Append(mTypeTag)
     sbAddElem.Append(Encrypt("OnlineListResponse", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     sbAddElem.Append(lTag)
     sbAddElem.Append(Encrypt(msgOnlineListResponse.localUpdate.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(lETag)

     ' add the online list
     sbAddElem.Append(oLTag)
     ' A Nothing onlineList produces an empty OnlineList pair, and the parser then leaves
     ' onlineList as Nothing.
     If Not msgOnlineListResponse.onlineList Is Nothing Then
      For count As Integer = 0 To msgOnlineListResponse.onlineList.Length - 1
       ' add this user
       sbAddElem.Append(uTag)
       With msgOnlineListResponse.onlineList(count)
        sbAddElem.Append(n1Tag)
        sbAddElem.Append(Encrypt(.name, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE1Tag)
        sbAddElem.Append(n2Tag)
        sbAddElem.Append(Encrypt(.hostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE2Tag)
        sbAddElem.Append(n3Tag)
        sbAddElem.Append(Encrypt(.IP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE3Tag)
        sbAddElem.Append(n4Tag)
        sbAddElem.Append(Encrypt(.linkHost.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE4Tag)
        sbAddElem.Append(n5Tag)
        sbAddElem.Append(Encrypt(.linkIP.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE5Tag)
        sbAddElem.Append(r1Tag)
        sbAddElem.Append(Encrypt(.runAsServer.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE1Tag)
        sbAddElem.Append(r2Tag)
        sbAddElem.Append(Encrypt(.connectAsClient.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE2tag)
        sbAddElem.Append(r3Tag)
        sbAddElem.Append(Encrypt(.directConnect.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE3Tag)
        sbAddElem.Append(r4Tag)
        sbAddElem.Append(Encrypt(.serverName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE4Tag)
        sbAddElem.Append(r5Tag)
        sbAddElem.Append(Encrypt(.serverHostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE5Tag)
        sbAddElem.Append(r6Tag)
        sbAddElem.Append(Encrypt(.connectToIP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE6Tag)
        sbAddElem.Append(r7Tag)
        sbAddElem.Append(Encrypt(.connectToPort.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE7Tag)
        sbAddElem.Append(bTag)
        sbAddElem.Append(Encrypt(.msgDateTime.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(eBTag)
        sbAddElem.Append(n6Tag)
        sbAddElem.Append(Encrypt(.number.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE6Tag)
       End With
       sbAddElem.Append(uEtag)
      Next count
     End If
     sbAddElem.Append(eOLTag)
     ' done

    Case MessageType.ListUpdateRequest
     ' load the ListUpdateRequest data
     sbAddElem.Append(mTypeTag)
     sbAddElem.Append(Encrypt("ListUpdateRequest", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     ' add the new user
     sbAddElem.Append(aETag)
     ' The Add list is written before the Remove list because the parser searches for Remove only
     ' after passing Add. Each entry is wrapped in a ConnectID pair.
     If Not msgListUpdateRequest.addEntryList Is Nothing Then
      For count As Integer = 0 To msgListUpdateRequest.addEntryList.Length - 1
       sbAddElem.Append(conITag)
       With msgListUpdateRequest.addEntryList(count)
        sbAddElem.Append(n1Tag)
        sbAddElem.Append(Encrypt(.name, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE1Tag)
        sbAddElem.Append(n2Tag)
        sbAddElem.Append(Encrypt(.hostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE2Tag)
        sbAddElem.Append(n3Tag)
        sbAddElem.Append(Encrypt(.IP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE3Tag)
        sbAddElem.Append(n4Tag)
        sbAddElem.Append(Encrypt(.linkHost.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE4Tag)
        sbAddElem.Append(n5Tag)
        sbAddElem.Append(Encrypt(.linkIP.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE5Tag)
        sbAddElem.Append(r1Tag)
        sbAddElem.Append(Encrypt(.runAsServer.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE1Tag)
        sbAddElem.Append(r2Tag)
        sbAddElem.Append(Encrypt(.connectAsClient.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE2tag)
        sbAddElem.Append(r3Tag)
        sbAddElem.Append(Encrypt(.directConnect.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE3Tag)
        sbAddElem.Append(r4Tag)
        sbAddElem.Append(Encrypt(.serverName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE4Tag)
        sbAddElem.Append(r5Tag)
        sbAddElem.Append(Encrypt(.serverHostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE5Tag)
        sbAddElem.Append(r6Tag)
        sbAddElem.Append(Encrypt(.connectToIP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE6Tag)
        sbAddElem.Append(r7Tag)
        sbAddElem.Append(Encrypt(.connectToPort.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE7Tag)
        sbAddElem.Append(bTag)
        sbAddElem.Append(Encrypt(.msgDateTime.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(eBTag)
        sbAddElem.Append(n6Tag)
        sbAddElem.Append(Encrypt(.number.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE6Tag)
       End With
       sbAddElem.Append(eConITag)
      Next count
     End If
     sbAddElem.Append(eAETag)

     ' add any removed users
     sbAddElem.Append(remE1Tag)
     ' The Remove list uses the same ConnectID layout as the Add list, and an empty Remove pair is
     ' written even when removeEntryList is Nothing.
     If Not msgListUpdateRequest.removeEntryList Is Nothing Then
      For count As Integer = 0 To msgListUpdateRequest.removeEntryList.Length - 1
       ' add this user
       sbAddElem.Append(conITag)
       With msgListUpdateRequest.removeEntryList(count)
        sbAddElem.Append(n1Tag)
        sbAddElem.Append(Encrypt(.name, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE1Tag)
        sbAddElem.Append(n2Tag)
        sbAddElem.Append(Encrypt(.hostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE2Tag)
        sbAddElem.Append(n3Tag)
        sbAddElem.Append(Encrypt(.IP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE3Tag)
        sbAddElem.Append(n4Tag)
        sbAddElem.Append(Encrypt(.linkHost.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE4Tag)
        sbAddElem.Append(n5Tag)
        sbAddElem.Append(Encrypt(.linkIP.Trim(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE5Tag)
        sbAddElem.Append(r1Tag)
        sbAddElem.Append(Encrypt(.runAsServer.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE1Tag)
        sbAddElem.Append(r2Tag)
        sbAddElem.Append(Encrypt(.connectAsClient.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE2tag)
        sbAddElem.Append(r3Tag)
        sbAddElem.Append(Encrypt(.directConnect.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE3Tag)
        sbAddElem.Append(r4Tag)
        sbAddElem.Append(Encrypt(.serverName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE4Tag)
        sbAddElem.Append(r5Tag)
        sbAddElem.Append(Encrypt(.serverHostName, String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE5Tag)
        sbAddElem.Append(r6Tag)
        sbAddElem.Append(Encrypt(.connectToIP.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE6Tag)
        sbAddElem.Append(r7Tag)
        sbAddElem.Append(Encrypt(.connectToPort.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(rE7Tag)
        sbAddElem.Append(bTag)
        sbAddElem.Append(Encrypt(.msgDateTime.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(eBTag)
        sbAddElem.Append(n6Tag)
        sbAddElem.Append(Encrypt(.number.ToString(), String.Empty, homeSite, decryptKey))
        sbAddElem.Append(nE6Tag)
       End With
       sbAddElem.Append(eConITag)
      Next count
     End If
     sbAddElem.Append(eRemE1Tag)
     ' done

    Case MessageType.ListUpdateResponse
     ' load the ListUpdateResponse data
     sbAddElem.Append(mTypeTag)
     sbAddElem.Append(Encrypt("ListUpdateResponse", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     ' The result is written by member name, then the note, matching the order the parser reads
     ' them in.
     sbAddElem.Append(mRtTag)
     sbAddElem.Append(Encrypt(msgListUpdateResponse.result.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eRtTag)

     sbAddElem.Append(nTag)
     sbAddElem.Append(Encrypt(msgListUpdateResponse.note.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eNTag)
     ' done

    Case MessageType.ConfigUpdateRequest
     ' load the ConfigUpdateRequest data
     sbAddElem.Append(mTypeTag)
     sbAddElem.Append(Encrypt("ConfigUpdateRequest", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     ' add the config data
     sbAddElem.Append(cfgTag)
     ' Config options are written in array order, each encrypted separately. The parser rebuilds
     ' the array in that same order, empty options included.
     If Not msgConfigUpdateRequest.config Is Nothing Then
      For count As Integer = 0 To msgConfigUpdateRequest.config.Length - 1
       ' add this config option
       sbAddElem.Append(cfgOTag)
       sbAddElem.Append(Encrypt(msgConfigUpdateRequest.config(count), String.Empty, homeSite, decryptKey))
       sbAddElem.Append(eCfgOTag)
      Next count
     End If
     sbAddElem.Append(eCfgTag)

    Case MessageType.ConfigUpdateResponse
     ' load the ConfigUpdateResponse data
     sbAddElem.Append(mTypeTag)
     sbAddElem.Append(Encrypt("ConfigUpdateResponse", String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eMTypeTag)

     sbAddElem.Append(mRtTag)
     ' As for ListUpdateResponse, the result is written by name and the note follows.
     sbAddElem.Append(Encrypt(msgConfigUpdateResponse.result.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eRtTag)

     sbAddElem.Append(nTag)
     sbAddElem.Append(Encrypt(msgConfigUpdateResponse.note.ToString(), String.Empty, homeSite, decryptKey))
     sbAddElem.Append(eNTag)
     ' done

    Case Else
     ' unknown message: cannot render a string
     Return String.Empty
   End Select ' msgType on specific message code

   ' The frame end tag closes the message. The parser requires it after the start tag, or it
   ' parses nothing at all.
   sbAddElem.Append(mETag)
   ' return the complete message string
   Return sbAddElem.ToString()
  Catch e As Exception
   ' On any exception the Function ends without a Return, so the caller gets Nothing rather than
   ' empty text. The message box appears only when errMsgOn is set.
   If errMsgOn Then
    MessageBox.Show(Decrypt("kbBxDE\ugEFeGF\b<\D=apdJ_WIDnFhDcglGzluygPd`Y?V[IcnDXhyAojdv^xhpF]W[", String.Empty, String.Empty, errKey) & e.Message)
   End If
  End Try
 End Function ' get message string

End Class ' InstantMessage
