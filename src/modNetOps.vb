' Decides whether an outgoing connection may be made, validates typed server and IP address
' fields, steps through the local host's addresses, marks message senders in the window lists, and
' tests dotted IP text against ranges and wildcard patterns, for a program that runs either as a
' server or as a client depending on serverMode. None of the methods keeps fields of its own; they
' work on shared program state. OkToConnect reads the connection arrays and fills remoteServer and
' remotePort, while SenderInChatList reads and edits the list views of winServer or winClient. The
' parsing methods split dotted text into four pieces of at most three characters each and stop at
' the first piece they cannot find, so partial input gives empty pieces rather than errors. Each
' method catches its own exceptions and shows a message only when errMsgOn is set, and the
' functions then give False.
Option Strict On

Imports System.Text
Imports System.Net
Imports System.Net.Sockets


''' <summary>
''' The module holds only methods. Every flag, list and window it touches, such as busy, serverMode,
''' errMsgOn, remoteServer and winServer, is shared program state read or written in place.
''' </summary>
Module modNetOps
    
    '####################################################################
    '#  Determine if ok connect to another Client or Server             #
    '#  Return true if ok to connect, false otherwise.                  #
    '####################################################################
    Friend Function OkToConnect() As Boolean
        ' Picks remoteServerList(remoteServerIndex) as the target, copies it into remoteServer,
        ' and refuses it when it is this machine or is already reachable through an existing link,
        ' client or server connection. The method only answers the question and opens no socket
        ' itself; the caller acts on the result using remoteServer and remotePort.
        Try
            Dim i As Int32
            Dim sCMIP As String
            Dim sClientIP As String
            Dim sSIP As String
            Dim sCIP As String
            Dim sCLIP As String
            Dim bBullet As Boolean
            
            ' busy guards against a second check starting while one is running: a call made during
            ' another gets False at once. Every exit after busy is set to True, including the
            ' Catch, clears it again, so a refusal never leaves the flag stuck.
            If busy Then Return False
            
            ' remotePort is cleared on every call that gets past the busy check. Only the
            ' server-mode path sets it again, so in client mode it is 0 even when True is
            ' returned.
            remotePort = 0
            
            ' With no list, or with an index outside 0 to Length - 1, remoteServer is set to
            ' Nothing so the caller never sees an old target. busy has not been set yet on these
            ' paths, so it needs no reset.
            If remoteServerList Is Nothing Then
                remoteServer = Nothing
                Return False
            End If
            
            If remoteServerIndex < 0 OrElse remoteServerIndex >= remoteServerList.Length Then
                remoteServer = Nothing
                Return False
            End If
            
            busy = True
            
            ' A new ServerID is filled from the selected entry's name, login name, password, host
            ' name, IP and port. Every comparison below uses this copy, and it stays in
            ' remoteServer whether the result is True or False.
            remoteServer = New ServerID
            
            With remoteServerList(remoteServerIndex)
                remoteServer.name = .name
                remoteServer.loginName = .loginName
                remoteServer.pass = .pass
                remoteServer.hostName = .hostName
                remoteServer.IP = .IP
                remoteServer.port = .port
            End With
            
            ' Both addresses become text and are compared with String.Equals, which compares the
            ' characters exactly. If localAddress or remoteServer.IP is Nothing, ToString throws,
            ' the Catch runs, and the result is False with busy cleared.
            sCMIP = String.Intern(localAddress.ToString)
            sClientIP = String.Intern(remoteServer.IP.ToString)
            
            ' Server mode: the target's own port becomes remotePort. The target is then refused if
            ' it is this machine's address, or if it equals any of three address fields of a link
            ' server, of a client connection running as a server, or of a server connection.
            If serverMode Then
                remotePort = remoteServer.port
                
                ' A server never links to its own address, whatever the port, unlike the client
                ' rule further down, which also looks at the port.
                If String.Equals(sClientIP, sCMIP) Then
                    busy = False
                    Return False
                End If
                
                'Link Servers
                '-------------
                If Not linkServerList Is Nothing Then
                    For i = 0 To linkServerList.Length - 1
                        If Not linkServerList(i) Is Nothing Then
                            With linkServerList(i)
                                sSIP = String.Intern(.IP.ToString)
                                sCIP = String.Intern(.linkIP)
                                sCLIP = String.Intern(.connectToIP.ToString)
                            End With
                            
                            If String.Equals(sClientIP, sSIP) OrElse _
                               String.Equals(sClientIP, sCIP) OrElse _
                               String.Equals(sClientIP, sCLIP) Then
                                busy = False
                                Return False
                            End If
                        End If
                    Next
                End If
                
                'Client Connections
                '-------------------
                If Not clientConnection Is Nothing Then
                    ' Only client connections whose connectID has runAsServer set are compared.
                    ' Client connections without that flag never block an outgoing connection,
                    ' even when they come from the same address as the target.
                    For i = 0 To clientConnection.Length - 1
                        If Not clientConnection(i) Is Nothing Then
                            If clientConnection(i).connectID IsNot Nothing AndAlso _
                               clientConnection(i).connectID.runAsServer Then
                                With clientConnection(i).connectID
                                    sSIP = String.Intern(.IP.ToString)
                                    sCIP = String.Intern(.linkIP)
                                    sCLIP = String.Intern(.connectToIP.ToString)
                                End With
                                
                                If String.Equals(sClientIP, sSIP) OrElse _
                                   String.Equals(sClientIP, sCIP) OrElse _
                                   String.Equals(sClientIP, sCLIP) Then
                                    busy = False
                                    Return False
                                End If
                            End If
                        End If
                    Next
                End If
                
                'Server Connections
                '-------------------
                If Not serverConnection Is Nothing Then
                    ' Every server connection that has a connectID is compared, with no
                    ' runAsServer filter, using the same three address fields as the link servers.
                    For i = 0 To serverConnection.Length - 1
                        If Not serverConnection(i) Is Nothing Then
                            If serverConnection(i).connectID IsNot Nothing Then
                                With serverConnection(i).connectID
                                    sSIP = String.Intern(.IP.ToString)
                                    sCIP = String.Intern(.linkIP)
                                    sCLIP = String.Intern(.connectToIP.ToString)
                                End With
                                
                                If String.Equals(sClientIP, sSIP) OrElse _
                                   String.Equals(sClientIP, sCIP) OrElse _
                                   String.Equals(sClientIP, sCLIP) Then
                                    busy = False
                                    Return False
                                End If
                            End If
                        End If
                    Next
                End If
                
            Else
                ' Client mode: bBullet becomes True as soon as any server connection slot holds a
                ' connectID. Any existing server connection, whatever its address, therefore makes
                ' the result False, so a client holds at most one such connection through this
                ' check.
                bBullet = False
                
                'Server Connections
                '-------------------
                If Not serverConnection Is Nothing Then
                    For i = 0 To serverConnection.Length - 1
                        If Not serverConnection(i) Is Nothing Then
                            If serverConnection(i).connectID IsNot Nothing Then
                                bBullet = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                
                If (String.Equals(sClientIP, sCMIP) AndAlso remoteServer.port = chatPort) OrElse _
                    bBullet Then
                    busy = False
                    Return (False)
                End If
                
            End If
            
            ' Reached only when no rule refused the target. busy is cleared before returning so
            ' the next call can proceed.
            busy = False
            Return (True)
            
        Catch ex As Exception
            ' The message is the text that modRegOps.Decrypt returns for the stored constant,
            ' followed by ex.Message. It is shown only when errMsgOn is set, and either way busy
            ' is cleared and False returned.
            If errMsgOn Then
                Dim sDecryptRef As String
                Dim sMsg As String
                sMsg = "[KgPYqSsosIre=Mi?wsXDXizO[KR;eIe^IF?diQnnVf>rAwpQIvqXIsQle]fS]g["
                MessageBox.Show(modRegOps.Decrypt(sMsg, String.Empty, String.Empty, sDecryptRef) & ex.Message)
            End If
            busy = False
            Return (False)
        End Try
    End Function
    
    '####################################################################
    '#  Determine if valid Server entry.                                #
    '#  Return true if valid, false otherwise.                          #
    '####################################################################
    Friend Function ValidServerEntry(ByVal sServer As String, _
                                     ByVal sIP1 As String, _
                                     ByVal sIP2 As String, _
                                     ByVal sIP3 As String, _
                                     ByVal sIP4 As String, _
                                     ByVal sPort As String, _
                                     ByRef sErrorMsg As String) As Boolean
        ' Checks a server entry made of a name, four address octets and a port. Instead of
        ' stopping at the first problem, it keeps going and collects one message per problem in
        ' sBuffer, and bError records that at least one was found. The caller gets False with the
        ' collected text in sErrorMsg, or True with sErrorMsg cleared.
        Try
            Dim bError As Boolean = False
            Dim sBuffer As StringBuilder
            Dim i1, i2, i3, i4 As Int32
            Dim sText As String
            Dim sDecryptRef As String
            
            Dim bInValid As Boolean
            
            sBuffer = New StringBuilder
            
            ' A name made only of spaces counts as empty. As the first check, its message is
            ' appended without anything before it, and bError is set so that later messages are
            ' handled by the rule below.
            If sServer.Trim.Length = 0 Then
                sText = "OJqZDOe[iq?YZzXeoB;DUSPtebRnWd]MGtyYYNP[]"
                sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                bError = True
            End If
            
            ' If any octet box is blank, no octet is parsed at all, and the numeric and range
            ' tests below are skipped for this entry.
            If sIP1.Trim.Length = 0 OrElse sIP2.Trim.Length = 0 OrElse _
               sIP3.Trim.Length = 0 OrElse sIP4.Trim.Length = 0 Then
                ' The rule used from here on: when bError is already True, the text from one fixed
                ' constant, the same in every branch, is appended before the new message;
                ' otherwise only bError is set. That text therefore only ever sits between two
                ' messages, never at the start of the result.
                If bError Then
                    sText = "GvkWjcs^UFW@CjWIaiH[]"
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                Else
                    bError = True
                End If
                
                ' Some boxes filled and some blank gives one message; all four blank gives
                ' another. Example: 192, 168, blank, 5 takes the first branch, and four blanks
                ' take the second.
                If sIP1.Trim.Length > 0 OrElse sIP2.Trim.Length > 0 OrElse _
                   sIP3.Trim.Length > 0 OrElse sIP4.Trim.Length > 0 Then
                    sText = "kzfmDVtoHLJlEI;mcKZPCmLIJuiycJuP_]g["
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                Else
                    sText = "s`My[RLoxR>qQ<MU?]>lx^_UJDY[]"
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                End If
                
            Else
                ' IsNumeric on the trimmed text accepts more than whole numbers, for example 12.5
                ' or -3, so the range test below is still needed after it.
                If Not IsNumeric(sIP1.Trim) OrElse _
                   Not IsNumeric(sIP2.Trim) OrElse _
                   Not IsNumeric(sIP3.Trim) OrElse Not IsNumeric(sIP4.Trim) Then
                    If bError Then
                        sText = "GvkWjcs^UFW@CjWIaiH[]"
                        sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                    Else
                        bError = True
                    End If
                    
                    sText = "k=D_oOjZdPTohWbYbakwRH<JGETXU]i["
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                    
                Else
                    ' Each octet must lie in 0 to 255 before conversion. CInt then rounds
                    ' fractions to the nearest whole number, taking the even one on a tie: 10.6
                    ' becomes 11 and 12.5 becomes 12. Text such as -1, 256 or 255.4 fails here and
                    ' gets the invalid-address message.
                    If Val(sIP1.Trim) >= 0 AndAlso Val(sIP1.Trim) <= 255 AndAlso _
                       Val(sIP2.Trim) >= 0 AndAlso Val(sIP2.Trim) <= 255 AndAlso _
                       Val(sIP3.Trim) >= 0 AndAlso Val(sIP3.Trim) <= 255 AndAlso _
                       Val(sIP4.Trim) >= 0 AndAlso Val(sIP4.Trim) <= 255 Then
                        
                        i1 = CInt(Val(sIP1.Trim))
                        i2 = CInt(Val(sIP2.Trim))
                        i3 = CInt(Val(sIP3.Trim))
                        i4 = CInt(Val(sIP4.Trim))
                        
                        bInValid = False
                        ' A last octet of 0 or 255 is refused whatever the first octet is, and the
                        ' Select below keeps that rule by letting only 1 to 254 through in every
                        ' branch.
                        If i4 = 0 OrElse i4 = 255 Then
                            bInValid = True
                        End If
                        
                        If (Not bInValid) AndAlso ((i1 + i2 + i3 + i4) > 0) Then
                            Select Case i1
                                Case 1 To 125
                                    Select Case i2
                                        Case 0 To 255
                                            Select Case i3
                                                Case 0 To 255
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case 126
                                    Select Case i2
                                        Case 0
                                            Select Case i3
                                                Case 0
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case 128 To 190
                                    Select Case i2
                                        Case 0 To 255
                                            Select Case i3
                                                Case 0 To 255
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case 191
                                    Select Case i2
                                        Case 0 To 255
                                            Select Case i3
                                                Case 0
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case 192 To 223
                                    Select Case i2
                                        Case 0 To 255
                                            Select Case i3
                                                Case 0 To 255
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case Else
                                    bInValid = True
                            End Select
                            
                        Else
                            bInValid = True
                        End If
                        
                        ' A failed table or last-octet test adds the same invalid-address message
                        ' as non-numeric or out-of-range octets, using the same rule for the text
                        ' between messages.
                        If bInValid Then
                            If bError Then
                                sText = "GvkWjcs^UFW@CjWIaiH[]"
                                sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                            Else
                                bError = True
                            End If
                            sText = "k=D_oOjZdPTohWbYbakwRH<JGETXU]i["
                            sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                        End If
                    Else
                        If bError Then
                            sText = "GvkWjcs^UFW@CjWIaiH[]"
                            sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                        Else
                            bError = True
                        End If
                        
                        sText = "k=D_oOjZdPTohWbYbakwRH<JGETXU]i["
                        sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                    End If
                End If
            End If
            
            ' Port rules: blank text gets its own message; otherwise the text must be numeric,
            ' above 1023 and at most 65535, and different from extraPort. All three failures share
            ' a single message. Examples: 1023 and 70000 fail, 1024 and 65535 pass.
            If sPort.Trim.Length = 0 Then
                If bError Then
                    sText = "GvkWjcs^UFW@CjWIaiH[]"
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                Else
                    bError = True
                End If
                
                sText = "wNbQtsRp;qwfg\[T?xFvEzTkpzi>Xagb_bb[]"
                sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                
            Else
                If IsNumeric(sPort.Trim) Then
                    If Val(sPort.Trim) > 1023 AndAlso _
                       Val(sPort.Trim) <= 65535 Then
                        
                        ' The comparison goes through Val, so it is numeric: if extraPort were
                        ' 5000, both 5000 and 5000.0 would be refused here even though they lie in
                        ' the allowed range.
                        If Val(sPort.Trim) = extraPort Then
                            If bError Then
                                sText = "GvkWjcs^UFW@CjWIaiH[]"
                                sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                            Else
                                bError = True
                            End If
                            
                            sText = "QmsBNzIiQQWQxAevtjC>tgLo^LYWYNM]b["
                            sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                        End If
                        
                    Else
                        If bError Then
                            sText = "GvkWjcs^UFW@CjWIaiH[]"
                            sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                        Else
                            bError = True
                        End If
                        
                        sText = "QmsBNzIiQQWQxAevtjC>tgLo^LYWYNM]b["
                        sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                    End If
                    
                Else
                    If bError Then
                        sText = "GvkWjcs^UFW@CjWIaiH[]"
                        sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                    Else
                        bError = True
                    End If
                    
                    sText = "QmsBNzIiQQWQxAevtjC>tgLo^LYWYNM]b["
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                End If
            End If
            
            ' After all checks, a closing piece from another constant is appended once at the end
            ' of the collected messages, and the whole text is handed back through sErrorMsg.
            If bError Then
                sText = "KM>e]rNj>ihECumYA]c["
                sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                
                sErrorMsg = sBuffer.ToString
                Return False
            End If
            
            ' On success sErrorMsg is cleared explicitly, so a variable holding the text from an
            ' earlier failed call comes back empty.
            sErrorMsg = String.Empty
            Return True
            
        Catch ex As Exception
            ' After an exception the function leaves the Try block without a Return, so it gives
            ' the Boolean default, False, while sErrorMsg keeps the value the caller passed in.
            If errMsgOn Then
                Dim sDecryptRef As String
                Dim sMsg As String
                sMsg = "fZgLZcIxZsh\iArK]zwbXBbPNHJF;Dg`\bU[uT?hGqHlA>>]vGffJNH;RHcyI^OtYbk]X["
                MessageBox.Show(modRegOps.Decrypt(sMsg, String.Empty, String.Empty, sDecryptRef) & _
                                    ex.Message)
            End If
            
        End Try
    End Function
    
    '####################################################################
    '#  Determine if valid IP Address entry.                            #
    '#  Return true if valid, false otherwise.                          #
    '####################################################################
    Friend Function ValidIPAddress(ByVal sIP1 As String, _
                                   ByVal sIP2 As String, _
                                   ByVal sIP3 As String, _
                                   ByVal sIP4 As String, _
                                   ByVal checkLocalIP As Boolean, _
                                   ByRef sErrorMsg As String) As Boolean
        ' Applies the same octet rules as ValidServerEntry, without the name and port checks, and
        ' can also require the address to belong to this machine. At most one octet message is
        ' ever produced, because the three octet branches exclude each other.
        Try
            Dim bError As Boolean = False
            Dim sBuffer As StringBuilder
            Dim sIP As String
            Dim i1, i2, i3, i4, i5 As Int32
            Dim iCount As Int32
            Dim bInValid As Boolean
            Dim ipAddr As IPAddress
            Dim ipLocal As IPAddress
            Dim sText As String
            Dim sDecryptRef As String
            
            ' Cleared at the start, so every later path, including the exception path, returns
            ' either the collected text or an empty string.
            sErrorMsg = String.Empty
            
            sBuffer = New StringBuilder
            
            If sIP1.Trim.Length = 0 OrElse sIP2.Trim.Length = 0 OrElse _
               sIP3.Trim.Length = 0 OrElse sIP4.Trim.Length = 0 Then
                ' bError is always False at this point, so this branch and the similar ones below
                ' only set it, and the text placed between messages never appears in this method's
                ' result.
                If bError Then
                    sText = "GvkWjcs^UFW@CjWIaiH[]"
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                Else
                    bError = True
                End If
                
                If sIP1.Trim.Length > 0 OrElse sIP2.Trim.Length > 0 OrElse _
                   sIP3.Trim.Length > 0 OrElse sIP4.Trim.Length > 0 Then
                    sText = "kzfmDVtoHLJlEI;mcKZPCmLIJuiycJuP_]g["
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                Else
                    sText = "s`My[RLoxR>qQ<MU?]>lx^_UJDY[]"
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                End If
                
            Else
                ' Same numeric test as in ValidServerEntry: any octet that IsNumeric refuses, such
                ' as a letter or 1.2.3, gives the invalid-address message and skips the range
                ' test.
                If Not IsNumeric(sIP1.Trim) OrElse _
                   Not IsNumeric(sIP2.Trim) OrElse _
                   Not IsNumeric(sIP3.Trim) OrElse Not IsNumeric(sIP4.Trim) Then
                    If bError Then
                        sText = "GvkWjcs^UFW@CjWIaiH[]"
                        sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                    Else
                        bError = True
                    End If
                    
                    sText = "k=D_oOjZdPTohWbYbakwRH<JGETXU]i["
                    sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                    
                Else
                    ' Fractional octets pass this range test and are rounded by CInt, so 10.4, 0,
                    ' 0, 5 is checked as 10.0.0.5.
                    If Val(sIP1.Trim) >= 0 AndAlso Val(sIP1.Trim) <= 255 AndAlso _
                       Val(sIP2.Trim) >= 0 AndAlso Val(sIP2.Trim) <= 255 AndAlso _
                       Val(sIP3.Trim) >= 0 AndAlso Val(sIP3.Trim) <= 255 AndAlso _
                       Val(sIP4.Trim) >= 0 AndAlso Val(sIP4.Trim) <= 255 Then
                        
                        i1 = CInt(Val(sIP1.Trim))
                        i2 = CInt(Val(sIP2.Trim))
                        i3 = CInt(Val(sIP3.Trim))
                        i4 = CInt(Val(sIP4.Trim))
                        
                        bInValid = False
                        If i4 = 0 OrElse i4 = 255 Then
                            bInValid = True
                        End If
                        
                        If (Not bInValid) AndAlso ((i1 + i2 + i3 + i4) > 0) Then
                            Select Case i1
                                Case 1 To 125
                                    Select Case i2
                                        Case 0 To 255
                                            Select Case i3
                                                Case 0 To 255
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case 126
                                    Select Case i2
                                        Case 0
                                            Select Case i3
                                                Case 0
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case 128 To 190
                                    Select Case i2
                                        Case 0 To 255
                                            Select Case i3
                                                Case 0 To 255
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case 191
                                    Select Case i2
                                        Case 0 To 255
                                            Select Case i3
                                                Case 0
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case 192 To 223
                                    Select Case i2
                                        Case 0 To 255
                                            Select Case i3
                                                Case 0 To 255
                                                    Select Case i4
                                                        Case 1 To 254
                                                        Case Else
                                                            bInValid = True
                                                    End Select
                                                Case Else
                                                    bInValid = True
                                            End Select
                                        Case Else
                                            bInValid = True
                                    End Select
                                Case Else
                                    bInValid = True
                            End Select
                            
                        Else
                            bInValid = True
                        End If
                        
                        ' No check for text between messages is made here; bError can only be
                        ' False on this path, so setting it and adding the message is enough.
                        If bInValid Then
                            bError = True
                            sText = "k=D_oOjZdPTohWbYbakwRH<JGETXU]i["
                            sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                        End If
                    Else
                        If bError Then
                            sText = "GvkWjcs^UFW@CjWIaiH[]"
                            sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                        Else
                            bError = True
                        End If
                        
                        sText = "k=D_oOjZdPTohWbYbakwRH<JGETXU]i["
                        sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                    End If
                End If
            End If
            
            ' The local-machine test runs only when the octets passed every rule and the caller
            ' asked for it through checkLocalIP.
            If Not bError Then
                If checkLocalIP Then
                    ' An exception inside this inner block, such as hostName failing to resolve,
                    ' is caught by its empty Catch. bError then stays False, so the entry is
                    ' accepted without the local test.
                    Try
                        i5 = -1
                        sIP = i1.ToString & "." & i2.ToString & "." & i3.ToString & "." & i4.ToString
                        ipAddr = IPAddress.Parse(sIP)
                        
                        ' hostName here is shared state, not a parameter. The host is resolved
                        ' again for each index, and the walk ends with Exit Try at the first
                        ' address equal to ipAddr, which skips the not-local message. With no
                        ' match, the message is added and bError set.
                        iCount = Dns.Resolve(hostName).AddressList.Length
                        While i5 < iCount - 1
                            i5 += 1
                            ipLocal = Dns.Resolve(hostName).AddressList(i5)
                            If ipAddr.Equals(ipLocal) Then
                                Exit Try
                            End If
                        End While
                        
                        sText = "GR>aHo@JNPe`TaNUZZpfp=BhybwB]KZ;Da[IXja[]"
                        sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                        bError = True
                        
                    Catch ex As Exception
                    End Try
                End If
            End If
            
            ' Whatever failed, the same closing piece used by ValidServerEntry ends the text
            ' before it goes back through sErrorMsg.
            If bError Then
                sText = "KM>e]rNj>ihECumYA]c["
                sBuffer.Append(modRegOps.Decrypt(sText, String.Empty, String.Empty, sDecryptRef))
                
                sErrorMsg = sBuffer.ToString
                Return False
            End If
            
            sErrorMsg = String.Empty
            Return True
            
        Catch ex As Exception
            ' After an exception the result is the Boolean default, False, and sErrorMsg is still
            ' the empty string set at the start of the method.
            If errMsgOn Then
                Dim sDecryptRef As String
                Dim sMsg As String
                sMsg = ";ncbYQ@`Qu`zVpZFMFYytJuLEJ?=<G?JBu`<ut@fMlBBLttS`hymZvvDDWJebUrl;][["
                MessageBox.Show(modRegOps.Decrypt(sMsg, String.Empty, String.Empty, sDecryptRef) & _
                                    ex.Message)
            End If
            
        End Try
    End Function
    
    '####################################################################
    '#  Get the next local computer IP address from the IP list.        #
    '#  Return true if exists, false otherwise.                         #
    '####################################################################
    Friend Function GetLocalIP(ByRef iListIndex As Integer, _
                               ByRef sHostName As String, _
                               ByRef localIP As IPAddress) As Boolean
        ' Steps through the addresses that sHostName resolves to and returns the next one that
        ' differs from localIP. iListIndex is the caller's position in that list. On success,
        ' iListIndex, localIP and sHostName are all replaced, and sHostName becomes the
        ' reverse-lookup name of the chosen address, which the next call then resolves.
        Try
            Dim iLength As Integer
            Dim i As Integer
            Dim j As Integer
            Dim ipAddr As IPAddress
            
            ' A blank host name is replaced by this machine's name, and because the argument is
            ' ByRef the caller keeps that name. A Nothing sHostName makes Trim throw, so the call
            ' returns False through the Catch.
            If sHostName.Trim.Length = 0 Then
                sHostName = Dns.GetHostName
            End If
            
            ' iLength is taken once here. Each access below resolves the name again and indexes
            ' the fresh list that lookup returns.
            iLength = Dns.Resolve(sHostName).AddressList.Length
            
            ' The saved position is used only if it lies in 0 to iLength - 2. The last index, a
            ' negative value or one past the end restarts from -1. Example: with three addresses,
            ' position 1 resumes at 1, and position 2 restarts at the front.
            If iListIndex >= 0 AndAlso iListIndex < iLength - 1 Then
                i = iListIndex
            Else
                i = -1
            End If
            
            ' Restart path: scans from index 0 and takes the first address not equal to localIP.
            ' If none differs, i ends at iLength - 1 and the two loops below check the list once
            ' more before False is returned.
            If i < 0 Then
                While i < iLength - 1
                    i += 1
                    
                    ipAddr = Dns.Resolve(sHostName).AddressList(i)
                    If Not ipAddr.Equals(localIP) Then
                        iListIndex = i
                        ' localIP is replaced by a new IPAddress parsed from the found address's
                        ' text, not by the list entry itself.
                        localIP = IPAddress.Parse(ipAddr.ToString)
                        ' Dns.GetHostByAddress performs a reverse lookup. If it throws, the Catch
                        ' returns False even though iListIndex and localIP have already been
                        ' updated.
                        sHostName = Dns.GetHostByAddress(localIP).HostName
                        Return True
                    End If
                End While
            End If
            
            ' Resume path: scans from the saved position to the end. The entry at the saved
            ' position normally equals localIP and is passed over, so the search moves forward.
            ' Example: addresses A, B and C, position 1 and localIP B give C at index 2.
            For j = i To iLength - 1
                ipAddr = Dns.Resolve(sHostName).AddressList(j)
                If Not ipAddr.Equals(localIP) Then
                    iListIndex = j
                    localIP = IPAddress.Parse(ipAddr.ToString)
                    sHostName = Dns.GetHostByAddress(localIP).HostName
                    Return True
                End If
            Next
            
            ' Reached only when every entry from the saved position to the end equals localIP; the
            ' front of the list, up to and including that position, is then tried.
            For j = 0 To i
                ipAddr = Dns.Resolve(sHostName).AddressList(j)
                If Not ipAddr.Equals(localIP) Then
                    iListIndex = j
                    localIP = IPAddress.Parse(ipAddr.ToString)
                    sHostName = Dns.GetHostByAddress(localIP).HostName
                    Return True
                End If
            Next
            
            ' False means no address other than localIP was found. The ByRef arguments keep their
            ' values, except sHostName when it was blank on entry.
            Return False
            
        Catch ex As Exception
            ' Any lookup exception shows the message when errMsgOn is set and returns False.
            ' iListIndex may already point at the new address by then.
            If errMsgOn Then
                Dim sDecryptRef As String
                Dim sMsg As String
                sMsg = "UZuguCefl<waHDrb>FHN^FxBaWAsMQKPZSbIOVtmGCBk_W@K\rYdE]IILTs]o["
                MessageBox.Show(modRegOps.Decrypt(sMsg, String.Empty, String.Empty, sDecryptRef) & _
                                    ex.Message)
            End If
            Return False
        End Try
    End Function
    
    '####################################################################
    '#  Determine if a server message sender is in the chat list. If   #
    '#  he is found in the online list instead, set his entry's        #
    '#  bullet status on.                                              #
    '#  Return true if exists in chat list, false otherwise.           #
    '####################################################################
    Friend Function SenderInChatList(ByVal sHost As String, _
                                     ByVal sIP As String, _
                                     ByVal sLinkHost As String, _
                                     ByVal sLinkIP As String, _
                                     ByVal sSvrHost As String, _
                                     ByVal sSvrIP As String) As Boolean
        ' Returns True only when chatListOnly is set and the sender passes the matching rules
        ' against a chat list row. A match in the online list instead writes "*" into the first
        ' column of that row and still returns False. Rows come from winServer in server mode and
        ' from winClient otherwise, and columns are read by fixed position.
        Try
            Dim iCount As Integer
            Dim i As Integer
            Dim lvwItem As ListViewItem
            
            Dim sBullet As String
            Dim sListHost As String
            Dim sListIP As String
            Dim sListLinkHost As String
            Dim sListLinkIP As String
            
            ' With chatListOnly off, nothing is checked or marked and the answer is always False.
            If Not chatListOnly Then Return (False)
            
            If serverMode Then
                ' If the server window object is Nothing, both lists are skipped and the method
                ' falls through to False.
                If Not winServer Is Nothing Then
                    'Check chat list entries...
                    '--------------------------
                    iCount = winServer.lvwChatList.Items.Count
                    ' An empty list skips the loop.
                    If iCount > 0 Then
                        For i = 0 To iCount - 1
                            lvwItem = winServer.lvwChatList.Items(i)
                            
                            With lvwItem
                                ' Server chat list columns used: 1 host, 2 IP, 4 link host, 5 link
                                ' IP. A row with fewer subitems throws, and the Catch returns
                                ' False.
                                sListHost = .SubItems(1).Text
                                sListIP = .SubItems(2).Text
                                sListLinkHost = .SubItems(4).Text
                                sListLinkIP = .SubItems(5).Text
                            End With
                            
                            ' Host names are compared without regard to case through ToLower,
                            ' while IPs must match exactly as text.
                            If String.Equals(sListHost.ToLower, sHost.ToLower) AndAlso _
                               String.Equals(sListIP, sIP) Then
                                
                                ' In server mode a matching host and IP are not enough; one of
                                ' three links must also hold. Either sSvrHost and sSvrIP equal the
                                ' sender's host and IP, or the row's link host and IP equal
                                ' sSvrHost and sSvrIP, or sLinkHost and sLinkIP equal the row's
                                ' link fields and are both non-empty. If none holds, the scan goes
                                ' on to the next row.
                                If (String.Equals(sSvrHost.ToLower, sHost.ToLower) AndAlso _
                                        String.Equals(sSvrIP, sIP)) OrElse _
                                   (String.Equals(sListLinkHost.ToLower, sSvrHost.ToLower) AndAlso _
                                        String.Equals(sListLinkIP, sSvrIP)) OrElse _
                                   (String.Equals(sLinkHost.ToLower, sListLinkHost.ToLower) AndAlso _
                                        sLinkHost.Length > 0 AndAlso String.Equals(sLinkIP, _
                                        sListLinkIP) AndAlso sLinkIP.Length > 0) Then
                                    Return (True)
                                End If
                            End If
                        Next
                    End If
                    
                    'Check online list entries...
                    '----------------------------
                    iCount = winServer.lvwOnlineList.Items.Count
                    If iCount > 0 Then
                        For i = 0 To iCount - 1
                            lvwItem = winServer.lvwOnlineList.Items(i)
                            
                            With lvwItem
                                ' Server online list columns are shifted one to the right: 0 holds
                                ' the mark, then 2 host, 3 IP, 5 link host and 6 link IP.
                                sBullet = .SubItems(0).Text
                                sListHost = .SubItems(2).Text
                                sListIP = .SubItems(3).Text
                                sListLinkHost = .SubItems(5).Text
                                sListLinkIP = .SubItems(6).Text
                            End With
                            
                            ' Same host and IP test as for the chat list: host without regard to
                            ' case, IP exactly as text.
                            If String.Equals(sListHost.ToLower, sHost.ToLower) AndAlso _
                               String.Equals(sListIP, sIP) Then
                                
                                ' Same three link conditions as for the chat list, so a row is
                                ' marked only when it would have matched there.
                                If (String.Equals(sSvrHost.ToLower, sHost.ToLower) AndAlso _
                                        String.Equals(sSvrIP, sIP)) OrElse _
                                   (String.Equals(sListLinkHost.ToLower, sSvrHost.ToLower) AndAlso _
                                        String.Equals(sListLinkIP, sSvrIP)) OrElse _
                                   (String.Equals(sLinkHost.ToLower, sListLinkHost.ToLower) AndAlso _
                                        sLinkHost.Length > 0 AndAlso String.Equals(sLinkIP, _
                                        sListLinkIP) AndAlso sLinkIP.Length > 0) Then
                                    ' Only the first row passing both tests is considered. An
                                    ' existing "*" is left alone; otherwise it is written between
                                    ' BeginUpdate and EndUpdate so the list redraws once. Either
                                    ' way the scan stops at that row.
                                    If String.Equals(sBullet, "*") Then
                                        Exit For
                                    Else
                                        With winServer.lvwOnlineList
                                            .BeginUpdate()
                                            .Items(i).SubItems(0).Text = "*"
                                            .EndUpdate()
                                        End With
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
                
            Else
                ' In client mode the client window's lists are used; when that window object is
                ' Nothing, the result is False.
                If Not winClient Is Nothing Then
                    'Check chat list entries...
                    '--------------------------
                    iCount = winClient.lvwChatList.Items.Count
                    If iCount > 0 Then
                        For i = 0 To iCount - 1
                            lvwItem = winClient.lvwChatList.Items(i)
                            
                            ' Client chat list rows are matched on host (column 1) and IP (column
                            ' 2) alone. No link information is needed for a True result.
                            sListHost = lvwItem.SubItems(1).Text
                            sListIP = lvwItem.SubItems(2).Text
                            
                            If String.Equals(sListHost.ToLower, sHost.ToLower) AndAlso _
                               String.Equals(sListIP, sIP) Then
                                Return (True)
                            End If
                        Next
                    End If
                    
                    'Check online list entries...
                    '----------------------------
                    iCount = winClient.lvwOnlineList.Items.Count
                    If iCount > 0 Then
                        For i = 0 To iCount - 1
                            lvwItem = winClient.lvwOnlineList.Items(i)
                            
                            With lvwItem
                                sBullet = .SubItems(0).Text
                                sListHost = .SubItems(2).Text
                                sListIP = .SubItems(3).Text
                            End With
                            
                            ' Client online rows are matched on host (column 2) and IP (column 3)
                            ' alone and are marked the same way as in server mode.
                            If String.Equals(sListHost.ToLower, sHost.ToLower) AndAlso _
                               String.Equals(sListIP, sIP) Then
                                If String.Equals(sBullet, "*") Then
                                    Exit For
                                Else
                                    With winClient.lvwOnlineList
                                        .BeginUpdate()
                                        .Items(i).SubItems(0).Text = "*"
                                        .EndUpdate()
                                    End With
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            
            ' False here covers both a sender found only in the online list and one found in
            ' neither list.
            Return (False)
            
        Catch ex As Exception
            ' On an exception, for example a row with too few subitems, the message is shown when
            ' errMsgOn is set and the answer is False.
            If errMsgOn Then
                Dim sDecryptRef As String
                Dim sMsg As String
                sMsg = "ZqQWyx<ZMRunWvax^NItmuIoovWLhnCQSflVv`xOehomrkbd>J[bd>`vaIVSvyTofN]]G["
                MessageBox.Show(modRegOps.Decrypt(sMsg, String.Empty, String.Empty, sDecryptRef) & _
                                    ex.Message)
            End If
            Return (False)
        End Try
    End Function
    
    '####################################################################
    '#  Parse the sub address within the specified IP address string.   #
    '####################################################################
    Friend Sub ParseSubIP(ByVal sIP As String, _
                          ByRef sIP1 As String, _
                          ByRef sIP2 As String, _
                          ByRef sIP3 As String, _
                          ByRef sIP4 As String)
        Try
            Dim i, j, n As Integer
            Dim sChar, s As String
            
            ' All four outputs are cleared first, so any early exit leaves them empty rather than
            ' holding the caller's old values.
            sIP1 = String.Empty : sIP2 = String.Empty
            sIP3 = String.Empty : sIP4 = String.Empty
            
            ' Empty input leaves all four pieces empty.
            If sIP.Length = 0 Then Exit Sub
            
            n = 0
            ' A piece exists only when the next "." lies after the current start. A missing dot
            ' (IndexOf gives -1) or a leading dot stops parsing: "123" and ".1.2.3" both leave all
            ' four pieces empty.
            i = sIP.IndexOf(".", n)
            If i > n Then
                s = sIP.Substring(n, i - n)
                
                For j = 0 To s.Length - 1
                    sChar = s.Substring(j, 1)
                    
                    ' Character codes 35, 42 and 48 to 57 are "#", "*" and the digits. Any other
                    ' character jumps to the label placed just before Next, which skips it like
                    ' Continue For.
                    Select Case Asc(sChar)
                        Case 35, 42, 48 To 57
                        Case Else
                            GoTo Next_n
                    End Select
                    
                    sIP1 = sIP1 & sChar
