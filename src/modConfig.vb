' Writes the messenger's settings to configFile as tagged text. Every tag is the result of hash on
' a fixed literal, and nearly every value goes through Encrypt. SaveConfig first reads any
' existing file and cuts out the section for the mode that is not running. It then recreates the
' file with the shared header, a section for the current mode rebuilt from memory, and that
' preserved section, always placing the server section before the client section. Values come from
' module-level state shared with the rest of the program. Reading the file back needs the same
' hashed tags, the same Encrypt key argument per field and the same comma order.
Imports System.Text
Imports System.IO
Partial Module modConfig
    ''' <summary>
    ''' Returns True only after the whole document has been written and both streams closed.
    ''' Building or writing failures set False. A failure opening the file also yields False,
    ''' because the outer Catch assigns nothing and a Boolean function result starts as False.
    ''' serverMode picks which section is rebuilt from memory. The other section is carried over as
    ''' the text read from the old file, or written as an empty open and close pair.
    ''' </summary>
    Friend Function SaveConfig() As Boolean
        ' Whole text of the existing file, kept after the read so the inner Catch can write it
        ' back if building the new document fails.
        Dim currConfigStr As String
        ' sKey is the last argument of every Encrypt call and of the default-name Decrypt; xStr1,
        ' xStr2 and sKey1 are passed only to the three message Decrypt calls.
        Dim xStr1, xStr2, sStr, sKey1, sKey As String
        Dim fs As FileStream
        ' y holds where the opening section tag was found in the old text and x where the closing
        ' one was; IndexOf gives -1 when a tag is absent.
        Dim x, y As Integer
        '----------------------
        Dim sb1 As StringBuilder
        ' sb3 accumulates the entire new document, while sb1 is rebuilt for each comma separated
        ' layout block.
        Dim sb3 As StringBuilder
        ' The two mode section tags are used both to search the old text and to write the new one.
        ' If the literal or hash changes, existing files no longer match and the preserved section
        ' is replaced by an empty pair.
        Dim tagLocalClient As String = hash("<LocalClient>")
        Dim tagLocalClient_ As String = hash("</LocalClient>")
        Dim tagLocalServer As String = hash("<LocalServer>")
        Dim tagLocalServer_ As String = hash("</LocalServer>")
        ' Slice of the old file holding the other mode's full section, opening and closing tags
        ' included. It stays empty when there is no file, no such section or a read error, and the
        ' writer then emits an empty pair.
        Dim currCfgStr As String
        '----------------------
        Dim tagSim As String = hash("<SimpleInstantMessenger>")
        Dim tagSim_ As String = hash("</SimpleInstantMessenger>")
        Dim tagAppName As String = hash("<AppName>")
        Dim tagAppName_ As String = hash("</AppName>")
        Dim tagVersion As String = hash("<AppVersion>")
        Dim tagVersion_ As String = hash("</AppVersion>")
        Dim tagAppPass As String = hash("<AppPass>")
        Dim tagAppPass_ As String = hash("</AppPass>")
        Dim tagLastRunMode As String = hash("<LastRunMode>")
        Dim tagLastRunMode_ As String = hash("</LastRunMode>")
        Dim tagLeft As String = hash("<LeftPos>")
        Dim tagLeft_ As String = hash("</LeftPos>")
        Dim tagTop As String = hash("<TopPos>")
        Dim tagTop_ As String = hash("</TopPos>")
        Dim tagPassHint As String = hash("<PassHint>")
        Dim tagPassHint_ As String = hash("</PassHint>")
        '----------------------
        Dim tagSvrListIndex As String = hash("<ServerListIndex>")
        Dim tagSvrListIndex_ As String = hash("</ServerListIndex>")
        Dim tagName As String = hash("<Name>")
        Dim tagName_ As String = hash("</Name>")
        Dim tagPass As String = hash("<Pass>")
        Dim tagPass_ As String = hash("</Pass>")
        Dim tagHostName As String = hash("<HostName>")
        Dim tagHostName_ As String = hash("</HostName>")
        Dim tagIP As String = hash("<IP>")
        Dim tagIP_ As String = hash("</IP>")
        Dim tagPort As String = hash("<Port>")
        Dim tagPort_ As String = hash("</Port>")
        Dim tagMaxLimit As String = hash("<MaxLimit>")
        Dim tagMaxLimit_ As String = hash("</MaxLimit>")
        Dim tagMsgDispLimit As String = hash("<MsgDispLimit>")
        Dim tagMsgDispLimit_ As String = hash("</MsgDispLimit>")
        Dim tagStatDispLimit As String = hash("<StatDispLimit>")
        Dim tagStatDispLimit_ As String = hash("</StatDispLimit>")
        Dim tagChatListOnly As String = hash("<ChatListOnly>")
        Dim tagChatListOnly_ As String = hash("</ChatListOnly>")
        Dim tagMsgEncrypt As String = hash("<MsgEncrypt>")
        Dim tagMsgEncrypt_ As String = hash("</MsgEncrypt>")
        '----------------------
        Dim tagWinPos As String = hash("<WinPos>")
        Dim tagWinPos_ As String = hash("</WinPos>")
        Dim tagMessage As String = hash("<Message>")
        Dim tagMessage_ As String = hash("</Message>")
        Dim tagStatDispPos As String = hash("<StatusDispPos>")
        Dim tagStatDispPos_ As String = hash("</StatusDispPos>")
        Dim tagChatDispPos As String = hash("<ChatDispPos>")
        Dim tagChatDispPos_ As String = hash("</ChatDispPos>")
        Dim tagOnlineDispPos As String = hash("<OnlineDispPos>")
        Dim tagOnlineDispPos_ As String = hash("</OnlineDispPos>")
        Dim tagAccListPos As String = hash("<AccListPos>")
        Dim tagAccListPos_ As String = hash("</AccListPos>")
        Dim tagConListPos As String = hash("<ConListPos>")
        Dim tagConListPos_ As String = hash("</ConListPos>")
        Dim tagMsgDispPos As String = hash("<MsgDispPos>")
        Dim tagMsgDispPos_ As String = hash("</MsgDispPos>")
        Dim tagSelSvrPos As String = hash("<SelSvrPos>")
        Dim tagSelSvrPos_ As String = hash("</SelSvrPos>")
        '----------------------
        Dim tagPrefs As String = hash("<Preferences>")
        Dim tagPrefs_ As String = hash("</Preferences>")
        Dim tagAccessPrefs As String = hash("<AccessPrefs>")
        Dim tagAccessPrefs_ As String = hash("</AccessPrefs>")
        Dim tagAcceptFlagEnable As String = hash("<AcceptListEnable>")
        Dim tagAcceptFlagEnable_ As String = hash("</AcceptListEnable>")
        Dim tagRefuseFlagEnable As String = hash("<RefuseListEnable>")
        Dim tagRefuseFlagEnable_ As String = hash("</RefuseListEnable>")
        Dim tagAcceptList As String = hash("<AcceptList>")
        Dim tagAcceptList_ As String = hash("</AcceptList>")
        Dim tagEntry As String = hash("<Entry>")
        Dim tagEntry_ As String = hash("</Entry>")
        Dim tagFrIP As String = hash("<FrIP>")
        Dim tagFrIP_ As String = hash("</FrIP>")
        Dim tagToIP As String = hash("<ToIP>")
        Dim tagToIP_ As String = hash("</ToIP>")
        Dim tagEntryOpt As String = hash("<EntryOpt>")
        Dim tagEntryOpt_ As String = hash("</EntryOpt>")
        Dim tagRefuseList As String = hash("<RefuseList>")
        Dim tagRefuseList_ As String = hash("</RefuseList>")
        '----------------------
        Dim tagServerList As String = hash("<ServerList>")
        Dim tagServerList_ As String = hash("</ServerList>")
        Dim tagServer As String = hash("<Server>")
        Dim tagServer_ As String = hash("</Server>")
        Dim tagLoginName As String = hash("<LoginName>")
        Dim tagLoginName_ As String = hash("</LoginName>")
        '----------------------

        Try
            ' Cleared first so that a missing file, an empty file or a failed read all lead to
            ' writing an empty section pair for the other mode.
            currCfgStr = String.Empty
            ' The old file is read here, before the write stream below opens it with
            ' FileMode.Create and truncates it. After that point the preserved section could not
            ' be recovered.
            If File.Exists(configFile) Then
                ' An exception while opening here, or while creating the reader, happens outside
                ' the inner Try, so control jumps to the outer Catch and nothing is written.
                fs = New FileStream(configFile, FileMode.Open)
                Dim sr As StreamReader = New StreamReader(fs)
                Try
                    ' A zero length file skips the search, so currCfgStr stays empty and the other
                    ' mode's section is written as an empty pair.
                    If fs.Length > 0 Then
                        currConfigStr = sr.ReadToEnd
                        ' In server mode the client section is kept, and in client mode the server
                        ' section; the section for the running mode is always rebuilt from memory
                        ' below.
                        If serverMode Then
                            y = currConfigStr.IndexOf(tagLocalClient, 0)
                            x = currConfigStr.IndexOf(tagLocalClient_, 0)
                            ' Accepts the match only when the opening tag exists and the closing
                            ' tag starts after its end. A missing closing tag, a closing tag
                            ' before the opening one, or nothing between the tags leaves
                            ' currCfgStr empty. Only the first occurrence of each tag is
                            ' considered.
                            If y >= 0 AndAlso x > (y + tagLocalClient.Length) Then
                                ' The length runs from the start of the opening tag to the end of
                                ' the closing tag. Example: opening tag at 100, closing tag at 300
                                ' with length 21 gives 300 + 21 - 100 = 221 characters, covering
                                ' indexes 100 through 320.
                                currCfgStr = currConfigStr.Substring(y, (x + tagLocalClient_.Length) - y)
                            End If
                        Else
                            ' Same extraction, mirrored for the server section when running as a
                            ' client.
                            y = currConfigStr.IndexOf(tagLocalServer, 0)
                            x = currConfigStr.IndexOf(tagLocalServer_, 0)
                            If y >= 0 AndAlso x > (y + tagLocalServer.Length) Then
                                currCfgStr = currConfigStr.Substring(y, (x + tagLocalServer_.Length) - y)
                            End If
                        End If
                    End If
                    ' Reader and stream are closed on success so the file is released before it is
                    ' reopened for writing; the Catch repeats the same closes on the failure path.
                    If sr IsNot Nothing Then
                        sr.Close()
                        sr = Nothing
                    End If
                    If fs IsNot Nothing Then
                        fs.Close()
                        fs = Nothing
                    End If
                Catch ex1 As Exception
                    ' On a read failure the streams are released and, when errMsgOn is set, a
                    ' message is shown. Execution then continues to rewrite the file anyway, with
                    ' whatever currCfgStr held at the moment of failure.
                    If sr IsNot Nothing Then
                        sr.Close()
                        sr = Nothing
                    End If
                    If fs IsNot Nothing Then
                        fs.Close()
                        fs = Nothing
                    End If
                    ' The message starts with the result of Decrypt on a fixed string with xStr1
                    ' as its last argument, followed by the exception text.
                    If (errMsgOn = True) Then _
                    MessageBox.Show(Decrypt(";QNOvlxzUF[IXN]SEE;X[=uPKVEKmKYLK\[KQpPkZnNlo[vrVHwAEMYjRWFkADclU]h[", String.Empty, String.Empty, xStr1) + ex1.Message)
                End Try
            End If
            ' FileMode.Create creates the file or truncates an existing one, so from here the old
            ' content exists only in currConfigStr and currCfgStr.
            fs = New FileStream(configFile, FileMode.Create)
            ' The writer must be closed before fs so its buffered text is flushed into the file.
            Dim sw As StreamWriter = New StreamWriter(fs)
            Try
                ' The whole document is assembled in memory and written in one call at the end, so
                ' a failure while building writes none of the new content.
                sb3 = New StringBuilder
                '---------------------
                sb3.Append(tagSim)
                '-----
                If appName.Trim.Length = 0 Then _
                appName = Decrypt("eIopmZ]DubgNLx@JEe[zYfTnaD`Ya?xYOc]?[LLFesdxgco]R[", String.Empty, String.Empty, sKey)
                ' A blank appName is first replaced by a fixed decrypted default. appName and
                ' appVersion are the only values encrypted with appPass as the third argument;
                ' every other field uses homeSite. Decoding these two therefore depends on
                ' appPass, which is itself stored just below, encrypted with homeSite.
                sStr = Encrypt(appName, String.Empty, appPass, sKey)
                sb3.Append(tagAppName)
                sb3.Append(sStr)
                sb3.Append(tagAppName_)
                '-----
                If appVersion.Trim.Length = 0 Then appVersion = gsVersion
                ' A blank appVersion falls back to gsVersion before it is stored.
                sStr = Encrypt(appVersion, String.Empty, appPass, sKey)
                sb3.Append(tagVersion)
                sb3.Append(sStr)
                sb3.Append(tagVersion_)
                '-----
                sb3.Append(tagLeft)
                ' leftPos and topPos are written as plain ToString text with no Encrypt call, as
                ' is lastRunMode below.
                sb3.Append(leftPos.ToString)
                sb3.Append(tagLeft_)
                sb3.Append(tagTop)
                sb3.Append(topPos.ToString)
                sb3.Append(tagTop_)
                '-----
                sStr = Encrypt(passHint, String.Empty, homeSite, sKey)
                ' passHint and appPass use homeSite as the key argument, the same one used by
                ' every remaining field in the document.
                sb3.Append(tagPassHint)
                sb3.Append(sStr)
                sb3.Append(tagPassHint_)
                '-----
                sStr = Encrypt(appPass, String.Empty, homeSite, sKey)
                sb3.Append(tagAppPass)
                sb3.Append(sStr)
                sb3.Append(tagAppPass_)
                '-----
                sb3.Append(tagLastRunMode)
                ' lastRunMode is stored unencrypted through ToString, so its saved text is
                ' whatever its type produces.
                sb3.Append(lastRunMode.ToString)
                sb3.Append(tagLastRunMode_)
                '----------------------
                '----------------------
                If serverMode Then
                    ' The server section is built from memory only when running as server. It
                    ' holds the local identity fields, limits and flags, layout blocks, access
                    ' preferences, the remote server list and the selected index.
                    sb3.Append(tagLocalServer)
                    '-----
                    sStr = Encrypt(localServer.name, String.Empty, homeSite, sKey)
                    ' Each value is converted to text, encrypted and placed between its hashed
                    ' opening and closing tags; this three-append pattern repeats for every field
                    ' below.
                    sb3.Append(tagName)
                    sb3.Append(sStr)
                    sb3.Append(tagName_)
                    '-----
                    sStr = Encrypt(localServer.pass, String.Empty, homeSite, sKey)
                    sb3.Append(tagPass)
                    sb3.Append(sStr)
                    sb3.Append(tagPass_)
                    '-----
                    sStr = Encrypt(localServer.hostName, String.Empty, homeSite, sKey)
                    sb3.Append(tagHostName)
                    sb3.Append(sStr)
                    sb3.Append(tagHostName_)
                    '-----
                    sStr = Encrypt(localServer.IP.ToString, String.Empty, homeSite, sKey)
                    ' IP and port are stored through ToString, so their saved form is the text
                    ' those types produce.
                    sb3.Append(tagIP)
                    sb3.Append(sStr)
                    sb3.Append(tagIP_)
                    '-----
                    sStr = Encrypt(localServer.port.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagPort)
                    sb3.Append(sStr)
                    sb3.Append(tagPort_)
                    '-----
                    sStr = Encrypt(maxAcceptLimit.ToString, String.Empty, homeSite, sKey)
                    ' maxAcceptLimit is written only in the server section. The display limits,
                    ' chatListOnly and msgEncrypt that follow are written in both sections from
                    ' the same variables.
                    sb3.Append(tagMaxLimit)
                    sb3.Append(sStr)
                    sb3.Append(tagMaxLimit_)
                    '-----
                    sStr = Encrypt(msgDispLimit.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagMsgDispLimit)
                    sb3.Append(sStr)
                    sb3.Append(tagMsgDispLimit_)
                    '-----
                    sStr = Encrypt(statDispLimit.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagStatDispLimit)
                    sb3.Append(sStr)
                    sb3.Append(tagStatDispLimit_)
                    '-----
                    sStr = Encrypt(chatListOnly.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagChatListOnly)
                    sb3.Append(sStr)
                    sb3.Append(tagChatListOnly_)
                    '-----
                    sStr = Encrypt(msgEncrypt.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagMsgEncrypt)
                    sb3.Append(sStr)
                    sb3.Append(tagMsgEncrypt_)
                    '-----
                    sb1 = New StringBuilder
                    ' Server window layout holds 26 values, with svrListIndex among the sizes as
                    ' the twentieth value.
                    With sb1 ' win pos
                        .Append(svrMaxWin.ToString + ",")
                        .Append(svrLeft.ToString + ",")
                        .Append(svrTop.ToString + ",")
                        .Append(svrWidth.ToString + ",")
                        .Append(svrHeight.ToString + ",")
                        .Append(svrPanMainWidth.ToString + ",")
                        .Append(svrPanMainHeight.ToString + ",")
                        .Append(svrPanMsgWidth.ToString + ",")
                        .Append(svrPanMsgHeight.ToString + ",")
                        .Append(svrMsgDispWidth.ToString + ",")
                        .Append(svrMsgDispHeight.ToString + ",")
                        .Append(svrMsgDispWW.ToString + ",")
                        .Append(svrMsgInputWidth.ToString + ",")
                        .Append(svrMsgInputHeight.ToString + ",")
                        .Append(svrMsgInputWW.ToString + ",")
                        .Append(svrPanSelWidth.ToString + ",")
                        .Append(svrPanSelHeight.ToString + ",")
                        .Append(svrPanStatWidth.ToString + ",")
                        .Append(svrPanStatHeight.ToString + ",")
                        .Append(svrListIndex.ToString + ",")
                        .Append(svrPanListWidth.ToString + ",")
                        .Append(svrPanListHeight.ToString + ",")
                        .Append(svrChatWidth.ToString + ",")
                        .Append(svrChatHeight.ToString + ",")
                        .Append(svrOnlineWidth.ToString + ",")
                        .Append(svrOnlineHeight.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagWinPos)
                    sb3.Append(sStr)
                    sb3.Append(tagWinPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' Status list columns: three indexes followed by three widths, six values in
                    ' all.
                    With sb1 ' stat list col default
                        .Append(svrStatMsgIndex.ToString + ",")
                        .Append(svrStatTimeIndex.ToString + ",")
                        .Append(svrStatDateIndex.ToString + ",")
                        .Append(svrStatMsgWidth.ToString + ",")
                        .Append(svrStatTimeWidth.ToString + ",")
                        .Append(svrStatDateWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagStatDispPos)
                    sb3.Append(sStr)
                    sb3.Append(tagStatDispPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' Chat list columns: six indexes, then six widths in the same column order,
                    ' twelve values.
                    With sb1 ' chat list col default
                        .Append(svrChatUsrNameIndex.ToString + ",")
                        .Append(svrChatUsrHostIndex.ToString + ",")
                        .Append(svrChatUsrIPIndex.ToString + ",")
                        .Append(svrChatSvrNameIndex.ToString + ",")
                        .Append(svrChatSvrHostIndex.ToString + ",")
                        .Append(svrChatSvrIPIndex.ToString + ",")
                        .Append(svrChatUsrNameWidth.ToString + ",")
                        .Append(svrChatUsrHostWidth.ToString + ",")
                        .Append(svrChatUsrIPWidth.ToString + ",")
                        .Append(svrChatSvrNameWidth.ToString + ",")
                        .Append(svrChatSvrHostWidth.ToString + ",")
                        .Append(svrChatSvrIPWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagChatDispPos)
                    sb3.Append(sStr)
                    sb3.Append(tagChatDispPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' Online list columns: seven indexes starting with the flag column, then six
                    ' widths with no flag width, thirteen values.
                    With sb1 ' online list col default
                        .Append(svrOnlineFlagIndex.ToString + ",")
                        .Append(svrOnlineUsrNameIndex.ToString + ",")
                        .Append(svrOnlineUsrHostIndex.ToString + ",")
                        .Append(svrOnlineUsrIPIndex.ToString + ",")
                        .Append(svrOnlineSvrNameIndex.ToString + ",")
                        .Append(svrOnlineSvrHostIndex.ToString + ",")
                        .Append(svrOnlineSvrIPIndex.ToString + ",")
                        .Append(svrOnlineUsrNameWidth.ToString + ",")
                        .Append(svrOnlineUsrHostWidth.ToString + ",")
                        .Append(svrOnlineUsrIPWidth.ToString + ",")
                        .Append(svrOnlineSvrNameWidth.ToString + ",")
                        .Append(svrOnlineSvrHostWidth.ToString + ",")
                        .Append(svrOnlineSvrIPWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagOnlineDispPos)
                    sb3.Append(sStr)
                    sb3.Append(tagOnlineDispPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' Server access list layout: maximized flag, position and size,
                    ' accessListWidth, then accept and refuse column values. It totals 26 values
                    ' against 21 in the client block, so each section must be read with its own
                    ' order.
                    With sb1 ' acc list col default
                        .Append(accListMaxWin.ToString + ",")
                        .Append(accListLeft.ToString + ",")
                        .Append(accListTop.ToString + ",")
                        .Append(accListWidth.ToString + ",")
                        .Append(accListHeight.ToString + ",")
                        .Append(accessListWidth.ToString + ",")
                        .Append(accFrIPIndex.ToString + ",")
                        .Append(accToIPIndex.ToString + ",")
                        .Append(accHostIndex.ToString + ",")
                        .Append(accTypeIndex.ToString + ",")
                        .Append(accFrIPIndex.ToString + ",")
                        .Append(accToIPIndex.ToString + ",")
                        .Append(accHostIndex.ToString + ",")
                        .Append(accTypeIndex.ToString + ",")
                        .Append(accFrIPWidth.ToString + ",")
                        .Append(accToIPWidth.ToString + ",")
                        .Append(accHostWidth.ToString + ",")
                        .Append(accTypeWidth.ToString + ",")
                        .Append(refFrIPIndex.ToString + ",")
                        .Append(refToIPIndex.ToString + ",")
                        .Append(refHostIndex.ToString + ",")
                        .Append(refTypeIndex.ToString + ",")
                        .Append(refFrIPWidth.ToString + ",")
                        .Append(refToIPWidth.ToString + ",")
                        .Append(refHostWidth.ToString + ",")
                        .Append(refTypeWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagAccListPos)
                    sb3.Append(sStr)
                    sb3.Append(tagAccListPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' Server connection list layout: five window values, five column indexes and
                    ' five widths, 15 values. The client block omits the maximized flag and the
                    ' type and run-as columns, leaving 10.
                    With sb1 ' con list col default
                        .Append(conListMaxWin.ToString + ",")
                        .Append(conListLeft.ToString + ",")
                        .Append(conListTop.ToString + ",")
                        .Append(conListWidth.ToString + ",")
                        .Append(conListHeight.ToString + ",")
                        .Append(conListTypeIndex.ToString + ",")
                        .Append(conListNameIndex.ToString + ",")
                        .Append(conListHostIndex.ToString + ",")
                        .Append(conListIPIndex.ToString + ",")
                        .Append(conListRunAsIndex.ToString + ",")
                        .Append(conListTypeWidth.ToString + ",")
                        .Append(conListNameWidth.ToString + ",")
                        .Append(conListHostWidth.ToString + ",")
                        .Append(conListIPWidth.ToString + ",")
                        .Append(conListRunAsWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagConListPos)
                    sb3.Append(sStr)
                    sb3.Append(tagConListPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' Message display layout, written only in the server section. It holds 31
                    ' values: five window values, panel positions and sizes, display sizes, the
                    ' two WW values, then six column indexes and six widths.
                    With sb1 ' msg disp default
                        .Append(msgDispMaxWin.ToString + ",")
                        .Append(msgDispLeft.ToString + ",")
                        .Append(msgDispTop.ToString + ",")
                        .Append(msgDispWidth.ToString + ",")
                        .Append(msgDispHeight.ToString + ",")
                        .Append(msgDispPanListX.ToString + ",")
                        .Append(msgDispPanListY.ToString + ",")
                        .Append(msgDispPanSelX.ToString + ",")
                        .Append(msgDispPanSelY.ToString + ",")
                        .Append(msgDispPanListWidth.ToString + ",")
                        .Append(msgDispPanListHeight.ToString + ",")
                        .Append(msgDispPanSelWidth.ToString + ",")
                        .Append(msgDispPanSelHeight.ToString + ",")
                        .Append(msgDispSenderWidth.ToString + ",")
                        .Append(msgDispSenderHeight.ToString + ",")
                        .Append(msgDispDisplayWidth.ToString + ",")
                        .Append(msgDispDisplayHeight.ToString + ",")
                        .Append(msgDispSelMsgWW.ToString + ",")
                        .Append(msgDispReplyWW.ToString + ",")
                        .Append(msgDispUsrNameIndex.ToString + ",")
                        .Append(msgDispUsrHostIndex.ToString + ",")
                        .Append(msgDispUsrIPIndex.ToString + ",")
                        .Append(msgDispSvrNameIndex.ToString + ",")
                        .Append(msgDispSvrHostIndex.ToString + ",")
                        .Append(msgDispSvrIPIndex.ToString + ",")
                        .Append(msgDispUsrNameWidth.ToString + ",")
                        .Append(msgDispUsrHostWidth.ToString + ",")
                        .Append(msgDispUsrIPWidth.ToString + ",")
                        .Append(msgDispSvrNameWidth.ToString + ",")
                        .Append(msgDispSvrHostWidth.ToString + ",")
                        .Append(msgDispSvrIPWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagMsgDispPos)
                    sb3.Append(sStr)
                    sb3.Append(tagMsgDispPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' Server-select window: maximized flag, position, size and list width, six
                    ' values; the client block omits the maximized flag and has five.
                    With sb1 ' sel svr default
                        .Append(selSvrMaxWin.ToString + ",")
                        .Append(selSvrLeft.ToString + ",")
                        .Append(selSvrTop.ToString + ",")
                        .Append(selSvrWidth.ToString + ",")
                        .Append(selSvrHeight.ToString + ",")
                        .Append(selSvrListWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagSelSvrPos)
                    sb3.Append(sStr)
                    sb3.Append(tagSelSvrPos_)
                    '-----
                    sb3.Append(tagPrefs)
                    sb3.Append(tagAccessPrefs)
                    '---------------------
                    sStr = Encrypt(serverPrefs.accessPrefs.acceptListEnable.ToString, String.Empty, homeSite, sKey)
                    ' The enable flags are stored as their ToString text before encryption.
                    sb3.Append(tagAcceptFlagEnable)
                    sb3.Append(sStr)
                    sb3.Append(tagAcceptFlagEnable_)
                    '-----
                    sStr = Encrypt(serverPrefs.accessPrefs.refuseListEnable.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagRefuseFlagEnable)
                    sb3.Append(sStr)
                    sb3.Append(tagRefuseFlagEnable_)
                    '-----
                    '-----
                    sb3.Append(tagAcceptList)
                    ' A Nothing list still gets its open and close tags with no entries, so a
                    ' reader sees an empty list rather than a missing element.
                    If serverPrefs.accessPrefs.acceptList IsNot Nothing Then
                        ' Each entry stores the trimmed from-IP, to-IP and host name plus
                        ' entryOpt, in that order. Leading and trailing spaces on the three
                        ' strings are therefore not kept across a save.
                        For i As Integer = 0 To serverPrefs.accessPrefs.acceptList.Length - 1
                            sb3.Append(tagEntry)
                            '-----
                            sStr = Encrypt(serverPrefs.accessPrefs.acceptList(i).frIP.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagFrIP)
                            sb3.Append(sStr)
                            sb3.Append(tagFrIP_)
                            '-----
                            sStr = Encrypt(serverPrefs.accessPrefs.acceptList(i).toIP.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagToIP)
                            sb3.Append(sStr)
                            sb3.Append(tagToIP_)
                            '-----
                            sStr = Encrypt(serverPrefs.accessPrefs.acceptList(i).hostName.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagHostName)
                            sb3.Append(sStr)
                            sb3.Append(tagHostName_)
                            '-----
                            sStr = Encrypt(serverPrefs.accessPrefs.acceptList(i).entryOpt.ToString, String.Empty, homeSite, sKey)
                            sb3.Append(tagEntryOpt)
                            sb3.Append(sStr)
                            sb3.Append(tagEntryOpt_)
                            '-----
                            sb3.Append(tagEntry_)
                        Next
                    End If
                    sb3.Append(tagAcceptList_)
                    '-----
                    sb3.Append(tagRefuseList)
                    ' The refuse list mirrors the accept list field for field with the same
                    ' tagEntry and field tags; only the enclosing AcceptList or RefuseList tags
                    ' tell the two apart.
                    If serverPrefs.accessPrefs.refuseList IsNot Nothing Then
                        For i As Integer = 0 To serverPrefs.accessPrefs.refuseList.Length - 1
                            sb3.Append(tagEntry)
                            '-----
                            sStr = Encrypt(serverPrefs.accessPrefs.refuseList(i).frIP.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagFrIP)
                            sb3.Append(sStr)
                            sb3.Append(tagFrIP_)
                            '-----
                            sStr = Encrypt(serverPrefs.accessPrefs.refuseList(i).toIP.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagToIP)
                            sb3.Append(sStr)
                            sb3.Append(tagToIP_)
                            '-----
                            sStr = Encrypt(serverPrefs.accessPrefs.refuseList(i).hostName.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagHostName)
                            sb3.Append(sStr)
                            sb3.Append(tagHostName_)
                            '-----
                            sStr = Encrypt(serverPrefs.accessPrefs.refuseList(i).entryOpt.ToString, String.Empty, homeSite, sKey)
                            sb3.Append(tagEntryOpt)
                            sb3.Append(sStr)
                            sb3.Append(tagEntryOpt_)
                            '-----
                            sb3.Append(tagEntry_)
                        Next
                    End If
                    sb3.Append(tagRefuseList_)
                    '-----
                    sb3.Append(tagAccessPrefs_)
                    sb3.Append(tagPrefs_)
                    '---------------------
                    sb3.Append(tagServerList)
                    ' The section rebuilt now records remoteServerList as it is at save time. The
                    ' preserved section keeps the list as it was when that mode last saved.
                    If remoteServerList IsNot Nothing Then
                        For i As Integer = 0 To remoteServerList.Length - 1
                            ' Entries with an empty name are skipped, so the saved list can be
                            ' shorter than the array. Each kept entry stores name, login name,
                            ' password, host name, IP and port.
                            If remoteServerList(i).name.Length > 0 Then
                                sb3.Append(tagServer)
                                '-----
                                sStr = Encrypt(remoteServerList(i).name, String.Empty, homeSite, sKey)
                                sb3.Append(tagName)
                                sb3.Append(sStr)
                                sb3.Append(tagName_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).loginName, String.Empty, homeSite, sKey)
                                sb3.Append(tagLoginName)
                                sb3.Append(sStr)
                                sb3.Append(tagLoginName_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).pass, String.Empty, homeSite, sKey)
                                sb3.Append(tagPass)
                                sb3.Append(sStr)
                                sb3.Append(tagPass_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).hostName, String.Empty, homeSite, sKey)
                                sb3.Append(tagHostName)
                                sb3.Append(sStr)
                                sb3.Append(tagHostName_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).IP.ToString, String.Empty, homeSite, sKey)
                                sb3.Append(tagIP)
                                sb3.Append(sStr)
                                sb3.Append(tagIP_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).port.ToString, String.Empty, homeSite, sKey)
                                sb3.Append(tagPort)
                                sb3.Append(sStr)
                                sb3.Append(tagPort_)
                                '-----
                                sb3.Append(tagServer_)
                            End If
                        Next
                    End If
                    ' The ServerList tags are written even when remoteServerList is Nothing,
                    ' giving an empty list element.
                    sb3.Append(tagServerList_)
                    '---------------------
                    sStr = Encrypt(remoteServerIndex.ToString, String.Empty, homeSite, sKey)
                    ' remoteServerIndex is written as it stands in memory, after the list element
                    ' has closed.
                    sb3.Append(tagSvrListIndex)
                    sb3.Append(sStr)
                    sb3.Append(tagSvrListIndex_)
                    '-----
                    sb3.Append(tagLocalServer_)
                    '---------------------
                    If currCfgStr.Length > 0 Then
                        ' The client section from the old file is appended unchanged after the
                        ' server section. With nothing preserved, an empty client pair is written
                        ' so the element always exists.
                        sb3.Append(currCfgStr)
                    Else
                        sb3.Append(tagLocalClient)
                        sb3.Append(tagLocalClient_)
                    End If
                Else
                    ' In client mode the preserved server section goes first, so the file order
                    ' stays server then client whichever mode saved last.
                    If currCfgStr.Length > 0 Then
                        sb3.Append(currCfgStr)
                    Else
                        sb3.Append(tagLocalServer)
                        sb3.Append(tagLocalServer_)
                    End If
                    '-----
                    sb3.Append(tagLocalClient)
                    '-----
                    sStr = Encrypt(msgDispLimit.ToString, String.Empty, homeSite, sKey)
                    ' The client section starts directly with the display limits and flags; it has
                    ' no local identity fields such as name, password, host, IP or port.
                    sb3.Append(tagMsgDispLimit)
                    sb3.Append(sStr)
                    sb3.Append(tagMsgDispLimit_)
                    '-----
                    sStr = Encrypt(statDispLimit.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagStatDispLimit)
                    sb3.Append(sStr)
                    sb3.Append(tagStatDispLimit_)
                    '-----
                    sStr = Encrypt(chatListOnly.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagChatListOnly)
                    sb3.Append(sStr)
                    sb3.Append(tagChatListOnly_)
                    '-----
                    sStr = Encrypt(msgEncrypt.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagMsgEncrypt)
                    sb3.Append(sStr)
                    sb3.Append(tagMsgEncrypt_)
                    '-----
                    sb1 = New StringBuilder
                    ' Client window layout uses the same 26-value order as the server block,
                    ' reading the cli variables instead of the svr ones.
                    With sb1 ' win pos
                        .Append(cliMaxWin.ToString + ",")
                        .Append(cliLeft.ToString + ",")
                        .Append(cliTop.ToString + ",")
                        .Append(cliWidth.ToString + ",")
                        .Append(cliHeight.ToString + ",")
                        .Append(cliPanMainWidth.ToString + ",")
                        .Append(cliPanMainHeight.ToString + ",")
                        .Append(cliPanMsgWidth.ToString + ",")
                        .Append(cliPanMsgHeight.ToString + ",")
                        .Append(cliMsgDispWidth.ToString + ",")
                        .Append(cliMsgDispHeight.ToString + ",")
                        .Append(cliMsgDispWW.ToString + ",")
                        .Append(cliMsgInputWidth.ToString + ",")
                        .Append(cliMsgInputHeight.ToString + ",")
                        .Append(cliMsgInputWW.ToString + ",")
                        .Append(cliPanSelWidth.ToString + ",")
                        .Append(cliPanSelHeight.ToString + ",")
                        .Append(cliPanStatWidth.ToString + ",")
                        .Append(cliPanStatHeight.ToString + ",")
                        .Append(cliListIndex.ToString + ",")
                        .Append(cliPanListWidth.ToString + ",")
                        .Append(cliPanListHeight.ToString + ",")
                        .Append(cliChatWidth.ToString + ",")
                        .Append(cliChatHeight.ToString + ",")
                        .Append(cliOnlineWidth.ToString + ",")
                        .Append(cliOnlineHeight.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagWinPos)
                    sb3.Append(sStr)
                    sb3.Append(tagWinPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' The client status, chat and online column blocks follow the same six, twelve
                    ' and thirteen value orders as their server counterparts.
                    With sb1 ' stat list col default
                        .Append(cliStatMsgIndex.ToString + ",")
                        .Append(cliStatTimeIndex.ToString + ",")
                        .Append(cliStatDateIndex.ToString + ",")
                        .Append(cliStatMsgWidth.ToString + ",")
                        .Append(cliStatTimeWidth.ToString + ",")
                        .Append(cliStatDateWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagStatDispPos)
                    sb3.Append(sStr)
                    sb3.Append(tagStatDispPos_)
                    '-----
                    sb1 = New StringBuilder
                    With sb1 ' chat list col default
                        .Append(cliChatUsrNameIndex.ToString + ",")
                        .Append(cliChatUsrHostIndex.ToString + ",")
                        .Append(cliChatUsrIPIndex.ToString + ",")
                        .Append(cliChatSvrNameIndex.ToString + ",")
                        .Append(cliChatSvrHostIndex.ToString + ",")
                        .Append(cliChatSvrIPIndex.ToString + ",")
                        .Append(cliChatUsrNameWidth.ToString + ",")
                        .Append(cliChatUsrHostWidth.ToString + ",")
                        .Append(cliChatUsrIPWidth.ToString + ",")
                        .Append(cliChatSvrNameWidth.ToString + ",")
                        .Append(cliChatSvrHostWidth.ToString + ",")
                        .Append(cliChatSvrIPWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagChatDispPos)
                    sb3.Append(sStr)
                    sb3.Append(tagChatDispPos_)
                    '-----
                    sb1 = New StringBuilder
                    With sb1 ' online list col default
                        .Append(cliOnlineFlagIndex.ToString + ",")
                        .Append(cliOnlineUsrNameIndex.ToString + ",")
                        .Append(cliOnlineUsrHostIndex.ToString + ",")
                        .Append(cliOnlineUsrIPIndex.ToString + ",")
                        .Append(cliOnlineSvrNameIndex.ToString + ",")
                        .Append(cliOnlineSvrHostIndex.ToString + ",")
                        .Append(cliOnlineSvrIPIndex.ToString + ",")
                        .Append(cliOnlineUsrNameWidth.ToString + ",")
                        .Append(cliOnlineUsrHostWidth.ToString + ",")
                        .Append(cliOnlineUsrIPWidth.ToString + ",")
                        .Append(cliOnlineSvrNameWidth.ToString + ",")
                        .Append(cliOnlineSvrHostWidth.ToString + ",")
                        .Append(cliOnlineSvrIPWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagOnlineDispPos)
                    sb3.Append(sStr)
                    sb3.Append(tagOnlineDispPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' The client access list block reads the same acc and ref variables as the
                    ' server block. It holds 21 values: position and size, accessListWidth, then
                    ' accept indexes, accept widths, refuse indexes and refuse widths, four each.
                    With sb1 ' acc list col default
                        .Append(accListLeft.ToString + ",")
                        .Append(accListTop.ToString + ",")
                        .Append(accListWidth.ToString + ",")
                        .Append(accListHeight.ToString + ",")
                        .Append(accessListWidth.ToString + ",")
                        .Append(accFrIPIndex.ToString + ",")
                        .Append(accToIPIndex.ToString + ",")
                        .Append(accHostIndex.ToString + ",")
                        .Append(accTypeIndex.ToString + ",")
                        .Append(accFrIPWidth.ToString + ",")
                        .Append(accToIPWidth.ToString + ",")
                        .Append(accHostWidth.ToString + ",")
                        .Append(accTypeWidth.ToString + ",")
                        .Append(refFrIPIndex.ToString + ",")
                        .Append(refToIPIndex.ToString + ",")
                        .Append(refHostIndex.ToString + ",")
                        .Append(refTypeIndex.ToString + ",")
                        .Append(refFrIPWidth.ToString + ",")
                        .Append(refToIPWidth.ToString + ",")
                        .Append(refHostWidth.ToString + ",")
                        .Append(refTypeWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagAccListPos)
                    sb3.Append(sStr)
                    sb3.Append(tagAccListPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' Client connection list: position and size, then name, host and IP indexes,
                    ' then their widths.
                    With sb1 ' con list col default
                        .Append(conListLeft.ToString + ",")
                        .Append(conListTop.ToString + ",")
                        .Append(conListWidth.ToString + ",")
                        .Append(conListHeight.ToString + ",")
                        .Append(conListNameIndex.ToString + ",")
                        .Append(conListHostIndex.ToString + ",")
                        .Append(conListIPIndex.ToString + ",")
                        .Append(conListNameWidth.ToString + ",")
                        .Append(conListHostWidth.ToString + ",")
                        .Append(conListIPWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagConListPos)
                    sb3.Append(sStr)
                    sb3.Append(tagConListPos_)
                    '-----
                    sb1 = New StringBuilder
                    ' Client server-select window: position, size and list width, five values.
                    With sb1 ' sel svr default
                        .Append(selSvrLeft.ToString + ",")
                        .Append(selSvrTop.ToString + ",")
                        .Append(selSvrWidth.ToString + ",")
                        .Append(selSvrHeight.ToString + ",")
                        .Append(selSvrListWidth.ToString)
                    End With
                    sStr = Encrypt(sb1.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagSelSvrPos)
                    sb3.Append(sStr)
                    sb3.Append(tagSelSvrPos_)
                    '-----
                    sb3.Append(tagPrefs)
                    ' Client access preferences come from clientPrefs rather than serverPrefs, but
                    ' use exactly the same tags and entry layout.
                    sb3.Append(tagAccessPrefs)
                    '---------------------
                    sStr = Encrypt(clientPrefs.accessPrefs.acceptListEnable.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagAcceptFlagEnable)
                    sb3.Append(sStr)
                    sb3.Append(tagAcceptFlagEnable_)
                    '-----
                    sStr = Encrypt(clientPrefs.accessPrefs.refuseListEnable.ToString, String.Empty, homeSite, sKey)
                    sb3.Append(tagRefuseFlagEnable)
                    sb3.Append(sStr)
                    sb3.Append(tagRefuseFlagEnable_)
                    '-----
                    '-----
                    sb3.Append(tagAcceptList)
                    If clientPrefs.accessPrefs.acceptList IsNot Nothing Then
                        For i As Integer = 0 To clientPrefs.accessPrefs.acceptList.Length - 1
                            sb3.Append(tagEntry)
                            '-----
                            sStr = Encrypt(clientPrefs.accessPrefs.acceptList(i).frIP.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagFrIP)
                            sb3.Append(sStr)
                            sb3.Append(tagFrIP_)
                            '-----
                            sStr = Encrypt(clientPrefs.accessPrefs.acceptList(i).toIP.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagToIP)
                            sb3.Append(sStr)
                            sb3.Append(tagToIP_)
                            '-----
                            sStr = Encrypt(clientPrefs.accessPrefs.acceptList(i).hostName.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagHostName)
                            sb3.Append(sStr)
                            sb3.Append(tagHostName_)
                            '-----
                            sStr = Encrypt(clientPrefs.accessPrefs.acceptList(i).entryOpt.ToString, String.Empty, homeSite, sKey)
                            sb3.Append(tagEntryOpt)
                            sb3.Append(sStr)
                            sb3.Append(tagEntryOpt_)
                            '-----
                            sb3.Append(tagEntry_)
                        Next
                    End If
                    sb3.Append(tagAcceptList_)
                    '-----
                    sb3.Append(tagRefuseList)
                    If clientPrefs.accessPrefs.refuseList IsNot Nothing Then
                        For i As Integer = 0 To clientPrefs.accessPrefs.refuseList.Length - 1
                            sb3.Append(tagEntry)
                            '-----
                            sStr = Encrypt(clientPrefs.accessPrefs.refuseList(i).frIP.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagFrIP)
                            sb3.Append(sStr)
                            sb3.Append(tagFrIP_)
                            '-----
                            sStr = Encrypt(clientPrefs.accessPrefs.refuseList(i).toIP.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagToIP)
                            sb3.Append(sStr)
                            sb3.Append(tagToIP_)
                            '-----
                            sStr = Encrypt(clientPrefs.accessPrefs.refuseList(i).hostName.Trim, String.Empty, homeSite, sKey)
                            sb3.Append(tagHostName)
                            sb3.Append(sStr)
                            sb3.Append(tagHostName_)
                            '-----
                            sStr = Encrypt(clientPrefs.accessPrefs.refuseList(i).entryOpt.ToString, String.Empty, homeSite, sKey)
                            sb3.Append(tagEntryOpt)
                            sb3.Append(sStr)
                            sb3.Append(tagEntryOpt_)
                            '-----
                            sb3.Append(tagEntry_)
                        Next
                    End If
                    sb3.Append(tagRefuseList_)
                    '-----
                    sb3.Append(tagAccessPrefs_)
                    sb3.Append(tagPrefs_)
                    '---------------------
                    sb3.Append(tagServerList)
                    ' The same remote server list as in the server section, from the same array
                    ' with the same empty-name skip rule.
                    If remoteServerList IsNot Nothing Then
                        For i As Integer = 0 To remoteServerList.Length - 1
                            If remoteServerList(i).name.Length > 0 Then
                                sb3.Append(tagServer)
                                '-----
                                sStr = Encrypt(remoteServerList(i).name, String.Empty, homeSite, sKey)
                                sb3.Append(tagName)
                                sb3.Append(sStr)
                                sb3.Append(tagName_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).loginName, String.Empty, homeSite, sKey)
                                sb3.Append(tagLoginName)
                                sb3.Append(sStr)
                                sb3.Append(tagLoginName_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).pass, String.Empty, homeSite, sKey)
                                sb3.Append(tagPass)
                                sb3.Append(sStr)
                                sb3.Append(tagPass_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).hostName, String.Empty, homeSite, sKey)
                                sb3.Append(tagHostName)
                                sb3.Append(sStr)
                                sb3.Append(tagHostName_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).IP.ToString, String.Empty, homeSite, sKey)
                                sb3.Append(tagIP)
                                sb3.Append(sStr)
                                sb3.Append(tagIP_)
                                '-----
                                sStr = Encrypt(remoteServerList(i).port.ToString, String.Empty, homeSite, sKey)
                                sb3.Append(tagPort)
                                sb3.Append(sStr)
                                sb3.Append(tagPort_)
                                '-----
                                sb3.Append(tagServer_)
                            End If
                        Next
                    End If
                    sb3.Append(tagServerList_)
                    '---------------------
                    sStr = Encrypt(remoteServerIndex.ToString, String.Empty, homeSite, sKey)
                    ' The selected remote server index is the last field of the client section,
                    ' just before its closing tag.
                    sb3.Append(tagSvrListIndex)
                    sb3.Append(sStr)
                    sb3.Append(tagSvrListIndex_)
                    '-----
                    sb3.Append(tagLocalClient_)
                End If
                '---------------------
                currCfgStr = String.Empty
                '-----
                sb3.Append(tagSim_)
                ' The assembled document is written in one call, with the root closing tag
                ' appended last.
                sw.Write(sb3.ToString)
                ' The writer is closed before the file stream so its buffered text reaches the
                ' file first.
                If sw IsNot Nothing Then
                    sw.Close()
                    sw = Nothing
                End If
                If fs IsNot Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
                ' True is set only after both closes, so a failure while flushing or closing still
                ' ends in the Catch with False.
                SaveConfig = True
            Catch ex1 As Exception
                ' On a failure while building or writing, the old text read earlier is written
                ' back into the truncated file. The previous settings survive a failed save
                ' whenever the earlier read succeeded.
                sw.Write(currConfigStr)
                If sw IsNot Nothing Then
                    sw.Close()
                    sw = Nothing
                End If
                If fs IsNot Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
                ' The message is Decrypt of a fixed string with xStr2, followed by the exception
                ' text, and is shown only when errMsgOn is True.
                If (errMsgOn = True) Then
                    MessageBox.Show(Decrypt("taDDU>>q=vRjR=DWwtO=Sa?OtZUblbVJ<ticqY?@>dBzavt[?SFHXsMTFBcQsG^iGqqtyZ=]W[", String.Empty, String.Empty, xStr2) + ex1.Message)
                End If
                ' False tells the caller the new settings were not saved, even when the old text
                ' was written back.
                SaveConfig = False
            End Try
        Catch ex1 As Exception
            ' Reached when opening or creating the file fails outside the inner handlers. Nothing
            ' is written, the result stays False, and a message decrypted with sKey1 is shown when
            ' errMsgOn is True.
            If (errMsgOn = True) Then _
            MessageBox.Show(Decrypt("vAdG\XJqssUlidoq]LkF_io^vDCnxjUAjqI^mA]xPrTrmdsINLXIt^^RJf<]O[", String.Empty, String.Empty, sKey1) + ex1.Message)
        End Try
    End Function

End Module
