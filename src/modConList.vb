' Keeps the module-wide array of ID entries describing current connections and mirrors it in the
' list view of the connection-list window. ConListEdit rebuilds the array from the
' clientConnection and serverConnection arrays and then opens a fresh window. UpdateConListWindow
' later adds or removes single entries while keeping row X of the list view in step with
' conList(X). Row layout depends on serverMode, and entries are matched by comparing their
' formatted row texts rather than by object identity. A busy flag makes a call return at once
' while another update is under way.
Option Strict On
Module modConList
    Private mConListBusy As Boolean
    Friend Property conListBusy() As Boolean
        Get
            Return mConListBusy
        End Get
        Set(ByVal Value As Boolean)
            mConListBusy = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds Nothing rather than an empty array when there are no entries, so every reader checks
    ''' for Nothing before taking Length. Each entry is built with New ID from a source ID.
    ''' </summary>
    Private mConList() As ID = Nothing
    Friend Property conList() As ID()
        Get
            Return mConList
        End Get
        Set(ByVal Value As ID())
            mConList = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds conList from scratch, client connections first and server connections after, then
    ''' shows a new connection-list window. Each entry grows the array by one with ReDim Preserve,
    ''' so indexes follow the order found. For example, three client slots with the middle one
    ''' Nothing plus one server connection give indexes 0 and 1 for the clients and 2 for the
    ''' server.
    ''' </summary>
    Friend Sub ConListEdit()
        Dim X As Integer
        Dim ConListCount As Integer
        Dim resultMsg As String
        Dim props As String
        Dim decryptInfo As String = Nothing
        Try
            ConListCount = 0
            'clear the connection list before it is rebuilt
            conList = Nothing
            ' Slots that are Nothing, or whose connectID is still Nothing, are skipped without
            ' leaving a gap, because ConListCount only advances when an entry is stored.
            If clientConnection Is Nothing = False Then
                For X = 0 To clientConnection.Length - 1
                    If clientConnection(X) Is Nothing = False Then
                        If clientConnection(X).connectID Is Nothing = False Then
                            'the connect ID may not actually be assigned until the connection is actually comlpeted. This prevents a null from being returned.
                            ReDim Preserve conList(ConListCount)
                            conList(ConListCount) = New ID(clientConnection(X).connectID)
                            ' Whatever the copied flag held, a client-side entry ends up with
                            ' connectAsClient True, which UpdateConListWindow uses to pick the
                            ' client column layout.
                            If conList(ConListCount).connectAsClient = False Then
                                conList(ConListCount).connectAsClient = True
                            End If
                            ConListCount += 1
                        End If

                    End If
                Next
            End If
            Dim Y As Integer
            If serverConnection Is Nothing = False Then
                For Y = 0 To serverConnection.Length - 1
                    If serverConnection(Y) Is Nothing = False Then
                        If serverConnection(Y).connectID Is Nothing = False Then
                            'the connect ID may not actually be assigned until the connection is actually comlpeted. This prevents a null from being returned.
                            ReDim Preserve conList(ConListCount)
                            conList(ConListCount) = New ID(serverConnection(Y).connectID)
                            ' Server-side entries are forced to connectAsClient False and
                            ' runAsServer True, so they are formatted with the server name, host
                            ' and connect-to IP columns.
                            If conList(ConListCount).connectAsClient = True Then
                                conList(ConListCount).connectAsClient = False
                            End If
                            If conList(ConListCount).runAsServer = False Then
                                conList(ConListCount).runAsServer = True
                            End If
                            ConListCount += 1
                        End If

                    End If
                Next
            End If
            ' A new window is created on every call and assigned to winConList, which
            ' UpdateConListWindow checks before touching the list view. If anything above throws,
            ' conList keeps only the entries stored before the failure and no window is shown.
            winConList = New frmConnectionList
            winConList.Show()
        Catch ex As Exception
            If errMsgOn = True Then
                ' The message prefix comes from Decrypt and is shown only when errMsgOn is True;
                ' otherwise the failure passes silently.
                props = "KvEJ[PKFYBiStkKeS;EeCxtA>tz@gzxkqN\qex_D]^^dht\IyJ[Okuj_[hYwqPq[]"
                resultMsg = Decrypt(props, String.Empty, String.Empty, decryptInfo)
                MessageBox.Show(resultMsg & ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds or removes one entry in both conList and the window's list view. It first rebuilds the
    ''' view if its row count differs from conList, then formats newEntry the same way as a row.
    ''' Next it finds the first conList entry with identical row texts, then appends or removes
    ''' according to entryIsAdded. Adding an entry that already matches, or removing one that does
    ''' not, changes nothing.
    ''' </summary>
    Friend Sub UpdateConListWindow(ByVal newEntry As ID, ByVal entryIsAdded As Boolean)
        Dim X As Integer
        Dim Y As Integer
        Dim lvwItem As ListViewItem
        Dim serverMatch As Boolean
        Dim matchIndex As Integer
        Dim subItems() As ListViewItem
        Dim selectedCount As Integer
        Dim creColumn01 As String = Nothing
        Dim creColumn02 As String = Nothing
        Dim creColumn03 As String = Nothing
        Dim creColumn04 As String = Nothing
        Dim creColumn05 As String = Nothing
        Dim lvwColumn01 As String
        Dim lvwColumn02 As String
        Dim lvwColumn03 As String
        Dim lvwColumn04 As String
        Dim lvwColumn05 As String
        Dim boxTitle As String
        Dim resultMsg As String
        Dim conCount As Integer
        Dim decryptInfo As String = Nothing
        Try
            'prevent another thread from operating within
            If busy = True Then
                Exit Sub
            End If
            'this function is only valid if the win is active
            If winConList Is Nothing = True Then
                Exit Sub
            End If
            'if the newEntry isn't valid, something is not right, exit
            If newEntry Is Nothing Then
                Exit Sub
            End If
            'establish the busy flag
            busy = True
            ' The two decrypted labels mark a row's role: creStatus for client entries and
            ' creStatusServer for server entries. They fill the first column and, chosen by
            ' runAsServer, the fifth.
            Dim creStatus As String = Decrypt("AErHdCnjjbXieqyh`MB`dWt]o[", String.Empty, String.Empty, decryptInfo)
            Dim creStatusServer As String = Decrypt("n\XMe=\FNSH[tlBauWATQWG]N[", String.Empty, String.Empty, decryptInfo)
            If conList Is Nothing = True Then
                conCount = 0
            Else
                conCount = conList.Length
            End If
            Dim lvwCount As Integer = winConList.lvwConList.Items.Count
            Dim clientID As ID
            Dim serverID As ID

            ' A count mismatch means the view no longer mirrors conList row for row, so it is
            ' rebuilt. The later removal relies on row X corresponding to conList(X). When the
            ' counts already agree, no rebuild happens even if the contents differ.
            If lvwCount <> conCount Then
                ' The selected rows' texts are copied into detached items before Clear, because
                ' the original items are gone once the view is cleared.
                selectedCount = winConList.lvwConList.SelectedItems.Count
                subItems = Nothing
                If selectedCount > 0 Then
                    ReDim subItems(selectedCount - 1)
                    Dim tmpItem As ListViewItem
                    ' Server-mode rows have five columns and client-mode rows three, so the copy
                    ' reads that many subitems.
                    If serverMode = True Then
                        For X = 0 To selectedCount - 1
                            tmpItem = winConList.lvwConList.SelectedItems(X)
                            subItems(X) = New ListViewItem(tmpItem.SubItems(0).Text)
                            subItems(X).SubItems.Add(tmpItem.SubItems(1).Text)
                            subItems(X).SubItems.Add(tmpItem.SubItems(2).Text)
                            subItems(X).SubItems.Add(tmpItem.SubItems(3).Text)
                            subItems(X).SubItems.Add(tmpItem.SubItems(4).Text)
                            tmpItem = Nothing
                        Next
                    Else
                        For X = 0 To selectedCount - 1
                            tmpItem = winConList.lvwConList.SelectedItems(X)
                            subItems(X) = New ListViewItem(tmpItem.SubItems(0).Text)
                            subItems(X).SubItems.Add(tmpItem.SubItems(1).Text)
                            subItems(X).SubItems.Add(tmpItem.SubItems(2).Text)
                            tmpItem = Nothing
                        Next
                    End If


                End If
                With winConList.lvwConList
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                End With
                If conCount > 0 Then
                    'reinsert everything
                    If serverMode = True Then
                        For X = 0 To conCount - 1
                            If conList(X).connectAsClient = True Then
                                'the form for client view should only show client IPs and server hostnames ONLY
                                lvwColumn01 = creStatus
                                clientID = conList(X)
                                lvwColumn02 = clientID.name
                                lvwColumn03 = clientID.hostName
                                lvwColumn04 = clientID.IP.ToString
                                If clientID.runAsServer = True Then
                                    lvwColumn05 = creStatusServer
                                Else
                                    lvwColumn05 = creStatus
                                End If
                                clientID = Nothing
                            Else
                                lvwColumn01 = creStatusServer
                                serverID = conList(X)
                                lvwColumn02 = serverID.serverName
                                lvwColumn03 = serverID.serverHostName
                                lvwColumn04 = serverID.connectToIP.ToString
                                If serverID.runAsServer = True Then
                                    lvwColumn05 = creStatusServer
                                Else
                                    lvwColumn05 = creStatus
                                End If
                                serverID = Nothing
                            End If
                            lvwItem = New ListViewItem(lvwColumn01)
                            With lvwItem.SubItems
                                .Add(lvwColumn02)
                                .Add(lvwColumn03)
                                .Add(lvwColumn04)
                                .Add(lvwColumn05)
                            End With
                            With winConList.lvwConList
                                .BeginUpdate()
                                .Items.Add(lvwItem)
                                .EndUpdate()
                            End With

                        Next
                    Else
                        ' Client mode shows only each entry's server name, server host name and
                        ' connect-to IP, with no role columns.
                        For X = 0 To conCount - 1
                            serverID = conList(X)
                            lvwColumn02 = serverID.serverName
                            lvwColumn03 = serverID.serverHostName
                            lvwColumn04 = serverID.connectToIP.ToString
                            serverID = Nothing
                            lvwItem = New ListViewItem(lvwColumn02)
                            lvwItem.SubItems.Add(lvwColumn03)
                            lvwItem.SubItems.Add(lvwColumn04)

                            With winConList.lvwConList
                                .BeginUpdate()
                                .Items.Add(lvwItem)
                                .EndUpdate()
                            End With

                        Next
                    End If

                    ' Selection is restored by text: for each saved row, the first rebuilt row
                    ' with identical column texts is selected. If two rows look the same, only the
                    ' first regains the selection, and saved rows that no longer exist stay
                    ' unselected.
                    If selectedCount > 0 Then
                        If serverMode = True Then
                            For X = 0 To selectedCount - 1
                                lvwItem = subItems(X)
                                creColumn01 = lvwItem.SubItems(0).Text
                                creColumn02 = lvwItem.SubItems(1).Text
                                creColumn03 = lvwItem.SubItems(2).Text
                                creColumn04 = lvwItem.SubItems(3).Text
                                creColumn05 = lvwItem.SubItems(4).Text
                                lvwItem = Nothing
                                For Y = 0 To winConList.lvwConList.Items.Count - 1
                                    lvwItem = winConList.lvwConList.Items(Y)
                                    lvwColumn01 = lvwItem.SubItems(0).Text
                                    lvwColumn02 = lvwItem.SubItems(1).Text
                                    lvwColumn03 = lvwItem.SubItems(2).Text
                                    lvwColumn04 = lvwItem.SubItems(3).Text
                                    lvwColumn05 = lvwItem.SubItems(4).Text
                                    lvwItem = Nothing
                                    If String.Equals(lvwColumn01, creColumn01) = True AndAlso String.Equals(lvwColumn02, creColumn02) = True AndAlso String.Equals(lvwColumn03, creColumn03) = True AndAlso String.Equals(lvwColumn04, creColumn04) = True AndAlso String.Equals(lvwColumn05, creColumn05) = True Then
                                        winConList.lvwConList.Items(Y).Selected = True
                                        Exit For
                                    End If
                                Next
                            Next
                        Else
                            For X = 0 To selectedCount - 1
                                lvwItem = subItems(X)
                                creColumn02 = lvwItem.SubItems(0).Text
                                creColumn03 = lvwItem.SubItems(1).Text
                                creColumn04 = lvwItem.SubItems(2).Text
                                lvwItem = Nothing
                                For Y = 0 To winConList.lvwConList.Items.Count - 1
                                    lvwItem = winConList.lvwConList.Items(Y)
                                    lvwColumn02 = lvwItem.SubItems(0).Text
                                    lvwColumn03 = lvwItem.SubItems(1).Text
                                    lvwColumn04 = lvwItem.SubItems(2).Text
                                    lvwItem = Nothing
                                    If String.Equals(lvwColumn02, creColumn02) = True AndAlso String.Equals(lvwColumn03, creColumn03) = True AndAlso String.Equals(lvwColumn04, creColumn04) = True Then
                                        winConList.lvwConList.Items(Y).Selected = True
                                        Exit For
                                    End If
                                Next
                            Next
                        End If
                    End If

                End If
            End If

            'report the server mode and ignore the client add/drop...YET
            If serverMode = True Then

                ' newEntry is formatted with exactly the same rules as the rebuilt rows, so its
                ' texts can be compared with each conList entry below.
                If newEntry.connectAsClient = True Then
                    'this is the client role
                    creColumn01 = creStatus
                    clientID = newEntry
                    creColumn02 = clientID.name
                    creColumn03 = clientID.hostName
                    creColumn04 = clientID.IP.ToString
                    clientID = Nothing
                    If newEntry.runAsServer = True Then
                        creColumn05 = creStatusServer
                    Else
                        creColumn05 = creStatus
                    End If
                Else
                    'the form for client view should only show client IPs and server hostnames ONLY
                    creColumn01 = creStatusServer
                    serverID = newEntry
                    creColumn02 = serverID.serverName
                    creColumn03 = serverID.serverHostName
                    creColumn04 = serverID.connectToIP.ToString
                    serverID = Nothing
                    If newEntry.runAsServer = True Then
                        creColumn05 = creStatusServer
                    Else
                        creColumn05 = creStatus
                    End If
                End If
            Else
                serverID = newEntry
                creColumn02 = serverID.serverName
                creColumn03 = serverID.serverHostName
                creColumn04 = serverID.connectToIP.ToString
                serverID = Nothing
            End If

            ' The prepared row is added to the view only if the entry turns out to be new, or if
            ' the list was empty.
            If serverMode = True Then
                lvwItem = New ListViewItem(creColumn01)
                With lvwItem.SubItems
                    .Add(creColumn02)
                    .Add(creColumn03)
                    .Add(creColumn04)
                    .Add(creColumn05)
                End With
            Else
                lvwItem = New ListViewItem(creColumn02)
                lvwItem.SubItems.Add(creColumn03)
                lvwItem.SubItems.Add(creColumn04)
            End If
            ' matchIndex stays -1 and serverMatch stays False when no entry's formatted texts
            ' equal those of newEntry. Because comparison is by text, two distinct IDs with the
            ' same displayed values count as the same entry.
            matchIndex = -1
            serverMatch = False
            If conCount > 0 Then
                If serverMode = True Then
                    For X = 0 To conCount - 1
                        If conList(X).connectAsClient = True Then
                            lvwColumn01 = creStatus
                            clientID = conList(X)
                            lvwColumn02 = clientID.name
                            lvwColumn03 = clientID.hostName
                            lvwColumn04 = clientID.IP.ToString
                            clientID = Nothing
                        Else
                            lvwColumn01 = creStatusServer
                            serverID = conList(X)
                            lvwColumn02 = serverID.serverName
                            lvwColumn03 = serverID.serverHostName
                            lvwColumn04 = serverID.connectToIP.ToString
                            serverID = Nothing
                        End If
                        If conList(X).runAsServer = True Then
                            lvwColumn05 = creStatusServer
                        Else
                            lvwColumn05 = creStatus
                        End If
                        If String.Equals(lvwColumn01, creColumn01) = True AndAlso String.Equals(lvwColumn02, creColumn02) = True AndAlso String.Equals(lvwColumn03, creColumn03) = True AndAlso String.Equals(lvwColumn04, creColumn04) = True AndAlso String.Equals(lvwColumn05, creColumn05) = True Then
                            matchIndex = X
                            serverMatch = True
                            Exit For
                        End If
                    Next
                Else

                    For X = 0 To conCount - 1
                        serverID = conList(X)
                        lvwColumn02 = serverID.serverName
                        lvwColumn03 = serverID.serverHostName
                        lvwColumn04 = serverID.connectToIP.ToString
                        serverID = Nothing
                        If String.Equals(lvwColumn02, creColumn02) = True AndAlso String.Equals(lvwColumn03, creColumn03) = True AndAlso String.Equals(lvwColumn04, creColumn04) = True Then
                            matchIndex = X
                            serverMatch = True
                            Exit For
                        End If
                    Next
                End If
                ' A new entry is appended at index conCount, and its row is appended at the end of
                ' the view, which keeps row and array indexes aligned.
                If entryIsAdded = True Then
                    'wants to add to the list, will add if not there
                    If serverMatch = False Then
                        'entry isn't already there and will be added
                        ReDim Preserve conList(conCount)
                        conList(conCount) = New ID(newEntry)
                        With winConList.lvwConList
                            .BeginUpdate()
                            .Items.Add(lvwItem)
                            .EndUpdate()
                        End With
                    End If
                Else
                    'wants to remove the entry, will remove if it's there
                    If serverMatch = True Then
                        ' Removal compacts the array in place. With three entries and matchIndex
                        ' 1, entries 0 and 2 move to 0 and 1 and the array is trimmed to length 2;
                        ' with a single entry the array becomes Nothing.
                        conCount = 0
                        'the entry is there and will be removed
                        For X = 0 To conList.Length - 1
                            If X <> matchIndex Then
                                conList(conCount) = conList(X)
                                conCount += 1
                            End If
                        Next
                        If conCount > 0 Then
                            ReDim Preserve conList(conCount - 1)
                        Else
                            conList = Nothing
                        End If

                        With winConList.lvwConList
                            .BeginUpdate()
                            ' The row removed is chosen by the same index as the array entry, so
                            ' this depends on the view mirroring conList order.
                            .Items(matchIndex).Remove()
                            .EndUpdate()
                        End With
                    End If
                End If
            Else
                ' With an empty conList the view is cleared. When adding, the list restarts with
                ' newEntry as its only entry; removing from an empty list leaves both empty.
                If conList Is Nothing = False Then
                    conList = Nothing
                End If
                With winConList.lvwConList
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                End With
                If entryIsAdded = True Then
                    ReDim conList(0)
                    conList(0) = New ID(newEntry)
                    With winConList.lvwConList
                        .BeginUpdate()
                        .Items.Add(lvwItem)
                        .EndUpdate()
                    End With
                End If
            End If
            'release the busy flag
            busy = False
        Catch ex As Exception
            ' busy is released here as well, so a failed update does not block later calls.
            If errMsgOn = True Then
                boxTitle = "k;ZXNkoZUdjqgySJsFPSC\SEtQR\iiprA=YdKH;HM=hoM]PQTl`Q^dzkia;DsAvLyjOaBqYcO]y["
                resultMsg = Decrypt(boxTitle, String.Empty, String.Empty, decryptInfo)
                MessageBox.Show(resultMsg & ex.Message)
            End If
            busy = False
        Finally
            ' On every exit while the window exists, including the early returns, the LED timer is
            ' stopped. The picture is then reset to the first image in imgLED, if it holds any.
            If winConList Is Nothing = False Then
                With winConList
                    If .tmrStatusLED.Enabled = True Then
                        .tmrStatusLED.Enabled = False
                    End If
                    If .imgLED.Images.Count > 0 Then
                        .picStatusLED.Image = .imgLED.Images(0)
                    End If
                    .picStatusLED.Refresh()
                End With
            End If

        End Try
    End Sub
End Module