Next_n:
                Next
                
                ' Cutting happens after filtering, so "1a2b3c4" first becomes 1234 and then 123.
                If sIP1.Length > 3 Then sIP1 = sIP1.Substring(0, 3)
                
                ' The next piece is tried only if the dot is not the last character. "10.0.0"
                ' fills the first two pieces and leaves the third and fourth empty, because no dot
                ' follows the third number.
                If i < sIP.Length - 1 Then
                    n = i + 1
                    i = sIP.IndexOf(".", n)
                    If i > n Then
                        s = sIP.Substring(n, i - n)
                        
                        For j = 0 To s.Length - 1
                            sChar = s.Substring(j, 1)
                            
                            Select Case Asc(sChar)
                                Case 35, 42, 48 To 57
                                Case Else
                                    GoTo Next_n_1
                            End Select
                            
                            sIP2 = sIP2 & sChar
Next_n_1:
                        Next
                        
                        If sIP2.Length > 3 Then sIP2 = sIP2.Substring(0, 3)
                        
                        If i < sIP.Length - 1 Then
                            n = i + 1
                            i = sIP.IndexOf(".", n)
                            If i > n Then
                                s = sIP.Substring(n, i - n)
                                
                                For j = 0 To s.Length - 1
                                    sChar = s.Substring(j, 1)
                                    
                                    Select Case Asc(sChar)
                                        Case 35, 42, 48 To 57
                                        Case Else
                                            GoTo Next_n_2
                                    End Select
                                    
                                    sIP3 = sIP3 & sChar
