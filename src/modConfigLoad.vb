Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Net

Partial Module modConfig

    ' Reads back from configFile what SaveConfig writes for the current mode (serverMode).
    ' A missing or unreadable value keeps its default. False when the file is missing or
    ' can't be read.
    Friend Function LoadConfig() As Boolean
        Dim sAll As String
        Dim sSection, sHead, sList As String

        Try
            If Not File.Exists(configFile) Then Return False
            sAll = File.ReadAllText(configFile)
        Catch ex As Exception
            Return False
        End Try

        ' The section is picked by serverMode, so a file saved only in the other mode has no
        ' matching section and the load fails here. Nothing has been assigned yet at this point,
        ' so every setting keeps its current value.
        sSection = TagText(sAll, If(serverMode, "LocalServer", "LocalClient"))
        If sSection Is Nothing Then Return False

        ' The section's own values stand before its access preferences and server list.
        Dim iPrefs As Integer = sSection.IndexOf(Hash("<Preferences>"), StringComparison.Ordinal)
        ' Later TagValue calls search for their tag's first occurrence, so the head is cut off at
        ' the hashed Preferences marker. That keeps a Name, Pass, HostName, IP or Port inside a
        ' server entry from being read as the section's own value. Without the marker, the whole
        ' section is searched.
        sHead = If(iPrefs >= 0, sSection.Substring(0, iPrefs), sSection)

        ' The identity, network and accept-limit values exist only for the server.
        If serverMode Then
            ReadValues(TagValue(sHead, "Name"), Sub(v) localServer.name = v)
            ReadValues(TagValue(sHead, "Pass"), Sub(v) localServer.pass = v)
            ReadValues(TagValue(sHead, "HostName"), Sub(v) localServer.hostName = v)
            ' IPAddress.Parse throws on text that is not an address. ReadValues catches this, so
            ' localServer.IP keeps its previous value.
            ReadValues(TagValue(sHead, "IP"), Sub(v) localServer.IP = IPAddress.Parse(v))
            ' With Option Strict Off, the string is converted to the field's type on assignment. A
            ' non-numeric port therefore throws inside the setter, and the old port stays.
            ReadValues(TagValue(sHead, "Port"), Sub(v) localServer.port = v)
            ReadValues(TagValue(sHead, "MaxLimit"), Sub(v) maxAcceptLimit = v)
        End If
        ' These four display and message settings are read in both modes.
        ReadValues(TagValue(sHead, "MsgDispLimit"), Sub(v) msgDispLimit = v)
        ReadValues(TagValue(sHead, "StatDispLimit"), Sub(v) statDispLimit = v)
        ReadValues(TagValue(sHead, "ChatListOnly"), Sub(v) chatListOnly = v)
        ReadValues(TagValue(sHead, "MsgEncrypt"), Sub(v) msgEncrypt = v)

        If serverMode Then
            ' Each setter takes the comma-separated part at its own position. The order here must
            ' match the order in which the values were written. A shorter saved list leaves the
            ' trailing fields at their defaults, and extra parts are ignored.
            ReadValues(TagValue(sHead, "WinPos"), _
                Sub(v) svrMaxWin = v, Sub(v) svrLeft = v, Sub(v) svrTop = v, Sub(v) svrWidth = v, Sub(v) svrHeight = v, _
                Sub(v) svrPanMainWidth = v, Sub(v) svrPanMainHeight = v, Sub(v) svrPanMsgWidth = v, Sub(v) svrPanMsgHeight = v, _
                Sub(v) svrMsgDispWidth = v, Sub(v) svrMsgDispHeight = v, Sub(v) svrMsgDispWW = v, _
                Sub(v) svrMsgInputWidth = v, Sub(v) svrMsgInputHeight = v, Sub(v) svrMsgInputWW = v, _
                Sub(v) svrPanSelWidth = v, Sub(v) svrPanSelHeight = v, Sub(v) svrPanStatWidth = v, Sub(v) svrPanStatHeight = v, _
                Sub(v) svrListIndex = v, Sub(v) svrPanListWidth = v, Sub(v) svrPanListHeight = v, _
                Sub(v) svrChatWidth = v, Sub(v) svrChatHeight = v, Sub(v) svrOnlineWidth = v, Sub(v) svrOnlineHeight = v)
            ' Three column indexes are followed by the same three columns' widths.
            ReadValues(TagValue(sHead, "StatusDispPos"), _
                Sub(v) svrStatMsgIndex = v, Sub(v) svrStatTimeIndex = v, Sub(v) svrStatDateIndex = v, _
                Sub(v) svrStatMsgWidth = v, Sub(v) svrStatTimeWidth = v, Sub(v) svrStatDateWidth = v)
            ReadValues(TagValue(sHead, "ChatDispPos"), _
                Sub(v) svrChatUsrNameIndex = v, Sub(v) svrChatUsrHostIndex = v, Sub(v) svrChatUsrIPIndex = v, _
                Sub(v) svrChatSvrNameIndex = v, Sub(v) svrChatSvrHostIndex = v, Sub(v) svrChatSvrIPIndex = v, _
                Sub(v) svrChatUsrNameWidth = v, Sub(v) svrChatUsrHostWidth = v, Sub(v) svrChatUsrIPWidth = v, _
                Sub(v) svrChatSvrNameWidth = v, Sub(v) svrChatSvrHostWidth = v, Sub(v) svrChatSvrIPWidth = v)
            ' The online list has one more leading index, a flag column, before the user and
            ' server columns. The index and width blocks follow it in the same order.
            ReadValues(TagValue(sHead, "OnlineDispPos"), Sub(v) svrOnlineFlagIndex = v, _
                Sub(v) svrOnlineUsrNameIndex = v, Sub(v) svrOnlineUsrHostIndex = v, Sub(v) svrOnlineUsrIPIndex = v, _
                Sub(v) svrOnlineSvrNameIndex = v, Sub(v) svrOnlineSvrHostIndex = v, Sub(v) svrOnlineSvrIPIndex = v, _
                Sub(v) svrOnlineUsrNameWidth = v, Sub(v) svrOnlineUsrHostWidth = v, Sub(v) svrOnlineUsrIPWidth = v, _
                Sub(v) svrOnlineSvrNameWidth = v, Sub(v) svrOnlineSvrHostWidth = v, Sub(v) svrOnlineSvrIPWidth = v)
            ' SaveConfig writes the four accept-list indexes twice.
            ReadValues(TagValue(sHead, "AccListPos"), _
                Sub(v) accListMaxWin = v, Sub(v) accListLeft = v, Sub(v) accListTop = v, Sub(v) accListWidth = v, _
                Sub(v) accListHeight = v, Sub(v) accessListWidth = v, _
                Sub(v) accFrIPIndex = v, Sub(v) accToIPIndex = v, Sub(v) accHostIndex = v, Sub(v) accTypeIndex = v, _
                Sub(v) accFrIPIndex = v, Sub(v) accToIPIndex = v, Sub(v) accHostIndex = v, Sub(v) accTypeIndex = v, _
                Sub(v) accFrIPWidth = v, Sub(v) accToIPWidth = v, Sub(v) accHostWidth = v, Sub(v) accTypeWidth = v, _
                Sub(v) refFrIPIndex = v, Sub(v) refToIPIndex = v, Sub(v) refHostIndex = v, Sub(v) refTypeIndex = v, _
                Sub(v) refFrIPWidth = v, Sub(v) refToIPWidth = v, Sub(v) refHostWidth = v, Sub(v) refTypeWidth = v)
            ReadValues(TagValue(sHead, "ConListPos"), _
                Sub(v) conListMaxWin = v, Sub(v) conListLeft = v, Sub(v) conListTop = v, Sub(v) conListWidth = v, _
                Sub(v) conListHeight = v, Sub(v) conListTypeIndex = v, Sub(v) conListNameIndex = v, _
                Sub(v) conListHostIndex = v, Sub(v) conListIPIndex = v, Sub(v) conListRunAsIndex = v, _
                Sub(v) conListTypeWidth = v, Sub(v) conListNameWidth = v, Sub(v) conListHostWidth = v, _
                Sub(v) conListIPWidth = v, Sub(v) conListRunAsWidth = v)
            ReadValues(TagValue(sHead, "MsgDispPos"), _
                Sub(v) msgDispMaxWin = v, Sub(v) msgDispLeft = v, Sub(v) msgDispTop = v, Sub(v) msgDispWidth = v, _
                Sub(v) msgDispHeight = v, Sub(v) msgDispPanListX = v, Sub(v) msgDispPanListY = v, _
                Sub(v) msgDispPanSelX = v, Sub(v) msgDispPanSelY = v, Sub(v) msgDispPanListWidth = v, _
                Sub(v) msgDispPanListHeight = v, Sub(v) msgDispPanSelWidth = v, Sub(v) msgDispPanSelHeight = v, _
                Sub(v) msgDispSenderWidth = v, Sub(v) msgDispSenderHeight = v, Sub(v) msgDispDisplayWidth = v, _
                Sub(v) msgDispDisplayHeight = v, Sub(v) msgDispSelMsgWW = v, Sub(v) msgDispReplyWW = v, _
                Sub(v) msgDispUsrNameIndex = v, Sub(v) msgDispUsrHostIndex = v, Sub(v) msgDispUsrIPIndex = v, _
                Sub(v) msgDispSvrNameIndex = v, Sub(v) msgDispSvrHostIndex = v, Sub(v) msgDispSvrIPIndex = v, _
                Sub(v) msgDispUsrNameWidth = v, Sub(v) msgDispUsrHostWidth = v, Sub(v) msgDispUsrIPWidth = v, _
                Sub(v) msgDispSvrNameWidth = v, Sub(v) msgDispSvrHostWidth = v, Sub(v) msgDispSvrIPWidth = v)
            ' The server-select window layout ends with the width of its list.
            ReadValues(TagValue(sHead, "SelSvrPos"), _
                Sub(v) selSvrMaxWin = v, Sub(v) selSvrLeft = v, Sub(v) selSvrTop = v, Sub(v) selSvrWidth = v, _
                Sub(v) selSvrHeight = v, Sub(v) selSvrListWidth = v)
        Else
            ' The client layout reads the same 26 positions as the server WinPos, but into the cli
            ' fields.
            ReadValues(TagValue(sHead, "WinPos"), _
                Sub(v) cliMaxWin = v, Sub(v) cliLeft = v, Sub(v) cliTop = v, Sub(v) cliWidth = v, Sub(v) cliHeight = v, _
                Sub(v) cliPanMainWidth = v, Sub(v) cliPanMainHeight = v, Sub(v) cliPanMsgWidth = v, Sub(v) cliPanMsgHeight = v, _
                Sub(v) cliMsgDispWidth = v, Sub(v) cliMsgDispHeight = v, Sub(v) cliMsgDispWW = v, _
                Sub(v) cliMsgInputWidth = v, Sub(v) cliMsgInputHeight = v, Sub(v) cliMsgInputWW = v, _
                Sub(v) cliPanSelWidth = v, Sub(v) cliPanSelHeight = v, Sub(v) cliPanStatWidth = v, Sub(v) cliPanStatHeight = v, _
                Sub(v) cliListIndex = v, Sub(v) cliPanListWidth = v, Sub(v) cliPanListHeight = v, _
                Sub(v) cliChatWidth = v, Sub(v) cliChatHeight = v, Sub(v) cliOnlineWidth = v, Sub(v) cliOnlineHeight = v)
            ReadValues(TagValue(sHead, "StatusDispPos"), _
                Sub(v) cliStatMsgIndex = v, Sub(v) cliStatTimeIndex = v, Sub(v) cliStatDateIndex = v, _
                Sub(v) cliStatMsgWidth = v, Sub(v) cliStatTimeWidth = v, Sub(v) cliStatDateWidth = v)
            ReadValues(TagValue(sHead, "ChatDispPos"), _
                Sub(v) cliChatUsrNameIndex = v, Sub(v) cliChatUsrHostIndex = v, Sub(v) cliChatUsrIPIndex = v, _
                Sub(v) cliChatSvrNameIndex = v, Sub(v) cliChatSvrHostIndex = v, Sub(v) cliChatSvrIPIndex = v, _
                Sub(v) cliChatUsrNameWidth = v, Sub(v) cliChatUsrHostWidth = v, Sub(v) cliChatUsrIPWidth = v, _
                Sub(v) cliChatSvrNameWidth = v, Sub(v) cliChatSvrHostWidth = v, Sub(v) cliChatSvrIPWidth = v)
            ReadValues(TagValue(sHead, "OnlineDispPos"), Sub(v) cliOnlineFlagIndex = v, _
                Sub(v) cliOnlineUsrNameIndex = v, Sub(v) cliOnlineUsrHostIndex = v, Sub(v) cliOnlineUsrIPIndex = v, _
                Sub(v) cliOnlineSvrNameIndex = v, Sub(v) cliOnlineSvrHostIndex = v, Sub(v) cliOnlineSvrIPIndex = v, _
                Sub(v) cliOnlineUsrNameWidth = v, Sub(v) cliOnlineUsrHostWidth = v, Sub(v) cliOnlineUsrIPWidth = v, _
                Sub(v) cliOnlineSvrNameWidth = v, Sub(v) cliOnlineSvrHostWidth = v, Sub(v) cliOnlineSvrIPWidth = v)
            ' Unlike the server form, this list has no MaxWin entry and the accept indexes appear
            ' once. Part 0 therefore lands in accListLeft.
            ReadValues(TagValue(sHead, "AccListPos"), _
                Sub(v) accListLeft = v, Sub(v) accListTop = v, Sub(v) accListWidth = v, Sub(v) accListHeight = v, _
                Sub(v) accessListWidth = v, _
                Sub(v) accFrIPIndex = v, Sub(v) accToIPIndex = v, Sub(v) accHostIndex = v, Sub(v) accTypeIndex = v, _
                Sub(v) accFrIPWidth = v, Sub(v) accToIPWidth = v, Sub(v) accHostWidth = v, Sub(v) accTypeWidth = v, _
                Sub(v) refFrIPIndex = v, Sub(v) refToIPIndex = v, Sub(v) refHostIndex = v, Sub(v) refTypeIndex = v, _
                Sub(v) refFrIPWidth = v, Sub(v) refToIPWidth = v, Sub(v) refHostWidth = v, Sub(v) refTypeWidth = v)
            ' The client connection list has only name, host and IP columns.
            ReadValues(TagValue(sHead, "ConListPos"), _
                Sub(v) conListLeft = v, Sub(v) conListTop = v, Sub(v) conListWidth = v, Sub(v) conListHeight = v, _
                Sub(v) conListNameIndex = v, Sub(v) conListHostIndex = v, Sub(v) conListIPIndex = v, _
                Sub(v) conListNameWidth = v, Sub(v) conListHostWidth = v, Sub(v) conListIPWidth = v)
            ' Five values are read, with no MaxWin in front.
            ReadValues(TagValue(sHead, "SelSvrPos"), _
                Sub(v) selSvrLeft = v, Sub(v) selSvrTop = v, Sub(v) selSvrWidth = v, Sub(v) selSvrHeight = v, _
                Sub(v) selSvrListWidth = v)
        End If

        ' Access-list preferences.
        Dim prefs As Preferences = If(serverMode, serverPrefs, clientPrefs)
        ' AccessPrefs is searched across the whole section, not just the head, because it lies
        ' past the Preferences marker.
        Dim sPrefs As String = TagText(sSection, "AccessPrefs")
        ' Preferences are applied only when both a target object and its saved text exist.
        If prefs IsNot Nothing AndAlso sPrefs IsNot Nothing Then
            ReadValues(TagValue(sPrefs, "AcceptListEnable"), Sub(v) prefs.accessPrefs.acceptListEnable = v)
            ReadValues(TagValue(sPrefs, "RefuseListEnable"), Sub(v) prefs.accessPrefs.refuseListEnable = v)
            ' A missing AcceptList or RefuseList tag, or one with no entries, sets the list to
            ' Nothing. Previously loaded entries are discarded rather than kept.
            prefs.accessPrefs.acceptList = ReadAccessList(TagText(sPrefs, "AcceptList"))
            prefs.accessPrefs.refuseList = ReadAccessList(TagText(sPrefs, "RefuseList"))
        End If

        ' Remote server list and its index.
        sList = TagText(sSection, "ServerList")
        ' Without a ServerList tag, remoteServerList keeps whatever it held before the call.
        If sList IsNot Nothing Then
            Dim servers As New List(Of ServerID)
            Dim iPos As Integer = 0
            ' iPos is passed by reference. Each call resumes after the previous closing tag, so
            ' the loop visits the Server entries in file order.
            Dim sServer As String = TagText(sList, "Server", iPos)
            Do While sServer IsNot Nothing
                Dim entry As New ServerID()
                ReadValues(TagValue(sServer, "Name"), Sub(v) entry.name = v)
                ReadValues(TagValue(sServer, "LoginName"), Sub(v) entry.loginName = v)
                ReadValues(TagValue(sServer, "Pass"), Sub(v) entry.pass = v)
                ReadValues(TagValue(sServer, "HostName"), Sub(v) entry.hostName = v)
                ReadValues(TagValue(sServer, "IP"), Sub(v) entry.IP = IPAddress.Parse(v))
                ReadValues(TagValue(sServer, "Port"), Sub(v) entry.port = v)
                ' Entries whose name is blank after trimming are dropped. Later indexes shift, and
                ' ServerListIndex counts positions in the filtered list.
                If entry.name.Trim().Length > 0 Then servers.Add(entry)
                sServer = TagText(sList, "Server", iPos)
            Loop
            ' An empty result is stored as Nothing, not as a zero-length array.
            remoteServerList = If(servers.Count > 0, servers.ToArray(), Nothing)
        End If
        ' For example, with three kept servers and a saved index of 3, the check below resets the
        ' index to -1. A saved index of 1 selects the second entry.
        ReadValues(TagValue(sSection, "ServerListIndex"), Sub(v) remoteServerIndex = v)
        If remoteServerList Is Nothing OrElse remoteServerIndex < 0 OrElse remoteServerIndex >= remoteServerList.Length Then
            remoteServerIndex = -1
            remoteServer = Nothing
        Else
            ' remoteServer is built as a new ServerID from the selected entry rather than assigned
            ' the array element itself.
            remoteServer = New ServerID(remoteServerList(remoteServerIndex))
        End If
        ' True means the file and section were found, even if some values were absent or
        ' unreadable.
        Return True
    End Function

    ' The text between Hash("<sTag>") and Hash("</sTag>") in sText, looked for from iStart,
    ' which is moved past the closing tag. Nothing when either tag is missing.
    Private Function TagText(ByVal sText As String, ByVal sTag As String, Optional ByRef iStart As Integer = 0) As String
        ' Tags are stored hashed, so both markers are hashed before searching.
        Dim sOpen As String = Hash("<" & sTag & ">")
        Dim sClose As String = Hash("</" & sTag & ">")
        ' The search is ordinal and starts at iStart, which lets callers step through repeated
        ' tags.
        Dim x As Integer = sText.IndexOf(sOpen, iStart, StringComparison.Ordinal)
        If x < 0 Then Return Nothing
        x += sOpen.Length
        ' The close tag is searched only after the content start. For example, with open length L
        ' and content "abc", x = L and y = L + 3.
        Dim y As Integer = sText.IndexOf(sClose, x, StringComparison.Ordinal)
        If y < 0 Then Return Nothing
        ' iStart moves only on success. A failed lookup returns Nothing and leaves the caller's
        ' position untouched, which ends the callers' loops.
        iStart = y + sClose.Length
        ' Adjacent tags give an empty string, not Nothing, so empty content still counts as
        ' present.
        Return sText.Substring(x, y - x)
    End Function

    ' The decrypted value of a tag, or Nothing.
    Private Function TagValue(ByVal sText As String, ByVal sTag As String) As String
        Dim sVal As String = TagText(sText, sTag)
        If sVal Is Nothing Then Return Nothing
        ' The raw tag text is passed through Decrypt with homeSite. A tag that is present always
        ' yields Decrypt's result, while an absent tag yields Nothing.
        Return Decrypt(sVal, String.Empty, homeSite)
    End Function

    ' Hands each comma-separated part of sValues to its setter, in order. A missing value, or
    ' one its setter can't take, keeps the default.
    Private Sub ReadValues(ByVal sValues As String, ByVal ParamArray setters() As Action(Of String))
        ' A missing value calls no setter, so every target keeps its current value.
        If sValues Is Nothing Then Exit Sub
        ' With one setter the value is not split, so a name or password containing commas arrives
        ' whole.
        Dim parts() As String = If(setters.Length = 1, New String() {sValues}, sValues.Split(","c))
        ' Only as many parts as setters are used. For example, "1,20,30" with five setters calls
        ' the first three, and the last two keep their defaults.
        For i As Integer = 0 To Math.Min(parts.Length, setters.Length) - 1
            ' Each setter gets its own Try, so one bad part does not stop the parts after it.
            Try
                setters(i)(parts(i))
            Catch ex As Exception
                ' Unreadable value: the default stays.
            End Try
        Next
    End Sub

    ' The entries of an access list section; Nothing when it holds none.
    Private Function ReadAccessList(ByVal sList As String) As clsAccessList()
        ' A missing section gives Nothing, the same as a section with no entries.
        If sList Is Nothing Then Return Nothing
        Dim entries As New List(Of clsAccessList)
        Dim iPos As Integer = 0
        ' As with the server list, the ByRef iPos walks the Entry tags one after another.
        Dim sEntry As String = TagText(sList, "Entry", iPos)
        Do While sEntry IsNot Nothing
            Dim entry As New clsAccessList()
            ReadValues(TagValue(sEntry, "FrIP"), Sub(v) entry.frIP = v)
            ReadValues(TagValue(sEntry, "ToIP"), Sub(v) entry.toIP = v)
            ReadValues(TagValue(sEntry, "HostName"), Sub(v) entry.hostName = v)
            ReadValues(TagValue(sEntry, "EntryOpt"), Sub(v) entry.entryOpt = v)
            ' Entries are kept even when every field failed to read, unlike server entries, which
            ' need a non-blank name.
            entries.Add(entry)
            sEntry = TagText(sList, "Entry", iPos)
        Loop
        ' An empty list is returned as Nothing.
        Return If(entries.Count > 0, entries.ToArray(), Nothing)
    End Function

End Module
