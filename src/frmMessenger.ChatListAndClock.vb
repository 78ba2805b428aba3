' Handles the messenger form's chat-list buttons, server selection and clock timer. Adding copies
' selected online-list rows into lvwChatList and appends a matching ID entry to both chatList and
' activeChatList. Removing deletes rows and compacts both arrays, so the list view and the two
' arrays must be kept in step. Entries are matched on six fields: name, host name, server name and
' server host name ignoring case, and IP and connect-to IP exactly. Server setup and dropdown
' selection share remoteServerIndex, which is -1 when no server is chosen, and both decide whether
' btnConnect is enabled and what labServerInfo shows; the Refresh calls after add and remove raise
' Invalidated, whose handler updates the chat-list buttons.
Option Explicit On 

Imports System
Imports System.Security
Imports System.Threading
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Net.Sockets
Imports System.Text

Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

    Private x As Boolean

    ''' <summary>
    ''' Adds each selected online-list row to the chat list unless a row with the same six fields is
    ''' already there. A row is added only when it also matches an entry in onlineList, because that
    ''' match supplies the ID stored in chatList and activeChatList. Selected rows with no
    ''' onlineList match are skipped silently. Any exception stops the remaining work and is shown
    ''' in a message box only when errMsgOn is set.
    ''' </summary>
    Private Sub btnAddToChat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddToChat.Click
        Try

            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim lvi As ListViewItem
            Dim lviClient As ListViewItem
            Dim ID As ID
            Dim itemFound As Boolean
            Dim itemCount As Integer

            Dim compareName As String
            Dim compareHostName As String
            Dim compareIP As String
            Dim compareServerName As String
            Dim compareServerHostName As String
            Dim compareConnectToIP As String

            Dim name As String
            Dim hostName As String
            Dim serverName As String
            Dim serverHostName As String
            Dim IP As String
            Dim connectToIP As String

            Dim nameColumn As Integer

            ' With no selection and exactly one online row, that row is selected so a single click
            ' adds it. With zero rows, or several rows and none selected, nothing is added.
            itemCount = lvwOnlineList.SelectedItems.Count

            If (lvwOnlineList.Items.Count = 1) AndAlso _
               (itemCount = 0) Then

                lvwOnlineList.Items.Item(0).Selected = True

                itemCount = 1

            End If

            If itemCount > 0 Then

                If onlineList IsNot Nothing Then

                    ' When chatListOnly is set the online list carries one extra leading column,
                    ' so the six fields start at sub-item 1 instead of 0. For example, name is
                    ' then read from SubItems(1) and connect-to IP from SubItems(6).
                    If chatListOnly Then
                        nameColumn = 1
                    Else
                        nameColumn = 0
                    End If

                    For i = 0 To (itemCount - 1)

                        itemFound = False

                        lviClient = lvwOnlineList.SelectedItems.Item(i)

                        ' Linear search of onlineList for the first entry whose six fields equal
                        ' the row's text. IP values are compared through ToString, so the row text
                        ' must match that exact form.
                        For j = 0 To (onlineList.Length - 1)

                            With onlineList(j)
                                compareName = .name
                                compareHostName = .hostName
                                compareIP = .IP.ToString
                                compareServerName = .serverName
                                compareServerHostName = .serverHostName
                                compareConnectToIP = .connectToIP.ToString
                            End With

                            With lviClient
                                name = .SubItems(nameColumn).Text
                                hostName = .SubItems(nameColumn + 1).Text
                                IP = .SubItems(nameColumn + 2).Text
                                serverName = .SubItems(nameColumn + 3).Text
                                serverHostName = .SubItems(nameColumn + 4).Text
                                connectToIP = .SubItems(nameColumn + 5).Text
                            End With

                            ' Names are compared after ToLower and IPs exactly. The first match
                            ' wins, and later duplicates in onlineList are ignored.
                            If (String.Equals(name.ToLower, compareName.ToLower)) AndAlso _
                               (String.Equals(hostName.ToLower, compareHostName.ToLower)) AndAlso _
                               (String.Equals(IP, compareIP)) AndAlso _
                               (String.Equals(serverName.ToLower, compareServerName.ToLower)) AndAlso _
                               (String.Equals(serverHostName.ToLower, compareServerHostName.ToLower)) AndAlso _
                               (String.Equals(connectToIP, compareConnectToIP)) Then
                                ID = New ID(onlineList(j))
                                itemFound = True
                                Exit For
                            End If
                        Next

                        ' itemFound is reset here so the same flag can mark a duplicate during the
                        ' chat-list scan below.
                        If itemFound Then
                            itemFound = False

                            If lvwChatList.Items.Count > 0 Then

                                ' Chat-list rows always hold the six fields at sub-items 0 to 5,
                                ' whatever nameColumn is. The same case rules as the onlineList
                                ' search decide whether the row is already present.
                                For j = 0 To (lvwChatList.Items.Count - 1)

                                    lvi = lvwChatList.Items.Item(j)

                                    With lvi
                                        compareName = .SubItems(0).Text
                                        compareHostName = .SubItems(1).Text
                                        compareIP = .SubItems(2).Text
                                        compareServerName = .SubItems(3).Text
                                        compareServerHostName = .SubItems(4).Text
                                        compareConnectToIP = .SubItems(5).Text
                                    End With

                                    If (String.Equals(name.ToLower, compareName.ToLower)) AndAlso _
                                       (String.Equals(hostName.ToLower, compareHostName.ToLower)) AndAlso _
                                       (String.Equals(IP, compareIP)) AndAlso _
                                       (String.Equals(serverName.ToLower, compareServerName.ToLower)) AndAlso _
                                       (String.Equals(serverHostName.ToLower, compareServerHostName.ToLower)) AndAlso _
                                       (String.Equals(connectToIP, compareConnectToIP)) Then
                                        itemFound = True
                                        Exit For
                                    End If
                                Next

                            End If

                            If Not itemFound Then

                                With lvwChatList
                                    .BeginUpdate()
                                    ' The row is cloned because a ListViewItem cannot belong to
                                    ' two lists at once. When the online list had the extra
                                    ' leading column, that column is removed so the clone lines up
                                    ' with chat-list columns 0 to 5.
                                    Dim lviNew As ListViewItem = CType(lviClient.Clone, ListViewItem)
                                    If nameColumn > 0 Then lviNew.SubItems.RemoveAt(0)
                                    .Items.Add(lviNew)
                                    .EndUpdate()
                                End With

                                ' Each array grows by one slot per added row. For example, a
                                ' chatList of length 2 is ReDim Preserve'd to upper bound 2, and
                                ' the new entry goes in index 2. Each array gets its own New ID
                                ' built from the onlineList match.
                                If chatList Is Nothing Then
                                    ReDim chatList(0)
                                    chatList(0) = New ID(ID)
                                Else
                                    k = chatList.Length

                                    ReDim Preserve chatList(k)
                                    chatList(k) = New ID(ID)
                                End If

                                If activeChatList Is Nothing Then
                                    ReDim activeChatList(0)
                                    activeChatList(0) = New ID(ID)
                                Else
                                    k = activeChatList.Length

                                    ReDim Preserve activeChatList(k)
                                    activeChatList(k) = New ID(ID)
                                End If

                            End If

                        End If

                    Next

                End If

                ' Clearing the online selection afterwards stops the same rows from being added
                ' again on the next click.
                With lvwOnlineList
                    .BeginUpdate()
                    .SelectedItems.Clear()
                    .EndUpdate()
                End With

            End If

            ' Refresh raises lvwChatList_Invalidated, which updates the Select All and Remove
            ' buttons for the new row count.
            lvwChatList.Refresh()
            rtbMsgInput.Focus()

        Catch ex As System.Exception

            If errMsgOn Then
                MessageBox.Show(Decrypt("kHjWQg;_IxLrA?^hSZvmRAp=emBxeVR<ZS_eqbkbWrpariGHB\ZsPIvL<OU[e[JvNBuK?TcZCt][]", String.Empty, String.Empty, Nothing) & ex.Message)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Removes each selected chat-list row and deletes its six-field match from chatList and
    ''' activeChatList. As in the add handler, a lone unselected row is selected first, so Remove
    ''' works with a single click. Exceptions are shown only when errMsgOn is set.
    ''' </summary>
    Private Sub btnRemFrChat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemFrChat.Click
        Try

            Dim m As Integer
            Dim n As Integer
            Dim lvi As ListViewItem
            Dim itemCount As Integer

            Dim compareName As String
            Dim compareHostName As String
            Dim compareIP As String
            Dim compareServerName As String
            Dim compareServerHostName As String
            Dim compareConnectToIP As String

            Dim name As String
            Dim hostName As String
            Dim serverName As String
            Dim serverHostName As String
            Dim IP As String
            Dim connectToIP As String

            itemCount = lvwChatList.SelectedItems.Count

            If (lvwChatList.Items.Count = 1) AndAlso _
               (itemCount = 0) Then

                lvwChatList.Items.Item(0).Selected = True

                itemCount = 1

            End If

            If itemCount > 0 Then

                ' Selected items are taken from the last index downward. Removing a row shrinks
                ' SelectedItems, and counting down keeps each index in range. The loop runs while
                ' itemCount is nonzero, once per originally selected row.
                Do

                    lvi = lvwChatList.SelectedItems.Item(itemCount - 1)

                    With lvi
                        name = .SubItems(0).Text
                        hostName = .SubItems(1).Text
                        IP = .SubItems(2).Text
                        serverName = .SubItems(3).Text
                        serverHostName = .SubItems(4).Text
                        connectToIP = .SubItems(5).Text
                    End With

                    With lvwChatList
                        .BeginUpdate()
                        .Items.Remove(lvi)
                        .EndUpdate()
                    End With

                    If chatList IsNot Nothing Then

                        ' A one-entry array is set to Nothing outright, without comparing fields.
                        If chatList.Length = 1 Then

                            chatList = Nothing

                        Else

                            ' In-place compaction: n is the next write slot, and every entry that
                            ' differs in at least one field is kept. For example, with [A, B, C]
                            ' and B removed, A stays at 0, B is skipped and C moves to index 1.
                            ' That gives n = 2 and a ReDim Preserve to upper bound 1. Every entry
                            ' that matches the removed row is dropped, not just the first.
                            n = 0

                            For m = 0 To (chatList.Length - 1)

                                With chatList(m)
                                    compareName = .name
                                    compareHostName = .hostName
                                    compareIP = .IP.ToString
                                    compareServerName = .serverName
                                    compareServerHostName = .serverHostName
                                    compareConnectToIP = .connectToIP.ToString
                                End With

                                If (String.Equals(name.ToLower, compareName.ToLower) = False) OrElse _
                                   (String.Equals(hostName.ToLower, compareHostName.ToLower) = False) OrElse _
                                   (String.Equals(IP, compareIP) = False) OrElse _
                                   (String.Equals(serverName.ToLower, compareServerName.ToLower) = False) OrElse _
                                   (String.Equals(serverHostName.ToLower, compareServerHostName.ToLower) = False) OrElse _
                                   (String.Equals(connectToIP, compareConnectToIP) = False) Then

                                    If n < m Then chatList(n) = chatList(m)

                                    n += 1

                                End If

                            Next

                            ' n = 0 means every entry matched, so the array becomes Nothing rather
                            ' than an empty array. The add handler tests these arrays with Is
                            ' Nothing before growing them.
                            If n > 0 Then

                                If n < chatList.Length Then
                                    ReDim Preserve chatList(n - 1)
                                End If

                            Else
                                chatList = Nothing
                            End If

                        End If

                    End If

                    ' Same compaction as for chatList, applied separately so both arrays lose the
                    ' same entries.
                    If activeChatList IsNot Nothing Then

                        If activeChatList.Length = 1 Then
                            activeChatList = Nothing
                        Else
                            n = 0
                            For m = 0 To (activeChatList.Length - 1)

                                With activeChatList(m)
                                    compareName = .name
                                    compareHostName = .hostName
                                    compareIP = .IP.ToString
                                    compareServerName = .serverName
                                    compareServerHostName = .serverHostName
                                    compareConnectToIP = .connectToIP.ToString
                                End With

                                If (String.Equals(name.ToLower, compareName.ToLower) = False) OrElse _
                                   (String.Equals(hostName.ToLower, compareHostName.ToLower) = False) OrElse _
                                   (String.Equals(IP, compareIP) = False) OrElse _
                                   (String.Equals(serverName.ToLower, compareServerName.ToLower) = False) OrElse _
                                   (String.Equals(serverHostName.ToLower, compareServerHostName.ToLower) = False) OrElse _
                                   (String.Equals(connectToIP, compareConnectToIP) = False) Then

                                    If n < m Then activeChatList(n) = activeChatList(m)

                                    n += 1

                                End If

                            Next

                            If n > 0 Then

                                If n < activeChatList.Length Then
                                    ReDim Preserve activeChatList(n - 1)
                                End If

                            Else
                                activeChatList = Nothing
                            End If
                        End If
                    End If

                    itemCount -= 1

                Loop While itemCount

                ' The selection is cleared before Refresh, so the Invalidated handler decides the
                ' button state from the row count alone.
                With lvwChatList
                    .BeginUpdate()
                    .SelectedItems.Clear()
                    .EndUpdate()
                End With

            End If

            lvwChatList.Refresh()
            rtbMsgInput.Focus()

        Catch ex As System.Exception

            If errMsgOn Then
                MessageBox.Show(Decrypt("GtuK\qaJ\fsc_yAAHgaM;pcaxuF_[g[WrbdcEMcMjGpUc?@fRmwZxOCMWURr^LmsNBGLY_WHgx;[]", String.Empty, String.Empty, Nothing) & ex.Message)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Updates the date and time labels on every tick and advances two counters. A failure outside
    ''' the inner Try skips the rest of that tick and is reported only when errMsgOn is set.
    ''' </summary>
    Private Sub tmrClock_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClock.Tick
        Try

            labDate.Text = Format(Now, "dddd, MMMM dd, yyyy")
            labClock.Text = Now.ToLongTimeString()

            ' While gbRegValid is False, ticks are counted only while onlineList is set. Once
            ' iTrialTimeCount exceeds maxSeconds, the timer stops and the form closes. Disabling
            ' the timer before Close keeps later ticks from calling Close again.
            If Not gbRegValid Then

                If onlineList IsNot Nothing Then
                    iTrialTimeCount = iTrialTimeCount + 1
                End If

                If iTrialTimeCount > maxSeconds Then

                    tmrClock.Enabled = False
                    Me.Close()

                End If

            End If

            ' timeCount wraps instead of overflowing: at Int32.MaxValue - 1 it becomes
            ' Int32.MaxValue, and the next tick resets it to 0. The inner Catch also resets it to
            ' 0 on any failure, so the clock labels still update.
            Try
                If Not (timeCount >= Int32.MaxValue) Then
                    timeCount = timeCount + 1
                Else
                    timeCount = 0
                End If
            Catch ex2 As System.Exception
                timeCount = 0
            End Try

        Catch ex As System.Exception

            If errMsgOn Then
                MessageBox.Show(Decrypt("ocMyiI@qiyOfL<DlY`GtRLDN=KV=abiHSDcC\bVWw@NFGp<^vy]\U>K>XOTkhV=rk?=]Y[", String.Empty, String.Empty, Nothing) & ex.Message)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Opens frmSelectServerList modally and, on OK, rebuilds ddlSelectServer from
    ''' remoteServerList. It then tries to keep the previously chosen server selected and recomputes
    ''' btnConnect and labServerInfo. The setup button stays disabled while the dialog is open, so a
    ''' second dialog cannot be started.
    ''' </summary>
    Private Sub btnServerListSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServerListSetup.Click

        Dim i As Integer
        Dim serverFound As Boolean
        Dim sb As System.Text.StringBuilder
        Dim compareName As String
        Dim name As String

        Dim frmNew As New frmSelectServerList

        Try
            btnServerListSetup.Enabled = False

            frmNew.StartPosition = FormStartPosition.CenterParent

            ' The current server's trimmed name is remembered before the dialog runs, because the
            ' dialog may change remoteServerList and the old index could then point at another
            ' server. An index outside the list is reset to -1.
            name = String.Empty

            If remoteServerList Is Nothing Then
                remoteServerIndex = -1
            Else
                If (remoteServerIndex >= 0) AndAlso _
                   (remoteServerIndex < remoteServerList.Length) Then
                    name = remoteServerList(remoteServerIndex).name.Trim
                Else
                    remoteServerIndex = -1
                End If
            End If

            If frmNew.ShowDialog = Windows.Forms.DialogResult.OK Then

                With ddlSelectServer
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                End With

                ' An empty server list leaves the dropdown disabled and no server selected.
                If remoteServerList Is Nothing Then
                    If ddlSelectServer.Enabled Then
                        ddlSelectServer.Enabled = False
                    End If
                    remoteServerIndex = -1
                Else

                    If (remoteServerIndex < 0) OrElse _
                       (remoteServerIndex >= remoteServerList.Length) Then
                        remoteServerIndex = 0
                    End If

                    serverFound = False

                    ' Every server name is added to the dropdown. The remembered name is matched
                    ' with String.Equals, which is case-sensitive, and the first match becomes the
                    ' index. With no match the index becomes -1, and nothing is selected.
                    For i = 0 To (remoteServerList.Length - 1)
                        With ddlSelectServer
                            .BeginUpdate()
                            .Items.Add(remoteServerList(i).name)
                            .EndUpdate()
                        End With

                        If (serverFound = False) AndAlso _
                           (String.Equals(name, remoteServerList(i).name)) Then
                            remoteServerIndex = i
                            serverFound = True
                        End If
                    Next

                    If serverFound = False Then ' we didn't add a user defined server to the list
                        remoteServerIndex = -1
                    End If

                    ' Setting SelectedIndex to a new value raises
                    ' ddlSelectServer_SelectedIndexChanged, which runs the same connect checks.
                    ddlSelectServer.SelectedIndex = remoteServerIndex

                    If ddlSelectServer.Enabled = False Then
                        ddlSelectServer.Enabled = True
                    End If
                End If

                If remoteServerIndex < 0 Then

                    If Me.btnConnect.Enabled Then
                        Me.btnConnect.Enabled = False
                    End If

                    labServerInfo.Text = String.Empty

                Else

                    ' Connect is enabled only when the index is valid, OkToConnect passes and
                    ' AccessListCheckOK accepts the server's host name and IP. serverMode picks
                    ' serverPrefs as the access list; otherwise clientPrefs is used.
                    If OkToConnect() Then

                        If remoteServerList IsNot Nothing Then

                            If (remoteServerIndex < remoteServerList.Length) Then

                                If serverMode Then

                                    ' logon to remote server (acting as a client)

                                    If AccessListCheckOK(serverPrefs, _
                                                remoteServerList(remoteServerIndex).hostName, _
                                                remoteServerList(remoteServerIndex).IP.ToString) Then

                                        If btnConnect.Enabled = False Then btnConnect.Enabled = True

                                    Else
                                        If btnConnect.Enabled Then btnConnect.Enabled = False
                                    End If

                                Else

                                    If AccessListCheckOK(clientPrefs, _
                                                remoteServerList(remoteServerIndex).hostName, _
                                                remoteServerList(remoteServerIndex).IP.ToString) Then

                                        If btnConnect.Enabled = False Then btnConnect.Enabled = True

                                    Else
                                        If btnConnect.Enabled Then btnConnect.Enabled = False
                                    End If

                                End If

                            Else
                                If Me.btnConnect.Enabled Then Me.btnConnect.Enabled = False
                            End If

                        Else
                            If Me.btnConnect.Enabled Then Me.btnConnect.Enabled = False
                        End If

                    Else
                        If Me.btnConnect.Enabled Then Me.btnConnect.Enabled = False
                    End If

                    ' With no remoteServer the label is cleared and Connect disabled, even if the
                    ' checks above passed.
                    If remoteServer Is Nothing Then

                        If Me.btnConnect.Enabled Then Me.btnConnect.Enabled = False
                        labServerInfo.Text = String.Empty

                    Else

                        ' The label is a Decrypt prefix and the IP when set, then port and login
                        ' name. Five spaces and a Decrypt caption come before each of the last
                        ' two.
                        sb = New System.Text.StringBuilder

                        sb.Append(Decrypt("Ss>jF\^ijI=xBpjtev^xE]ZbB_jBDlh[]", String.Empty, String.Empty, Nothing))

                        If remoteServer.IP IsNot Nothing Then
                            sb.Append(remoteServer.IP.ToString)
                        End If

                        sb.Append(Space(5) & Decrypt("FYetFqRYxWq<[LACWnUNMsZ]J[", String.Empty, String.Empty, Nothing))

                        sb.Append(remoteServer.port.ToString)

                        sb.Append(Space(5) & Decrypt("RVBaPy@\\<I<x`;zLYlCnxRmINIEp\Q]P[", String.Empty, String.Empty, Nothing))

                        sb.Append(remoteServer.loginName)

                        labServerInfo.Text = sb.ToString

                        sb = Nothing

                    End If

                End If

                ' Focus moves to Connect only when the button can be used.
                If Me.btnConnect.Visible AndAlso Me.btnConnect.Enabled Then
                    Me.btnConnect.Focus()
                End If

            End If

            ' Disposes the dialog and clears the local reference to it.
            If Not (frmNew Is Nothing) Then frmNew.Dispose() : frmNew = Nothing

            btnServerListSetup.Enabled = True

        Catch ex As System.Exception

            If errMsgOn Then
                MessageBox.Show(Decrypt("s<SweB@dM_Kd]eSEgGn`iIU@RkPQPqD[;cOIGiFREkFpY[L\uu_a^FGLik=PmHZYFHVPBe;PHK_y;QzU]JQ[]", String.Empty, String.Empty, Nothing) & ex.Message)
            End If

            ' The error path repeats the dispose and re-enable, so a failure never leaves the
            ' setup button disabled or the dialog undisposed.
            If Not (frmNew Is Nothing) Then frmNew.Dispose() : frmNew = Nothing
            btnServerListSetup.Enabled = True

        End Try
    End Sub

    ''' <summary>
    ''' Keeps remoteServerIndex in step with the dropdown and repeats the setup handler's connect
    ''' checks and label text for the new selection. An index of -1, meaning nothing selected,
    ''' disables Connect and blanks the label.
    ''' </summary>
    Private Sub ddlSelectServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlSelectServer.SelectedIndexChanged
        Dim sb As System.Text.StringBuilder

        Try
            remoteServerIndex = ddlSelectServer.SelectedIndex

            If remoteServerIndex < 0 Then

                If Me.btnConnect.Enabled Then
                    Me.btnConnect.Enabled = False
                End If

                labServerInfo.Text = String.Empty

            Else

                If OkToConnect() Then

                    If remoteServerList IsNot Nothing Then

                        If (remoteServerIndex < remoteServerList.Length) Then

                            If serverMode Then

                                ' logon to remote server (acting as a client)

                                If AccessListCheckOK(serverPrefs, _
                                            remoteServerList(remoteServerIndex).hostName, _
                                            remoteServerList(remoteServerIndex).IP.ToString) Then

                                    If btnConnect.Enabled = False Then btnConnect.Enabled = True

                                Else
                                    If btnConnect.Enabled Then btnConnect.Enabled = False
                                End If

                            Else

                                If AccessListCheckOK(clientPrefs, _
                                            remoteServerList(remoteServerIndex).hostName, _
                                            remoteServerList(remoteServerIndex).IP.ToString) Then

                                    If btnConnect.Enabled = False Then btnConnect.Enabled = True

                                Else
                                    If btnConnect.Enabled Then btnConnect.Enabled = False
                                End If

                            End If

                        Else
                            If Me.btnConnect.Enabled Then Me.btnConnect.Enabled = False
                        End If

                    Else
                        If Me.btnConnect.Enabled Then Me.btnConnect.Enabled = False
                    End If

                Else
                    If Me.btnConnect.Enabled Then Me.btnConnect.Enabled = False
                End If

                If remoteServer Is Nothing Then

                    If Me.btnConnect.Enabled Then Me.btnConnect.Enabled = False
                    labServerInfo.Text = String.Empty

                Else

                    sb = New System.Text.StringBuilder

                    sb.Append(Decrypt("Ss>jF\^ijI=xBpjtev^xE]ZbB_jBDlh[]", String.Empty, String.Empty, Nothing))

                    If remoteServer.IP IsNot Nothing Then
                        sb.Append(remoteServer.IP.ToString)
                    End If

                    sb.Append(Space(5) & Decrypt("FYetFqRYxWq<[LACWnUNMsZ]J[", String.Empty, String.Empty, Nothing) & _
                              remoteServer.port.ToString)

                    sb.Append(Space(5) & Decrypt("RVBaPy@\\<I<x`;zLYlCnxRmINIEp\Q]P[", String.Empty, String.Empty, Nothing) & _
                              remoteServer.loginName)

                    labServerInfo.Text = sb.ToString

                    sb = Nothing

                End If

            End If

            If Me.btnConnect.Visible AndAlso Me.btnConnect.Enabled Then
                Me.btnConnect.Focus()
            End If

        Catch ex As System.Exception

            If errMsgOn Then
                MessageBox.Show(Decrypt("gd<vlGQTkYwQ?RDy\pnHz<bbLHz^BFS_;K`sfqdH`p^tf`KSMpyvTML\l[qXGV^VOKwCneeMI\NHzQkHyuJmLZf[NULCme@fEPM[]", String.Empty, String.Empty, Nothing) & ex.Message)
            End If

        End Try

    End Sub

    Private Sub mniFilExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniFilExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Remove is enabled when any row is selected, or when the list holds exactly one row. This
    ''' matches the remove handler's auto-select of a lone row; otherwise the button is disabled.
    ''' </summary>
    Private Sub lvwChatList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwChatList.SelectedIndexChanged
        Try

            If lvwChatList.SelectedItems.Count > 0 Then

                If btnRemFrChat.Enabled = False Then btnRemFrChat.Enabled = True

                Exit Sub

            End If

            If lvwChatList.Items.Count = 1 Then

                If btnRemFrChat.Enabled = False Then btnRemFrChat.Enabled = True

            Else
                If btnRemFrChat.Enabled Then btnRemFrChat.Enabled = False
            End If

        Catch ex As System.Exception

            If errMsgOn Then
                MessageBox.Show(Decrypt("Kmp]For_cLdOmTZmLlWV<O\Ehz;CUBWzfpiOG<?ko\eXjvWFXx[cR`j>x=VorlETp^pX`idRNcibbxCQozDdpeUeuxv;X]c[", String.Empty, String.Empty, Nothing) & ex.Message)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Runs on every invalidation, including the Refresh calls in the add and remove handlers.
    ''' Select All is enabled only when the list has rows. Remove follows the selection handler's
    ''' rule: it is enabled with a selection or a single row, and disabled with several unselected
    ''' rows or an empty list.
    ''' </summary>
    Private Sub lvwChatList_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles lvwChatList.Invalidated
        Try
            If (lvwChatList.Items.Count > 0) Then

                If btnChatSelectAll.Enabled = False Then btnChatSelectAll.Enabled = True

                ' If there are chat entities highlighted here, ...
                If lvwChatList.SelectedItems.Count > 0 Then

                    ' Then we ENABLE the button that allows an entity to be deleted from the chat list.
                    If Not (btnRemFrChat.Enabled) Then

                        btnRemFrChat.Enabled = True

                    End If

                Else

                    If lvwChatList.Items.Count > 1 Then

                        ' We DISABLE the button that allows an entity to be deleted from the chat list.
                        If btnRemFrChat.Enabled Then

                            btnRemFrChat.Enabled = False

                        End If

                    Else

                        If Not (btnRemFrChat.Enabled) Then

                            btnRemFrChat.Enabled = True

                        End If

                    End If

                End If

            Else

                If btnChatSelectAll.Enabled Then btnChatSelectAll.Enabled = False
                If btnRemFrChat.Enabled Then btnRemFrChat.Enabled = False

            End If

        Catch ex As System.Exception

            If errMsgOn Then
                MessageBox.Show(Decrypt("k<uhLXTBia_nZY=ttKIXOThaEXUdlkr`eNQIcMjGVN[e;;=KTx]sdIIP\QmCOuDvZnu_;HXxuyd<XL]Va]O[", String.Empty, String.Empty, Nothing) & ex.Message)
            End If

        End Try

    End Sub

End Class