Next_n_2:
                                Next
                                
                                If sIP3.Length > 3 Then sIP3 = sIP3.Substring(0, 3)
                                
                                ' The fourth piece is everything after the third dot, further dots
                                ' included, and the filter drops those dots: "1.2.3.4.5" gives a
                                ' fourth piece of 45. A trailing dot, as in "1.2.3.", leaves it
                                ' empty.
                                If i < sIP.Length - 1 Then
                                    s = sIP.Substring(i + 1, (sIP.Length - i) - 1)
                                    
                                    For j = 0 To s.Length - 1
                                        sChar = s.Substring(j, 1)
                                        
                                        Select Case Asc(sChar)
                                            Case 35, 42, 48 To 57
                                            Case Else
                                                GoTo Next_n_3
                                        End Select
                                        
                                        sIP4 = sIP4 & sChar
Next_n_3:
                                    Next
                                    
                                    If sIP4.Length > 3 Then sIP4 = sIP4.Substring(0, 3)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            
        Catch ex As Exception
            ' On an exception the message is shown when errMsgOn is set, and the outputs keep
            ' whatever had been filled so far.
            If errMsgOn Then
                Dim sDecryptRef As String
                Dim sMsg As String
                sMsg = "P\tUY=WwjOzYXboV>DYagRrtPMS>znH?kOzvOa\Lcn_vEOzn`wbVeXN`K<@]c["
                MessageBox.Show(modRegOps.Decrypt(sMsg, String.Empty, String.Empty, sDecryptRef) & ex.Message)
            End If
        End Try
    End Sub
    
    '####################################################################
    '#  Compare given IP address to specified IP address range.         #
    '#  Return true if in range, false otherwise.                       #
    '####################################################################
    Friend Function CompareRangeIP(ByVal sIP As String, _
                                   ByVal sFrIP As String, _
                                   ByVal sToIP As String) As Boolean
        ' Tells whether sIP lies between sFrIP and sToIP inclusive, with the two ends given in
        ' either order. Each address is split as in ParseSubIP but keeping digits only. Every
        ' octet is then written as a three-digit string so that comparing the text follows numeric
        ' order, and a group of leading octets is compared by joining their strings. Any address
        ' that does not give four numeric octets in 0 to 255 makes the result False.
        Try
            Dim iint1, iint2, iint3, iint4 As String
            Dim iframint1, iframint2, iframint3, iframint4 As String
            Dim itomint1, itomint2, itomint3, itomint4 As String
            Dim s1, s2, s3, s4 As String
            Dim sfram1, sfram2, sfram3, sfram4 As String
            Dim stom1, stom2, stom3, stom4 As String
            Dim bOK As Boolean
            Dim i, icount, ikeycount As Int32
            
            s1 = String.Empty : s2 = String.Empty : s3 = String.Empty : s4 = String.Empty
            ' Only the characters 0 to 9 survive in the tested address, so "#" and "*" are dropped
            ' and a wildcard address is never in range. Example: "10.0.0.*" leaves the fourth
            ' piece empty, and the call returns False below.
            If sIP.Length > 0 Then
                Dim iend, ibegin As Integer
                Dim sstr, shold As String
                Dim ichar As Int32
                
                ibegin = 0
                iend = sIP.IndexOf(".", ibegin)
                If iend > ibegin Then
                    sstr = sIP.Substring(ibegin, iend - ibegin)
                    
                    For i = 0 To sstr.Length - 1
                        shold = sstr.Substring(i, 1)
                        ichar = Asc(shold)
                        If ichar >= 48 AndAlso ichar <= 57 Then
                            s1 = s1 & shold
                        End If
                    Next
                    
                    If s1.Length > 3 Then s1 = s1.Substring(0, 3)
                    
                    If iend < sIP.Length - 1 Then
                        ibegin = iend + 1
                        iend = sIP.IndexOf(".", ibegin)
                        If iend > ibegin Then
                            sstr = sIP.Substring(ibegin, iend - ibegin)
                            
                            For i = 0 To sstr.Length - 1
                                shold = sstr.Substring(i, 1)
                                ichar = Asc(shold)
                                If ichar >= 48 AndAlso ichar <= 57 Then
                                    s2 = s2 & shold
                                End If
                            Next
                            
                            If s2.Length > 3 Then s2 = s2.Substring(0, 3)
                            
                            If iend < sIP.Length - 1 Then
                                ibegin = iend + 1
                                iend = sIP.IndexOf(".", ibegin)
                                If iend > ibegin Then
                                    sstr = sIP.Substring(ibegin, iend - ibegin)
                                    
                                    For i = 0 To sstr.Length - 1
                                        shold = sstr.Substring(i, 1)
                                        ichar = Asc(shold)
                                        If ichar >= 48 AndAlso ichar <= 57 Then
                                            s3 = s3 & shold
                                        End If
                                    Next
                                    
                                    If s3.Length > 3 Then s3 = s3.Substring(0, 3)
                                    
                                    If iend < sIP.Length - 1 Then
                                        sstr = sIP.Substring(iend + 1, (sIP.Length - iend) - 1)
                                        
                                        For i = 0 To sstr.Length - 1
                                            shold = sstr.Substring(i, 1)
                                            ichar = Asc(shold)
                                            If ichar >= 48 AndAlso ichar <= 57 Then
                                                s4 = s4 & shold
                                            End If
                                        Next
                                        
                                        If s4.Length > 3 Then s4 = s4.Substring(0, 3)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            
            ' Missing octets end the test early, before either end of the range is parsed.
            If s1.Length = 0 OrElse s2.Length = 0 OrElse s3.Length = 0 OrElse s4.Length = 0 Then
                Return False
            End If
            
            ' With digits only and three characters at most, this test passes for any non-empty
            ' piece.
            If Not IsNumeric(s1) OrElse Not IsNumeric(s2) OrElse Not IsNumeric(s3) OrElse Not IsNumeric(s4) Then
                Return False
            End If
            
            ' The padding is what makes the later text comparisons correct: "9" sorts after "10"
            ' as text, but "009" sorts before "010".
            iint1 = CInt(s1).ToString("000")
            iint2 = CInt(s2).ToString("000")
            iint3 = CInt(s3).ToString("000")
            iint4 = CInt(s4).ToString("000")
            
            ' Each piece holds at most three digits, so values up to 999 reach this check; 300,
            ' for example, is refused here.
            If CDbl(iint1) < 0 OrElse CDbl(iint1) > 255 OrElse _
               CDbl(iint2) < 0 OrElse CDbl(iint2) > 255 OrElse _
               CDbl(iint3) < 0 OrElse CDbl(iint3) > 255 OrElse _
               CDbl(iint4) < 0 OrElse CDbl(iint4) > 255 Then
                Return False
            End If
            
            sfram1 = String.Empty : sfram2 = String.Empty : sfram3 = String.Empty : sfram4 = String.Empty
            ' The start of the range is split with the same digits-only rule. An incomplete start
            ' later leaves bOK False and the result False.
            If sFrIP.Length > 0 Then
                Dim iend, ibegin As Integer
                Dim sstr, shold As String
                Dim ichar As Int32
                
                ibegin = 0
                iend = sFrIP.IndexOf(".", ibegin)
                If iend > ibegin Then
                    sstr = sFrIP.Substring(ibegin, iend - ibegin)
                    
                    For i = 0 To sstr.Length - 1
                        shold = sstr.Substring(i, 1)
                        ichar = Asc(shold)
                        If ichar >= 48 AndAlso ichar <= 57 Then
                            sfram1 = sfram1 & shold
                        End If
                    Next
                    
                    If sfram1.Length > 3 Then sfram1 = sfram1.Substring(0, 3)
                    
                    If iend < sFrIP.Length - 1 Then
                        ibegin = iend + 1
                        iend = sFrIP.IndexOf(".", ibegin)
                        If iend > ibegin Then
                            sstr = sFrIP.Substring(ibegin, iend - ibegin)
                            
                            For i = 0 To sstr.Length - 1
                                shold = sstr.Substring(i, 1)
                                ichar = Asc(shold)
                                If ichar >= 48 AndAlso ichar <= 57 Then
                                    sfram2 = sfram2 & shold
                                End If
                            Next
                            
                            If sfram2.Length > 3 Then sfram2 = sfram2.Substring(0, 3)
                            
                            If iend < sFrIP.Length - 1 Then
                                ibegin = iend + 1
                                iend = sFrIP.IndexOf(".", ibegin)
                                If iend > ibegin Then
                                    sstr = sFrIP.Substring(ibegin, iend - ibegin)
                                    
                                    For i = 0 To sstr.Length - 1
                                        shold = sstr.Substring(i, 1)
                                        ichar = Asc(shold)
                                        If ichar >= 48 AndAlso ichar <= 57 Then
                                            sfram3 = sfram3 & shold
                                        End If
                                    Next
                                    
                                    If sfram3.Length > 3 Then sfram3 = sfram3.Substring(0, 3)
                                    
                                    If iend < sFrIP.Length - 1 Then
                                        sstr = sFrIP.Substring(iend + 1, (sFrIP.Length - iend) - 1)
                                        
                                        For i = 0 To sstr.Length - 1
                                            shold = sstr.Substring(i, 1)
                                            ichar = Asc(shold)
                                            If ichar >= 48 AndAlso ichar <= 57 Then
                                                sfram4 = sfram4 & shold
                                            End If
                                        Next
                                        
                                        If sfram4.Length > 3 Then sfram4 = sfram4.Substring(0, 3)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            
            stom1 = String.Empty : stom2 = String.Empty : stom3 = String.Empty : stom4 = String.Empty
            ' The end of the range is split the same way. Both ends are parsed before either is
            ' checked.
            If sToIP.Length > 0 Then
                Dim iend, ibegin As Integer
                Dim sstr, shold As String
                Dim ichar As Int32
                
                ibegin = 0
                iend = sToIP.IndexOf(".", ibegin)
                If iend > ibegin Then
                    sstr = sToIP.Substring(ibegin, iend - ibegin)
                    
                    For i = 0 To sstr.Length - 1
                        shold = sstr.Substring(i, 1)
                        ichar = Asc(shold)
                        If ichar >= 48 AndAlso ichar <= 57 Then
                            stom1 = stom1 & shold
                        End If
                    Next
                    
                    If stom1.Length > 3 Then stom1 = stom1.Substring(0, 3)
                    
                    If iend < sToIP.Length - 1 Then
                        ibegin = iend + 1
                        iend = sToIP.IndexOf(".", ibegin)
                        If iend > ibegin Then
                            sstr = sToIP.Substring(ibegin, iend - ibegin)
                            
                            For i = 0 To sstr.Length - 1
                                shold = sstr.Substring(i, 1)
                                ichar = Asc(shold)
                                If ichar >= 48 AndAlso ichar <= 57 Then
                                    stom2 = stom2 & shold
                                End If
                            Next
                            
                            If stom2.Length > 3 Then stom2 = stom2.Substring(0, 3)
                            
                            If iend < sToIP.Length - 1 Then
                                ibegin = iend + 1
                                iend = sToIP.IndexOf(".", ibegin)
                                If iend > ibegin Then
                                    sstr = sToIP.Substring(ibegin, iend - ibegin)
                                    
                                    For i = 0 To sstr.Length - 1
                                        shold = sstr.Substring(i, 1)
                                        ichar = Asc(shold)
                                        If ichar >= 48 AndAlso ichar <= 57 Then
                                            stom3 = stom3 & shold
                                        End If
                                    Next
                                    
                                    If stom3.Length > 3 Then stom3 = stom3.Substring(0, 3)
                                    
                                    If iend < sToIP.Length - 1 Then
                                        sstr = sToIP.Substring(iend + 1, (sToIP.Length - iend) - 1)
                                        
                                        For i = 0 To sstr.Length - 1
                                            shold = sstr.Substring(i, 1)
                                            ichar = Asc(shold)
                                            If ichar >= 48 AndAlso ichar <= 57 Then
                                                stom4 = stom4 & shold
                                            End If
                                        Next
                                        
                                        If stom4.Length > 3 Then stom4 = stom4.Substring(0, 3)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            
            bOK = False
            
            ' bOK becomes True only when both ends give four numeric octets in 0 to 255. Otherwise
            ' the comparison below is skipped and False is returned.
            If sfram1.Length > 0 AndAlso sfram2.Length > 0 AndAlso _
               sfram3.Length > 0 AndAlso sfram4.Length > 0 AndAlso _
               IsNumeric(sfram1) AndAlso IsNumeric(sfram2) AndAlso _
               IsNumeric(sfram3) AndAlso IsNumeric(sfram4) Then
                
                iframint1 = CInt(sfram1).ToString("000")
                iframint2 = CInt(sfram2).ToString("000")
                iframint3 = CInt(sfram3).ToString("000")
                iframint4 = CInt(sfram4).ToString("000")
                
                If CDbl(iframint1) >= 0 AndAlso CDbl(iframint1) <= 255 AndAlso _
                   CDbl(iframint2) >= 0 AndAlso CDbl(iframint2) <= 255 AndAlso _
                   CDbl(iframint3) >= 0 AndAlso CDbl(iframint3) <= 255 AndAlso _
                   CDbl(iframint4) >= 0 AndAlso CDbl(iframint4) <= 255 Then
                    
                    If stom1.Length > 0 AndAlso stom2.Length > 0 AndAlso _
                       stom3.Length > 0 AndAlso stom4.Length > 0 AndAlso _
                       IsNumeric(stom1) AndAlso IsNumeric(stom2) AndAlso _
                       IsNumeric(stom3) AndAlso IsNumeric(stom4) Then
                        
                        itomint1 = CInt(stom1).ToString("000")
                        itomint2 = CInt(stom2).ToString("000")
                        itomint3 = CInt(stom3).ToString("000")
                        itomint4 = CInt(stom4).ToString("000")
                        
                        If CDbl(itomint1) >= 0 AndAlso CDbl(itomint1) <= 255 AndAlso _
                           CDbl(itomint2) >= 0 AndAlso CDbl(itomint2) <= 255 AndAlso _
                           CDbl(itomint3) >= 0 AndAlso CDbl(itomint3) <= 255 AndAlso _
                           CDbl(itomint4) >= 0 AndAlso CDbl(itomint4) <= 255 Then
                            
                            bOK = True
                        End If
                    End If
                End If
            End If
            
            If bOK Then
                icount = 0
                ikeycount = 0
                
                If iframint1 = itomint1 Then
                    If iframint2 = itomint2 Then
                        If iframint3 = itomint3 Then
                            If iframint4 <> itomint4 Then
                                icount = 3
                                If iframint4 > itomint4 Then
                                    ikeycount = 1
                                End If
                            End If
                        Else
                            icount = 2
                            If iframint3 > itomint3 Then
                                ikeycount = 1
                            End If
                        End If
                    Else
                        icount = 1
                        If iframint2 > itomint2 Then
                            ikeycount = 1
                        End If
                    End If
                Else
                    If iframint1 > itomint1 Then
                        ikeycount = 1
                    End If
                End If
                
                ' Low-to-high range. Octets before icount are shared by both ends and must
                ' equal them. From icount on, the address up to each octet must lie between
                ' the start and end up to that octet.
                If ikeycount = 0 Then
                    For i = 0 To 3
                        If i < icount Then
                            Select Case i
                                Case 0
                                    If iint1 = iframint1 Then 'equal for current and framefrom 1
                                        GoTo Compare_Valid_to_0
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 1
                                    If iint2 = iframint2 Then 'equal for current and framefrom 2
                                        GoTo Compare_Valid_to_0
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 2
                                    If iint3 = iframint3 Then 'equal for current and framefrom 3
                                        GoTo Compare_Valid_to_0
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case Else
                                    GoTo Compare_Valid_to_0
                            End Select
                        Else
                            Select Case i
                                Case 0
                                    If iint1 >= iframint1 AndAlso iint1 <= itomint1 Then
                                        If iint1 = iframint1 OrElse iint1 = itomint1 Then
                                        Else
                                            GoTo Next_bOK
                                        End If
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 1
                                    If (iint1 & iint2) >= (iframint1 & iframint2) AndAlso (iint1 & iint2) <= (itomint1 & itomint2) Then
                                        If iint2 = iframint2 OrElse iint2 = itomint2 Then
                                        Else
                                            GoTo Next_bOK
                                        End If
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 2
                                    If (iint1 & iint2 & iint3) >= (iframint1 & iframint2 & iframint3) AndAlso _
                                       (iint1 & iint2 & iint3) <= (itomint1 & itomint2 & itomint3) Then
                                        If iint3 = iframint3 OrElse iint3 = itomint3 Then
                                        Else
                                            GoTo Next_bOK
                                        End If
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 3
                                    ' On the last octet, a value equal to either end is simply in
                                    ' range; falling through ends the loop with bOK True.
                                    If (iint1 & iint2 & iint3 & iint4) >= (iframint1 & iframint2 & iframint3 & iframint4) AndAlso _
                                       (iint1 & iint2 & iint3 & iint4) <= (itomint1 & itomint2 & itomint3 & itomint4) Then
                                        If iint4 = iframint4 OrElse iint4 = itomint4 Then
                                        Else
                                            GoTo Next_bOK
                                        End If
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                            End Select
Compare_Valid_to_0:
                        End If
                    Next
                Else
                    For i = 0 To 3
                        If i < icount Then
                            Select Case i
                                Case 0
                                    ' Octets before icount are the same in both ends, so comparing
                                    ' with the end here gives the same result as comparing with
                                    ' the start.
                                    If iint1 = itomint1 Then   'equal for current and frameTo 1
                                        GoTo Compare_Valid_Frto_0
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 1
                                    If iint2 = itomint2 Then   'equal for current and frameTo 2
                                        GoTo Compare_Valid_Frto_0
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 2
                                    If iint3 = itomint3 Then   'equal for current and frameTo 3
                                        GoTo Compare_Valid_Frto_0
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case Else
                                    GoTo Compare_Valid_Frto_0
                            End Select
                        Else
                            Select Case i
                                Case 0
                                    If iint1 >= itomint1 AndAlso iint1 <= iframint1 Then
                                        If iint1 = itomint1 OrElse iint1 = iframint1 Then
                                        Else
                                            GoTo Next_bOK
                                        End If
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 1
                                    If (iint1 & iint2) >= (itomint1 & itomint2) AndAlso (iint1 & iint2) <= (iframint1 & iframint2) Then
                                        If iint2 = itomint2 OrElse iint2 = iframint2 Then
                                        Else
                                            GoTo Next_bOK
                                        End If
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 2
                                    If (iint1 & iint2 & iint3) >= (itomint1 & itomint2 & itomint3) AndAlso _
                                       (iint1 & iint2 & iint3) <= (iframint1 & iframint2 & iframint3) Then
                                        If iint3 = itomint3 OrElse iint3 = iframint3 Then
                                        Else
                                            GoTo Next_bOK
                                        End If
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                                Case 3
                                    If (iint1 & iint2 & iint3 & iint4) >= (itomint1 & itomint2 & itomint3 & itomint4) AndAlso _
                                       (iint1 & iint2 & iint3 & iint4) <= (iframint1 & iframint2 & iframint3 & iframint4) Then
                                        If iint4 = itomint4 OrElse iint4 = iframint4 Then
                                        Else
                                            GoTo Next_bOK
                                        End If
                                    Else
                                        bOK = False
                                        GoTo Next_bOK
                                    End If
                            End Select
Compare_Valid_Frto_0:
                        End If
                    Next
                End If
            End If
' Every early decision jumps here with bOK already set. A loop that finishes without jumping
' leaves bOK True.
Next_bOK:
            
            Return bOK
            
        Catch ex As Exception
            ' A Nothing argument throws when its Length is read and ends here: the message is
            ' shown when errMsgOn is set, and the result is False.
            If errMsgOn Then
                Dim sDecryptRef As String
                Dim sMsg As String
                sMsg = "kTMbVVVnQS_DdUbxqeJodIIxWiDIypE]Utv^PlWNNEa]^tD[kZ>VPGtwSLHOu[cQY]r["
                MessageBox.Show(modRegOps.Decrypt(sMsg, String.Empty, String.Empty, sDecryptRef) & _
                                    ex.Message)
            End If
            
            Return (False)
        End Try
    End Function
    
    '####################################################################
    '#  Match the given IP address against the wild card IP address.    #
    '#  Return true if match, false otherwise.                          #
    '####################################################################
    Friend Function MatchWCardIP(ByVal sIP As String, _
                                 ByVal sWCardIP As String) As Boolean
        Try
            Dim ibyte1, ibyte2, ibyte3, ibyte4 As Int32
            Dim sbyte1, sbyte2, sbyte3, sbyte4 As String
            Dim swcbyte1, swcbyte2, swcbyte3, swcbyte4 As String
            Dim b1, b2, b3 As Boolean
            Dim bOK As Boolean
            Dim i, iend, ibegin, ichar As Int32
            Dim sstr, shold As String
            
            ' Empty text on either side never matches.
            If sIP.Length = 0 OrElse sWCardIP.Length = 0 Then Return False
            
            ' These two exact patterns match before the address is parsed, so they return True
            ' even for malformed address text.
            If String.Equals(sWCardIP, "*.*.*.*") OrElse _
               String.Equals(sWCardIP, "###.###.###.###") Then Return True
            
            sbyte1 = String.Empty : sbyte2 = String.Empty : sbyte3 = String.Empty : sbyte4 = String.Empty
            
            ibegin = 0
            iend = sIP.IndexOf(".", ibegin)
            If iend > ibegin Then
                sstr = sIP.Substring(ibegin, iend - ibegin)
                
                For i = 0 To sstr.Length - 1
                    shold = sstr.Substring(i, 1)
                    ichar = Asc(shold)
                    ' The address keeps digits only; a "#" or "*" in it is dropped, which can
                    ' leave a piece empty and fail the check below.
                    If ichar >= 48 AndAlso ichar <= 57 Then
                        sbyte1 = sbyte1 & shold
                    End If
                Next
                
                If sbyte1.Length > 3 Then sbyte1 = sbyte1.Substring(0, 3)
                
                If iend < sIP.Length - 1 Then
                    ibegin = iend + 1
                    iend = sIP.IndexOf(".", ibegin)
                    If iend > ibegin Then
                        sstr = sIP.Substring(ibegin, iend - ibegin)
                        
                        For i = 0 To sstr.Length - 1
                            shold = sstr.Substring(i, 1)
                            ichar = Asc(shold)
                            If ichar >= 48 AndAlso ichar <= 57 Then
                                sbyte2 = sbyte2 & shold
                            End If
                        Next
                        
                        If sbyte2.Length > 3 Then sbyte2 = sbyte2.Substring(0, 3)
                        
                        If iend < sIP.Length - 1 Then
                            ibegin = iend + 1
                            iend = sIP.IndexOf(".", ibegin)
                            If iend > ibegin Then
                                sstr = sIP.Substring(ibegin, iend - ibegin)
                                
                                For i = 0 To sstr.Length - 1
                                    shold = sstr.Substring(i, 1)
                                    ichar = Asc(shold)
                                    If ichar >= 48 AndAlso ichar <= 57 Then
                                        sbyte3 = sbyte3 & shold
                                    End If
                                Next
                                
                                If sbyte3.Length > 3 Then sbyte3 = sbyte3.Substring(0, 3)
                                
                                If iend < sIP.Length - 1 Then
                                    sstr = sIP.Substring(iend + 1, (sIP.Length - iend) - 1)
                                    
                                    For i = 0 To sstr.Length - 1
                                        shold = sstr.Substring(i, 1)
                                        ichar = Asc(shold)
                                        If ichar >= 48 AndAlso ichar <= 57 Then
                                            sbyte4 = sbyte4 & shold
                                        End If
                                    Next
                                    
                                    If sbyte4.Length > 3 Then sbyte4 = sbyte4.Substring(0, 3)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            
            ' An address with fewer than four octets never matches, whatever the pattern.
            If sbyte1.Length = 0 OrElse sbyte2.Length = 0 OrElse _
               sbyte3.Length = 0 OrElse sbyte4.Length = 0 Then
                Return False
            End If
            
            If Not IsNumeric(sbyte1) OrElse Not IsNumeric(sbyte2) OrElse _
               Not IsNumeric(sbyte3) OrElse Not IsNumeric(sbyte4) Then
                Return False
            End If
            
            ' The converted values are used only for this range check. Matching below works on the
            ' digit text in sbyte1 to sbyte4, so leading zeros count: 010 does not match the
            ' two-character pattern piece 10.
            ibyte1 = CInt(sbyte1)
            ibyte2 = CInt(sbyte2)
            ibyte3 = CInt(sbyte3)
            ibyte4 = CInt(sbyte4)
            
            If ibyte1 < 0 OrElse ibyte1 > 255 OrElse _
               ibyte2 < 0 OrElse ibyte2 > 255 OrElse _
               ibyte3 < 0 OrElse ibyte3 > 255 OrElse _
               ibyte4 < 0 OrElse ibyte4 > 255 Then
                Return False
            End If
            
            swcbyte1 = String.Empty : swcbyte2 = String.Empty : swcbyte3 = String.Empty : swcbyte4 = String.Empty
            ' b1, b2 and b3 record whether any pattern piece holds a digit, a "#" or a "*", across
            ' all four pieces. They are used only by the all-wildcard shortcut below.
            b1 = False : b2 = False : b3 = False
            
            ibegin = 0
            iend = sWCardIP.IndexOf(".", ibegin)
            If iend > ibegin Then
                sstr = sWCardIP.Substring(ibegin, iend - ibegin)
                
                ' ichar is reused here as a flag that lets only the first "*" of a piece in, so
                ' "**5" becomes "*5". It is reset for each piece, and letters and other characters
                ' are dropped.
                ichar = 0
                For i = 0 To sstr.Length - 1
                    shold = sstr.Substring(i, 1)
                    Select Case Asc(shold)
                        Case 35
                            swcbyte1 = swcbyte1 & shold
                            If Not b2 Then b2 = True
                        Case 42
                            If ichar = 0 Then
                                swcbyte1 = swcbyte1 & shold
                                ichar = 1
                                If Not b3 Then b3 = True
                            End If
                        Case 48 To 57
                            swcbyte1 = swcbyte1 & shold
                            If Not b1 Then b1 = True
                    End Select
                Next
                
                ' Cutting happens after filtering, so "12#4" keeps "12#".
                If swcbyte1.Length > 3 Then swcbyte1 = swcbyte1.Substring(0, 3)
                
                If iend < sWCardIP.Length - 1 Then
                    ibegin = iend + 1
                    iend = sWCardIP.IndexOf(".", ibegin)
                    If iend > ibegin Then
                        sstr = sWCardIP.Substring(ibegin, iend - ibegin)
                        
                        ichar = 0
                        For i = 0 To sstr.Length - 1
                            shold = sstr.Substring(i, 1)
                            Select Case Asc(shold)
                                Case 35
                                    swcbyte2 = swcbyte2 & shold
                                    If Not b2 Then b2 = True
                                Case 42
                                    If ichar = 0 Then
                                        swcbyte2 = swcbyte2 & shold
                                        ichar = 1
                                        If Not b3 Then b3 = True
                                    End If
                                Case 48 To 57
                                    swcbyte2 = swcbyte2 & shold
                                    If Not b1 Then b1 = True
                            End Select
                        Next
                        
                        If swcbyte2.Length > 3 Then swcbyte2 = swcbyte2.Substring(0, 3)
                        
                        If iend < sWCardIP.Length - 1 Then
                            ibegin = iend + 1
                            iend = sWCardIP.IndexOf(".", ibegin)
                            If iend > ibegin Then
                                sstr = sWCardIP.Substring(ibegin, iend - ibegin)
                                
                                ichar = 0
                                For i = 0 To sstr.Length - 1
                                    shold = sstr.Substring(i, 1)
                                    Select Case Asc(shold)
                                        Case 35
                                            swcbyte3 = swcbyte3 & shold
                                            If Not b2 Then b2 = True
                                        Case 42
                                            If ichar = 0 Then
                                                swcbyte3 = swcbyte3 & shold
                                                ichar = 1
                                                If Not b3 Then b3 = True
                                            End If
                                        Case 48 To 57
                                            swcbyte3 = swcbyte3 & shold
                                            If Not b1 Then b1 = True
                                    End Select
                                Next
                                
                                If swcbyte3.Length > 3 Then swcbyte3 = swcbyte3.Substring(0, 3)
                                
                                If iend < sWCardIP.Length - 1 Then
                                    ' The fourth pattern piece takes everything after the third
                                    ' dot and is filtered the same way, so "2#5x" becomes "2#5".
                                    sstr = sWCardIP.Substring(iend + 1, (sWCardIP.Length - iend) - 1)
                                    
                                    ichar = 0
                                    For i = 0 To sstr.Length - 1
                                        shold = sstr.Substring(i, 1)
                                        Select Case Asc(shold)
                                            Case 35
                                                swcbyte4 = swcbyte4 & shold
                                                If Not b2 Then b2 = True
                                            Case 42
                                                If ichar = 0 Then
                                                    swcbyte4 = swcbyte4 & shold
                                                    ichar = 1
                                                    If Not b3 Then b3 = True
                                                End If
                                            Case 48 To 57
                                                swcbyte4 = swcbyte4 & shold
                                                If Not b1 Then b1 = True
                                        End Select
                                    Next
                                    
                                    If swcbyte4.Length > 3 Then swcbyte4 = swcbyte4.Substring(0, 3)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            
            ' Shortcut for patterns built only from whole-piece wildcards mixing both kinds, such
            ' as *.###.*.###. With no digit anywhere, at least one "#", at least one "*", and
            ' every piece exactly "*" or "###", any valid address matches. A pure "*" piece also
            ' matches anything through the per-piece rules, but a "###" piece outside this
            ' shortcut needs a three-digit octet.
            If Not b1 Then
                If b2 Then
                    If b3 Then
                        If String.Equals(swcbyte1, "*") OrElse String.Equals(swcbyte1, "###") Then
                            If String.Equals(swcbyte2, "*") OrElse String.Equals(swcbyte2, "###") Then
                                If String.Equals(swcbyte3, "*") OrElse String.Equals(swcbyte3, "###") Then
                                    If String.Equals(swcbyte4, "*") OrElse String.Equals(swcbyte4, "###") Then
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            
            ' A pattern with fewer than four pieces never matches.
            If swcbyte1.Length = 0 OrElse swcbyte2.Length = 0 OrElse _
               swcbyte3.Length = 0 OrElse swcbyte4.Length = 0 Then
                Return False
            End If
            
            ' AndAlso binds more tightly than OrElse, so each line reads: this piece has no "*"
            ' and its length differs from the octet's. A piece without "*" needs exactly one
            ' character per digit: "1#" matches 15 but not 5 or 150.
            If swcbyte1.IndexOf("*", 0) < 0 AndAlso sbyte1.Length <> swcbyte1.Length OrElse _
               swcbyte2.IndexOf("*", 0) < 0 AndAlso sbyte2.Length <> swcbyte2.Length OrElse _
               swcbyte3.IndexOf("*", 0) < 0 AndAlso sbyte3.Length <> swcbyte3.Length OrElse _
               swcbyte4.IndexOf("*", 0) < 0 AndAlso sbyte4.Length <> swcbyte4.Length Then
                Return False
            End If
            
            bOK = True
            
            ' Matching the first octet. A piece that is just "*" matches any octet, because
            ' neither length case below applies to a single character.
            ichar = swcbyte1.IndexOf("*", 0)
            If ichar >= 0 Then
                Select Case swcbyte1.Length
                    ' Two-character pieces: "*d" requires the octet's last digit to be d, and "d*"
                    ' its first digit; with "#" next to the "*", any octet matches. Examples: "*5"
                    ' matches 5, 45 and 255; "2*" matches 2, 20 and 255.
                    Case 2
                        Select Case ichar
                            Case 0
                                If String.Equals(swcbyte1.Substring(1, 1), "#") Then
                                Else
                                    If Not String.Equals(sbyte1.Substring(sbyte1.Length - 1, 1), swcbyte1.Substring(1, 1)) Then
                                        bOK = False
                                    End If
                                End If
                            Case 1
                                If String.Equals(swcbyte1.Substring(0, 1), "#") Then
                                Else
                                    If Not String.Equals(sbyte1.Substring(0, 1), swcbyte1.Substring(0, 1)) Then
                                        bOK = False
                                    End If
                                End If
                        End Select
                    ' Three-character pieces compare fixed positions of the octet: "*xy" checks
                    ' octet positions 1 and 2, skipping any position where the pattern has "#".
                    ' Example: "*55" matches 255, and "*#5" checks only the third digit.
                    Case 3
                        Select Case ichar
                            Case 0
                                If (Not String.Equals(swcbyte1.Substring(1, 1), "#")) AndAlso _
                                    (Not String.Equals(swcbyte1.Substring(2, 1), "#")) Then
                                    If String.Equals(sbyte1.Substring(1, 2), swcbyte1.Substring(1, 2)) Then
                                    Else
                                        bOK = False
                                    End If
                                Else
                                    If String.Equals(swcbyte1.Substring(1, 1), "#") AndAlso _
                                        String.Equals(swcbyte1.Substring(2, 1), "#") Then
                                    Else
                                        If Not String.Equals(swcbyte1.Substring(1, 1), "#") Then
                                            If Not String.Equals(sbyte1.Substring(1, 1), swcbyte1.Substring(1, 1)) Then
                                                bOK = False
                                            End If
                                        Else
                                            If Not String.Equals(sbyte1.Substring(2, 1), swcbyte1.Substring(2, 1)) Then
                                                bOK = False
                                            End If
                                        End If
                                    End If
                                End If
                                
                            ' "x*y" with both outer characters given passes when the first digit
                            ' or the third digit agrees. Example: "1*5" accepts 100 through its
                            ' first digit and 205 through its third. With one side "#", only the
                            ' other side is compared.
                            Case 1
                                If (Not String.Equals(swcbyte1.Substring(0, 1), "#")) AndAlso _
                                    (Not String.Equals(swcbyte1.Substring(2, 1), "#")) Then
                                    If (String.Equals(sbyte1.Substring(0, 1), swcbyte1.Substring(0, 1))) OrElse _
                                        (String.Equals(sbyte1.Substring(2, 1), swcbyte1.Substring(2, 1))) Then
                                    Else
                                        bOK = False
                                    End If
                                Else
                                    If String.Equals(swcbyte1.Substring(0, 1), "#") AndAlso _
                                        String.Equals(swcbyte1.Substring(2, 1), "#") Then
                                    Else
                                        If Not String.Equals(swcbyte1.Substring(0, 1), "#") Then
                                            If Not String.Equals(sbyte1.Substring(0, 1), swcbyte1.Substring(0, 1)) Then
                                                bOK = False
                                            End If
                                        Else
                                            If Not String.Equals(sbyte1.Substring(2, 1), swcbyte1.Substring(2, 1)) Then
                                                bOK = False
                                            End If
                                        End If
                                    End If
                                End If
                                
                            ' "xy*" compares the octet's first two digits: "25*" matches 25 and
                            ' 250 to 255. "1#*" compares only the first digit, so it matches 10,
                            ' 150 and 199.
                            Case 2
                                If (Not String.Equals(swcbyte1.Substring(0, 1), "#")) AndAlso _
                                    (Not String.Equals(swcbyte1.Substring(1, 1), "#")) Then
                                    If String.Equals(sbyte1.Substring(0, 2), swcbyte1.Substring(0, 2)) Then
                                    Else
                                        bOK = False
                                    End If
                                Else
                                    If String.Equals(swcbyte1.Substring(0, 1), "#") AndAlso _
                                        String.Equals(swcbyte1.Substring(1, 1), "#") Then
                                    Else
                                        If Not String.Equals(swcbyte1.Substring(0, 1), "#") Then
                                            If Not String.Equals(sbyte1.Substring(0, 1), swcbyte1.Substring(0, 1)) Then
                                                bOK = False
                                            End If
                                        Else
                                            If Not String.Equals(sbyte1.Substring(1, 1), swcbyte1.Substring(1, 1)) Then
                                                bOK = False
                                            End If
                                        End If
                                    End If
                                End If
                                
                        End Select
                End Select

            ElseIf sbyte1.Length <> swcbyte1.Length Then
                bOK = False
            Else
                ' Pieces without "*" compare digit by digit, with "#" accepting any digit; the
                ' lengths were already forced equal above. Example: "1#2" matches 102 and 192.
                For i = 0 To swcbyte1.Length - 1
                    sstr = sbyte1.Substring(i, 1)
                    shold = swcbyte1.Substring(i, 1)
                    If (Not String.Equals(sstr, shold)) AndAlso (Not String.Equals(shold, "#")) Then
                        bOK = False
                        Exit For
                    End If
                Next
            End If
            
            ' The second octet is examined only while the first matched. Each later piece follows
            ' the same rules as the first.
            If bOK Then
                ichar = swcbyte2.IndexOf("*", 0)
                If ichar >= 0 Then
                    Select Case swcbyte2.Length
                        Case 2
                            Select Case ichar
                                Case 0
                                    If String.Equals(swcbyte2.Substring(1, 1), "#") Then
                                    Else
                                        ' "*d" compares against the octet's last digit whatever
                                        ' its length, so "*0" in the second piece matches 0, 10
                                        ' and 250.
                                        If Not String.Equals(sbyte2.Substring(sbyte2.Length - 1, 1), swcbyte2.Substring(1, 1)) Then
                                            bOK = False
                                        End If
                                    End If
                                Case 1
                                    If String.Equals(swcbyte2.Substring(0, 1), "#") Then
                                    Else
                                        If Not String.Equals(sbyte2.Substring(0, 1), swcbyte2.Substring(0, 1)) Then
                                            bOK = False
                                        End If
                                    End If
                            End Select
                        Case 3
                            Select Case ichar
                                Case 0
                                    If (Not String.Equals(swcbyte2.Substring(1, 1), "#")) AndAlso _
                                        (Not String.Equals(swcbyte2.Substring(2, 1), "#")) Then
                                        If String.Equals(sbyte2.Substring(1, 2), swcbyte2.Substring(1, 2)) Then
                                        Else
                                            bOK = False
                                        End If
                                    Else
                                        If String.Equals(swcbyte2.Substring(1, 1), "#") AndAlso _
                                            String.Equals(swcbyte2.Substring(2, 1), "#") Then
                                        Else
                                            If Not String.Equals(swcbyte2.Substring(1, 1), "#") Then
                                                If Not String.Equals(sbyte2.Substring(1, 1), swcbyte2.Substring(1, 1)) Then
                                                    bOK = False
                                                End If
                                            Else
                                                If Not String.Equals(sbyte2.Substring(2, 1), swcbyte2.Substring(2, 1)) Then
                                                    bOK = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    
                                Case 1
                                    If (Not String.Equals(swcbyte2.Substring(0, 1), "#")) AndAlso _
                                        (Not String.Equals(swcbyte2.Substring(2, 1), "#")) Then
                                        If (String.Equals(sbyte2.Substring(0, 1), swcbyte2.Substring(0, 1))) OrElse _
                                            (String.Equals(sbyte2.Substring(2, 1), swcbyte2.Substring(2, 1))) Then
                                        Else
                                            bOK = False
                                        End If
                                    Else
                                        If String.Equals(swcbyte2.Substring(0, 1), "#") AndAlso _
                                            String.Equals(swcbyte2.Substring(2, 1), "#") Then
                                        Else
                                            If Not String.Equals(swcbyte2.Substring(0, 1), "#") Then
                                                If Not String.Equals(sbyte2.Substring(0, 1), swcbyte2.Substring(0, 1)) Then
                                                    bOK = False
                                                End If
                                            Else
                                                If Not String.Equals(sbyte2.Substring(2, 1), swcbyte2.Substring(2, 1)) Then
                                                    bOK = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    
                                Case 2
                                    If (Not String.Equals(swcbyte2.Substring(0, 1), "#")) AndAlso _
                                        (Not String.Equals(swcbyte2.Substring(1, 1), "#")) Then
                                        If String.Equals(sbyte2.Substring(0, 2), swcbyte2.Substring(0, 2)) Then
                                        Else
                                            bOK = False
                                        End If
                                    Else
                                        If String.Equals(swcbyte2.Substring(0, 1), "#") AndAlso _
                                            String.Equals(swcbyte2.Substring(1, 1), "#") Then
                                        Else
                                            If Not String.Equals(swcbyte2.Substring(0, 1), "#") Then
                                                If Not String.Equals(sbyte2.Substring(0, 1), swcbyte2.Substring(0, 1)) Then
                                                    bOK = False
                                                End If
                                            Else
                                                If Not String.Equals(sbyte2.Substring(1, 1), swcbyte2.Substring(1, 1)) Then
                                                    bOK = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    
                            End Select
                    End Select

                ElseIf sbyte2.Length <> swcbyte2.Length Then
                    bOK = False
                Else
                    ' Examples for the second piece: 168 matches only 168, and 16# matches 160 to
                    ' 169.
                    For i = 0 To swcbyte2.Length - 1
                        sstr = sbyte2.Substring(i, 1)
                        shold = swcbyte2.Substring(i, 1)
                        If (Not String.Equals(sstr, shold)) AndAlso (Not String.Equals(shold, "#")) Then
                            bOK = False
                            Exit For
                        End If
                    Next
                End If
            End If
            
            ' Third octet, reached only if the first two matched.
            If bOK Then
                ichar = swcbyte3.IndexOf("*", 0)
                If ichar >= 0 Then
                    Select Case swcbyte3.Length
                        Case 2
                            Select Case ichar
                                Case 0
                                    If String.Equals(swcbyte3.Substring(1, 1), "#") Then
                                    Else
                                        If Not String.Equals(sbyte3.Substring(sbyte3.Length - 1, 1), swcbyte3.Substring(1, 1)) Then
                                            bOK = False
                                        End If
                                    End If
                                Case 1
                                    If String.Equals(swcbyte3.Substring(0, 1), "#") Then
                                    Else
                                        If Not String.Equals(sbyte3.Substring(0, 1), swcbyte3.Substring(0, 1)) Then
                                            bOK = False
                                        End If
                                    End If
                            End Select
                        Case 3
                            Select Case ichar
                                Case 0
                                    If (Not String.Equals(swcbyte3.Substring(1, 1), "#")) AndAlso _
                                        (Not String.Equals(swcbyte3.Substring(2, 1), "#")) Then
                                        If String.Equals(sbyte3.Substring(1, 2), swcbyte3.Substring(1, 2)) Then
                                        Else
                                            bOK = False
                                        End If
                                    Else
                                        If String.Equals(swcbyte3.Substring(1, 1), "#") AndAlso _
                                            String.Equals(swcbyte3.Substring(2, 1), "#") Then
                                        Else
                                            If Not String.Equals(swcbyte3.Substring(1, 1), "#") Then
                                                If Not String.Equals(sbyte3.Substring(1, 1), swcbyte3.Substring(1, 1)) Then
                                                    bOK = False
                                                End If
                                            Else
                                                If Not String.Equals(sbyte3.Substring(2, 1), swcbyte3.Substring(2, 1)) Then
                                                    bOK = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    
                                Case 1
                                    If (Not String.Equals(swcbyte3.Substring(0, 1), "#")) AndAlso _
                                        (Not String.Equals(swcbyte3.Substring(2, 1), "#")) Then
                                        If (String.Equals(sbyte3.Substring(0, 1), swcbyte3.Substring(0, 1))) OrElse _
                                            (String.Equals(sbyte3.Substring(2, 1), swcbyte3.Substring(2, 1))) Then
                                        Else
                                            bOK = False
                                        End If
                                    Else
                                        If String.Equals(swcbyte3.Substring(0, 1), "#") AndAlso _
                                            String.Equals(swcbyte3.Substring(2, 1), "#") Then
                                        Else
                                            If Not String.Equals(swcbyte3.Substring(0, 1), "#") Then
                                                If Not String.Equals(sbyte3.Substring(0, 1), swcbyte3.Substring(0, 1)) Then
                                                    bOK = False
                                                End If
                                            Else
                                                If Not String.Equals(sbyte3.Substring(2, 1), swcbyte3.Substring(2, 1)) Then
                                                    bOK = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    
                                Case 2
                                    If (Not String.Equals(swcbyte3.Substring(0, 1), "#")) AndAlso _
                                        (Not String.Equals(swcbyte3.Substring(1, 1), "#")) Then
                                        ' Same first-two-digit rule in the third piece: "19*"
                                        ' matches 19 and 190 to 199.
                                        If String.Equals(sbyte3.Substring(0, 2), swcbyte3.Substring(0, 2)) Then
                                        Else
                                            bOK = False
                                        End If
                                    Else
                                        If String.Equals(swcbyte3.Substring(0, 1), "#") AndAlso _
                                            String.Equals(swcbyte3.Substring(1, 1), "#") Then
                                        Else
                                            If Not String.Equals(swcbyte3.Substring(0, 1), "#") Then
                                                If Not String.Equals(sbyte3.Substring(0, 1), swcbyte3.Substring(0, 1)) Then
                                                    bOK = False
                                                End If
                                            Else
                                                If Not String.Equals(sbyte3.Substring(1, 1), swcbyte3.Substring(1, 1)) Then
                                                    bOK = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    
                            End Select
                    End Select

                ElseIf sbyte3.Length <> swcbyte3.Length Then
                    bOK = False
                Else
                    For i = 0 To swcbyte3.Length - 1
                        sstr = sbyte3.Substring(i, 1)
                        shold = swcbyte3.Substring(i, 1)
                        If (Not String.Equals(sstr, shold)) AndAlso (Not String.Equals(shold, "#")) Then
                            bOK = False
                            Exit For
                        End If
                    Next
                End If
            End If
            
            ' Last octet. The result is whatever bOK holds after it, which is True only if all
            ' four pieces matched.
            If bOK Then
                ichar = swcbyte4.IndexOf("*", 0)
                If ichar >= 0 Then
                    Select Case swcbyte4.Length
                        Case 2
                            Select Case ichar
                                Case 0
                                    If String.Equals(swcbyte4.Substring(1, 1), "#") Then
                                    Else
                                        If Not String.Equals(sbyte4.Substring(sbyte4.Length - 1, 1), swcbyte4.Substring(1, 1)) Then
                                            bOK = False
                                        End If
                                    End If
                                Case 1
                                    If String.Equals(swcbyte4.Substring(0, 1), "#") Then
                                    Else
                                        If Not String.Equals(sbyte4.Substring(0, 1), swcbyte4.Substring(0, 1)) Then
                                            bOK = False
                                        End If
                                    End If
                            End Select
                        Case 3
                            Select Case ichar
                                Case 0
                                    If (Not String.Equals(swcbyte4.Substring(1, 1), "#")) AndAlso _
                                        (Not String.Equals(swcbyte4.Substring(2, 1), "#")) Then
                                        If String.Equals(sbyte4.Substring(1, 2), swcbyte4.Substring(1, 2)) Then
                                        Else
                                            bOK = False
                                        End If
                                    Else
                                        If String.Equals(swcbyte4.Substring(1, 1), "#") AndAlso _
                                            String.Equals(swcbyte4.Substring(2, 1), "#") Then
                                        Else
                                            If Not String.Equals(swcbyte4.Substring(1, 1), "#") Then
                                                If Not String.Equals(sbyte4.Substring(1, 1), swcbyte4.Substring(1, 1)) Then
                                                    bOK = False
                                                End If
                                            Else
                                                If Not String.Equals(sbyte4.Substring(2, 1), swcbyte4.Substring(2, 1)) Then
                                                    bOK = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    
                                Case 1
                                    If (Not String.Equals(swcbyte4.Substring(0, 1), "#")) AndAlso _
                                        (Not String.Equals(swcbyte4.Substring(2, 1), "#")) Then
                                        If (String.Equals(sbyte4.Substring(0, 1), swcbyte4.Substring(0, 1))) OrElse _
                                            (String.Equals(sbyte4.Substring(2, 1), swcbyte4.Substring(2, 1))) Then
                                        Else
                                            bOK = False
                                        End If
                                    Else
                                        If String.Equals(swcbyte4.Substring(0, 1), "#") AndAlso _
                                            String.Equals(swcbyte4.Substring(2, 1), "#") Then
                                        Else
                                            If Not String.Equals(swcbyte4.Substring(0, 1), "#") Then
                                                If Not String.Equals(sbyte4.Substring(0, 1), swcbyte4.Substring(0, 1)) Then
                                                    bOK = False
                                                End If
                                            Else
                                                If Not String.Equals(sbyte4.Substring(2, 1), swcbyte4.Substring(2, 1)) Then
                                                    bOK = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    
                                Case 2
                                    If (Not String.Equals(swcbyte4.Substring(0, 1), "#")) AndAlso _
                                        (Not String.Equals(swcbyte4.Substring(1, 1), "#")) Then
                                        If String.Equals(sbyte4.Substring(0, 2), swcbyte4.Substring(0, 2)) Then
                                        Else
                                            bOK = False
                                        End If
                                    Else
                                        If String.Equals(swcbyte4.Substring(0, 1), "#") AndAlso _
                                            String.Equals(swcbyte4.Substring(1, 1), "#") Then
                                        Else
                                            If Not String.Equals(swcbyte4.Substring(0, 1), "#") Then
                                                If Not String.Equals(sbyte4.Substring(0, 1), swcbyte4.Substring(0, 1)) Then
                                                    bOK = False
                                                End If
                                            Else
                                                If Not String.Equals(sbyte4.Substring(1, 1), swcbyte4.Substring(1, 1)) Then
                                                    bOK = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    
                            End Select
                    End Select

                ElseIf sbyte4.Length <> swcbyte4.Length Then
                    bOK = False
                Else
                    For i = 0 To swcbyte4.Length - 1
                        sstr = sbyte4.Substring(i, 1)
                        shold = swcbyte4.Substring(i, 1)
                        If (Not String.Equals(sstr, shold)) AndAlso (Not String.Equals(shold, "#")) Then
                            bOK = False
                            Exit For
                        End If
                    Next
                End If
            End If
            
            Return bOK
            
        Catch ex As Exception
            ' Any exception, such as from a Nothing argument, shows the message when errMsgOn is
            ' set, and the result is False.
            If errMsgOn Then
                Dim sDecryptRef As String
                Dim sMsg As String
                sMsg = "kLf\BKu^=SagghHb_EpMqQj;`vrw\kXBzUfTNxH?=wrxF]I;og]<IId`;@VAeO`[]"
                MessageBox.Show(modRegOps.Decrypt(sMsg, String.Empty, String.Empty, sDecryptRef) & _
                                    ex.Message)
            End If
            
            Return (False)
        End Try
    End Function
    
End Module
