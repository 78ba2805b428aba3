' Handles the messenger form's menu, button, list and timer events. It copies selected Online List
' users into the Chat List and opens or raises the access and connection list windows. It also
' sends a stop message to each server connection, toggles message encryption, changes the
' application password with a registry update and rollback, and shows the help, about and
' registration windows. The Msg column that cbxChatListOnly_CheckedChanged adds to or removes from
' the Online List decides which subitem offset the double-click handler reads, so the two must
' stay in step. InitUndoLists resets the message-input undo history to a single blank entry.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

#Region " Control Events: General Use "
    ''' <summary>
    ''' Matches each selected Online List row to an onlineList entry by comparing six fields: name,
    ''' host name, IP, server name, server host name and connect IP. It then adds the user to the
    ''' Chat List view and to both chatList and activeChatList, unless an identical row is already
    ''' in the Chat List.
    ''' </summary>
    Private Sub lvwOnlineList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwOnlineList.DoubleClick
        Try
            ' Double clicking a user from Online List will copy user to Chat List
            Dim b, c, lci, lvCount, msgColPos As Integer
            Dim lvItem, tmpLvItem As ListViewItem
            Dim found As Boolean

            Dim userName, userHostName, userIP, userSvrName, userSvrHostName, userConnectIP As String
            Dim connectLvName, connectLvHostName, connectLvIP, connectLvSvr, connectLvSvrHostName, _
                connectLvConnectIP As String
            Dim chatLvName, chatLvHostName, chatLvIP, chatLvSvr, chatLvSvrHostName, _
                chatLvConnectIP As String
            Dim selectedConnectID As ID

            lvCount = lvwOnlineList.SelectedItems.Count

            ' Are there any items selected in the Online List
            If lvCount > 0 Then

                ' Is the Online List Array populated? It should be
                If Not (onlineList Is Nothing) Then
                    ' With the extra Msg column at index 0, the user fields start one subitem
                    ' later. For example, with chatListOnly on, the IP is read from SubItems(3)
                    ' instead of SubItems(2).
                    If chatListOnly Then ' Was there a Msg Column position adjustment?
                        msgColPos = 1
                    Else
                        msgColPos = 0
                    End If

                    ' Loop for each selection in Online List
                    For lci = 0 To lvCount - 1
                        ' Reset for each selected row so that a match found for an earlier row
                        ' does not carry over to this one.
                        found = False
                        lvItem = lvwOnlineList.SelectedItems(lci)

                        ' Loop thru Online List Array, find highlighted user
                        For b = 0 To onlineList.Length - 1
                            ' The two IP fields are turned into strings so they can be compared
                            ' with the list's subitem text.
                            With onlineList(b)
                                userName = .name
                                userHostName = .hostName
                                userIP = .IP.ToString
                                userSvrName = .serverName
                                userSvrHostName = .serverHostName
                                userConnectIP = .connectToIP.ToString
                            End With

                            With lvItem
                                connectLvName = .SubItems(msgColPos).Text
                                connectLvHostName = .SubItems(msgColPos + 1).Text
                                connectLvIP = .SubItems(msgColPos + 2).Text
                                connectLvSvr = .SubItems(msgColPos + 3).Text
                                connectLvSvrHostName = .SubItems(msgColPos + 4).Text
                                connectLvConnectIP = .SubItems(msgColPos + 5).Text
                            End With

                            ' Both the user triple and the server triple must match. Names and
                            ' host names are compared ignoring case, while the two IP strings must
                            ' match exactly.
                            If String.Equals(connectLvName.ToLower, userName.ToLower) AndAlso String.Equals(connectLvHostName.ToLower, userHostName.ToLower) AndAlso String.Equals(connectLvIP, userIP) Then
                                If String.Equals(connectLvSvr.ToLower, userSvrName.ToLower) AndAlso String.Equals(connectLvSvrHostName.ToLower, userSvrHostName.ToLower) AndAlso String.Equals(connectLvConnectIP, userConnectIP) Then

                                    ' Save highlighted item to add later to Chat List Array
                                    selectedConnectID = New ID(onlineList(b))
                                    found = True

                                    ' Stops at the first matching onlineList entry, so any later
                                    ' duplicates in the array are never used.
                                    Exit For
                                End If
                            End If

                        Next

                        ' Now add highlighted user to Chat List Array
                        If found Then
                            ' found is reused here to mean "already in the Chat List", so it is
                            ' cleared before the duplicate search begins.
                            found = False

                            ' Is Chat List ListView populated? If so, search for previous entry
                            If lvwChatList.Items.Count > 0 Then
                                ' Chat List rows never carry the Msg column, so their fields are
                                ' always read from fixed indices 0 to 5.
                                For b = 0 To lvwChatList.Items.Count - 1
                                    tmpLvItem = lvwChatList.Items(b)
                                    With tmpLvItem
                                        chatLvName = .SubItems(0).Text
                                        chatLvHostName = .SubItems(1).Text
                                        chatLvIP = .SubItems(2).Text
                                        chatLvSvr = .SubItems(3).Text
                                        chatLvSvrHostName = .SubItems(4).Text
                                        chatLvConnectIP = .SubItems(5).Text
                                    End With

                                    ' Uses the same six-field comparison as above, against the
                                    ' selected row's text, so a user already in the Chat List is
                                    ' not added a second time.
                                    If String.Equals(connectLvName.ToLower, chatLvName.ToLower) AndAlso String.Equals(connectLvHostName.ToLower, chatLvHostName.ToLower) AndAlso String.Equals(connectLvIP, chatLvIP) Then
                                        If String.Equals(connectLvSvr.ToLower, chatLvSvr.ToLower) AndAlso String.Equals(connectLvSvrHostName.ToLower, chatLvSvrHostName.ToLower) AndAlso String.Equals(connectLvConnectIP, chatLvConnectIP) Then
                                            found = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                            ' Add user to Chat List Listview and Array
                            If Not found Then
                                With lvwChatList
                                    .BeginUpdate()
                                    ' The selected row is cloned so the Online List keeps its own
                                    ' item. When the Msg column is present, the clone's first
                                    ' subitem is removed so it fits the Chat List's six-column
                                    ' layout.
                                    tmpLvItem = CType(lvItem.Clone, ListViewItem)
                                    If msgColPos = 1 Then tmpLvItem.SubItems.RemoveAt(0)
                                    .Items.Add(tmpLvItem)
                                    .EndUpdate()
                                End With

                                ' Add user to "Full" Chat List Array
                                If chatList Is Nothing Then
                                    ' chatList and activeChatList start as Nothing. The first add
                                    ' creates a one-element array, and each later add grows it by
                                    ' one with ReDim Preserve. For example, length 3 becomes
                                    ' indices 0 to 3, with the new ID at index 3.
                                    ReDim chatList(0)
                                    ' Each array receives its own new ID built from
                                    ' selectedConnectID, not a shared reference.
                                    chatList(0) = New ID(selectedConnectID)
                                Else
                                    c = chatList.Length

                                    ReDim Preserve chatList(c)
                                    chatList(c) = New ID(selectedConnectID)
                                End If

                                ' Add user to "Active" Chat List Array
                                If activeChatList Is Nothing Then
                                    ReDim activeChatList(0)
                                    activeChatList(0) = New ID(selectedConnectID)
                                Else
                                    c = activeChatList.Length

                                    ReDim Preserve activeChatList(c)
                                    activeChatList(c) = New ID(selectedConnectID)
                                End If

                            End If

                        End If

                    Next

                End If

                ' Un-highlight everyone in Online List
                With lvwOnlineList
                    ' The selection is cleared whenever something was selected, even if no row
                    ' matched or onlineList is Nothing.
                    .BeginUpdate()
                    .SelectedItems.Clear()
                    .EndUpdate()
                End With
            End If

            rtbMsgInput.Focus()
        Catch ex As Exception
            ' Error text is shown only when errMsgOn is set; otherwise the exception is silently
            ' absorbed. The other handlers here follow the same pattern.
            If errMsgOn Then MessageBox.Show(Decrypt("]nDoh_n]ZBZRVeyev@G<;TGMHGfMdnZ_m^?iQD>SobqNgx[;SNhAtn=XIN;yTxOtGzEXpnA<>FiJk@fZ\fO]<[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Menu Item - TOOLS - Access List
    Private Sub mniTooAccessList_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles mniTooAccessList.Click
        Try
            ' Keeps a single Access List window. If winAccList already exists it is brought to the
            ' front; otherwise acceptOnlyList and lockOutList are both cleared before
            ' AccessListEdit runs.
            If winAccList Is Nothing Then
                acceptOnlyList = Nothing
                lockOutList = Nothing
                AccessListEdit()
            Else
                winAccList.BringToFront()
            End If

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("\nUQDfEQ^Gnk]zOPDxU@mqBZo@Y_<Nf_VJeFgppIWrBE=bGoehjp;DR=\GM?mCCLrPq`VlnUye@o_rD]s[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Form - MsgInput - Access List Button
    Private Sub btnAccessList_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnAccessList.Click
        Try
            ' Same behaviour as the Tools menu item: the lists are cleared and the editor is
            ' opened only when no Access List window exists.
            If winAccList Is Nothing Then
                acceptOnlyList = Nothing
                lockOutList = Nothing
                AccessListEdit()
            Else
                winAccList.BringToFront()
            End If
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("ONhTZ`dV<qzKDRYICsazFRGq`jB=IgsRRKkdVeBTKye_;aeRgxm=C<a?vXYXGYWUUmtix=ONXgS]][", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Menu Item - TOOLS - Connection List
    Private Sub mniTooConList_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles mniTooConList.Click
        Try
            ' Keeps a single Connection List window, raising the existing one instead of opening a
            ' second.
            If winConList Is Nothing Then
                ConListEdit()
            Else
                winConList.BringToFront()
            End If

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("yftujiL@KVD>vJ]C^X]`OQ<LMkY[Z[uoj;DVhCFt@ScGCRwix^aOejIMJx\n@DRX_Pmu??K@fgw]E[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Form - btnDisconnect
    Private Sub btnDisconnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        Try
            Dim x As Integer
            Dim strMsg As String

            ' Disconnect All Clients from SERVER and free resources
            If serverMode Then
                ' In server mode the button opens or raises the connection list window rather than
                ' sending anything to a server.
                If winConList Is Nothing Then
                    ConListEdit()
                Else
                    winConList.BringToFront()
                End If

            Else

                ' Disconnect from server
                If Not (serverConnection Is Nothing) Then
                    ' Only connections whose entry, connectID and socketStream are all non-null
                    ' are sent the stop message.
                    For x = 0 To serverConnection.Length - 1
                        ' Make sure connectID and Stream objects are valid
                        If Not (serverConnection(x) Is Nothing) AndAlso _
                                Not (serverConnection(x).connectID Is Nothing) AndAlso _
                                Not (serverConnection(x).socketStream Is Nothing) Then
                            Try
                                ' The stop message is the Hash of a fixed command text, terminated
                                ' with a null character.
                                strMsg = Hash("Client Stops") & ControlChars.NullChar
                                serverConnection(x).netWriter.Write(strMsg)
                                serverConnection(x).netWriter.Flush()
                                ' disconnectServer(x) is set only after both the write and the
                                ' flush succeed. A failed write is absorbed by the empty Catch,
                                ' which leaves that flag unchanged, and the loop moves on to the
                                ' next connection.
                                disconnectServer(x) = True

                            Catch
                            End Try

                        End If
                    Next
                    ' A garbage collection is forced once, after every connection has been
                    ' processed.
                    GC.Collect()
                End If

                rtbMsgInput.Focus()
            End If

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("f_a=Q<xjjW?wnvzuHVNeyhqRrVnfYjb<gDa<LZ>PUutyOCSv@kJuonegVQLa]`gqiyZ>]Avv@M?]e[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Menu item - OPTION- Msg Encrypt
    Private Sub mniOptMsgEncrypt_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles mniOptMsgEncrypt.Click
        Try
            ' Flips the menu check mark and then copies the new state into msgEncrypt, so the two
            ' always agree after a click.
            If mniOptMsgEncrypt.Checked = True Then
                mniOptMsgEncrypt.Checked = False
            Else
                mniOptMsgEncrypt.Checked = True
            End If
            msgEncrypt = mniOptMsgEncrypt.Checked

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("gOQpQGN]VpM@ClAyVhk]Wubl=BiDIrpPr>pvZS`?UL]u;j>rb?DqsnXBmK=snaVWYDNmiz?QpQOtBIF]F[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Menu Item - TOOLS - change user password
    Private Sub mniTooChangeAppPass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniTooChangeAppPass.Click
        Dim backupPass, backupHint, backupStr As String
        Dim objFrmPass As frmSetAppPass
        Dim strPass As String
        Dim regKeyPath, regValueName, cryptOut As String

        Try
            ' appPass and passHint are saved first so that both the registry-failure path and the
            ' Catch can restore them.
            backupPass = appPass
            backupHint = passHint
            ' When appPass differs from strPass, the user must pass AppLoginPass before the dialog
            ' opens. A failed login leaves the handler with nothing changed.
            strPass = String.Intern(Decrypt(";pa@>M;sMwJZdQD_su@paivutS`sGU;cIFcCbztFfHFer^fPWPXjl]m[", _
                                  String.Empty, String.Empty, cryptOut))

            If String.Equals(appPass, strPass) = False Then
                ' User must provide current password in order to change
                If Not AppLoginPass() Then Exit Sub
            End If

            ' Create form
            objFrmPass = New frmSetAppPass
            objFrmPass.StartPosition = FormStartPosition.CenterParent

            ' On OK, the current appPass becomes regPass. It is encrypted with homeSite as one
            ' argument and written to a value under the current user's registry hive.
            If objFrmPass.ShowDialog = DialogResult.OK Then
                ' Update registry with new password
                regPass = appPass
                regKeyPath = Decrypt(";NuWKBkGscoy]QdfXzYj_YK=H>nJYfL]xqMFBGvCH;IJn_VdNKxBsvjO^LL[]=@vJBtQVRWjW]r[", _
                                String.Empty, String.Empty, cryptOut)
                regValueName = Decrypt("wY>PLs^XpqxxyIhdpbA?aAu]f[", _
                                String.Empty, String.Empty, cryptOut)
                backupStr = Encrypt(regPass, String.Empty, homeSite, cryptOut)
                ' If UpdateKey reports failure, appPass, regPass and passHint all revert to their
                ' saved values, so memory matches what the registry still holds.
                If Not UpdateKey(Registry.CurrentUser, _
                        regKeyPath, _
                        regValueName, _
                        backupStr) Then
                    ' Problem changing password
                    appPass = backupPass
                    regPass = backupPass
                    passHint = backupHint
                End If
            End If

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("FUVneU\U@vtv;Mu@;=z<A=?GxRR>]\;ZayszkYaxjBk?vr;YXJVWWtFaADmrGMcgQlfFGXnRWnY`WGOj]<h]n[", String.Empty, String.Empty, Nothing) & ex.Message)
            ' Any exception during the change also restores all three values.
            appPass = backupPass
            regPass = backupPass
            passHint = backupHint
        End Try
    End Sub

    ' Menu Item - TOOLS - change server password
    Private Sub mniTooChangeSvrPass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniTooChangeSvrPass.Click
        Dim backupHint As String
        Dim x As New frmSetSvrPass

        Try
            ' Nothing happens without a localServer. Otherwise its current pass is saved so the
            ' Catch can put it back.
            If localServer Is Nothing Then Exit Sub
            backupHint = localServer.pass

            ' Create form
            If x.ShowDialog() = DialogResult.OK Then
            End If

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("`bf<_lAtpkQMtZH]e?=BU\bjZJa^MqbHGCPj<AgT@QQn_gkKAnfWYNFJkLn_hgi`dEQf>AHG>bz?_hTMWpc]\[", String.Empty, String.Empty, Nothing) & ex.Message)
            localServer.pass = backupHint
        End Try
    End Sub

    ' Menu item - Help
    Private Sub mniHlpContents_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles mniHlpContents.Click
        Dim retVal As Integer
        Dim strBuilder As StringBuilder
        Dim helpFilePath, helpFilePassHash, cryptOut As String

        Try
            helpFilePath = Decrypt("GziduQNXOH@x?O^J?uWxGtyflDTxDNs[]", _
                                   String.Empty, String.Empty, cryptOut)

            ' If the help file exists it is shown and the handler returns at once. Otherwise an
            ' information window built from two text parts is shown through MsgWin, with
            ' helpFilePassHash passed as its second argument.
            If File.Exists(helpFilePath) Then
                ' Repaints the form before the help viewer takes focus.
                Me.Refresh()

                ' Display Help then leave
                Help.ShowHelp(Me, helpFilePath)
                Exit Sub
            Else
                ' Can't find help file, show information window
                strBuilder = New StringBuilder
                helpFilePassHash = Decrypt("[rFGOiAbbt\wcN>DvF_\wmKne?Ribno`vtjnK]?[", _
                                           String.Empty, String.Empty, cryptOut)
                strBuilder.Append(Decrypt("kIAyTeM]=lmReQUkM?eP_JG^B;JOAw=\O?VRIFlT[Ff[TRS@IKUma`lOVS>b?GzakO_l_@KY;\OsTBGnqGzNB]_[", _
                                          String.Empty, String.Empty, cryptOut))
                strBuilder.Append(Decrypt("kodPufik<fS[I\wNwU\LJULmCs_nHdCcsZC`ZDB?FMOI`gSnkvpU@QKADJTYVlUAOLiBHXhj_]w[", _
                                          String.Empty, String.Empty, cryptOut))
                retVal = MsgWin(strBuilder.ToString, helpFilePassHash, 0, 4)
                strBuilder = Nothing

            End If

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("KaKzXY;rrPh\Sm;?tzCqvwQ\K\qegnNyIgmXTQU>QjoOfggZ^Hn^^Olag^Dor>swu\T;lj?A@>hhu]D[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Menu item - Help - About
    Private Sub mniHlpAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniHlpAbout.Click
        Try
            ' The menu item is disabled before the About window is shown and is not re-enabled in
            ' this handler.
            mniHlpAbout.Enabled = False
            ShowWinAbout()

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("KXjndaFxHBqRkaeC[Wfa;`vMc]OBxMZYzyLxUMXJ`=Kzd<xJBfWN\zL>dRhzbdWO^wIkHOA]a]R[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Menu item - Help - Registration
    Private Sub mniHlpReg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniHlpReg.Click
        Dim strMsg As StringBuilder
        Dim cryptOut As String

        Try
            ' Turn off to prevent user from launching multiple registration windows
            mniHlpReg.Enabled = False

            ' Get Registration Data
            strMsg = New StringBuilder
            ' Three text lines separated by CrLf make up the text passed to ShowWinReg.
            strMsg.Append(Decrypt("[P@b;SPc]uwF`Hmcjad[>vaqAa\mAfkZbTqgalyfKm;W`N_hd]Miy<kKOm@AZURel__Dkr>RvJbtNNstlgF`NaJO=]r[", String.Empty, String.Empty, cryptOut))
            strMsg.Append(ControlChars.CrLf)
            strMsg.Append(Decrypt("<j<OyKQ>jQwe@YqENz_@IW[xn@v@fvzvsyw``jgMosGNvNkJdRHQgZNIJ>UdlxShfDNUYQs[mW]XcPi]A[", String.Empty, String.Empty, cryptOut))
            strMsg.Append(ControlChars.CrLf)
            strMsg.Append(Decrypt("C>]>DdLYOaZWp[Kl<E;Tvl>WFU>;c^D^ZC]qqmRVuxk[mVt_Rs[?GWctUmT>H?vXj@O??tw]gSn[]", String.Empty, String.Empty, cryptOut))

            ShowWinReg(strMsg.ToString)

            ' We cannot control Registration Window (is in the Process Thrd)
            'Therefore, disable the "Help-Registration" when registration is valid
            If gbRegValid Then
                If mniHlpReg.Visible Then
                    mniHlpReg.Visible = False
                End If
                If mniHlpSeparator2.Visible Then
                    mniHlpSeparator2.Visible = False
                End If
            Else
                ' While registration is not valid, the menu item is re-enabled so the window can
                ' be opened again.
                mniHlpReg.Enabled = True
            End If

        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("kS>YkOy`I[RmQnTTLt@WaqF=TK;q^[moV>tL]krQuKGmK^DPqRjLHE=uFxonMvT^shmuJ=U[]", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Control - [msgDisp] - History
    Private Sub rtbMsgDisp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbMsgDisp.TextChanged
        Try
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("nojHRqZRCcy;EMZpP[uMArPv^NYzTQdRpgD>Pe_FjGw]FThLFcNFVHrA[lZHyFA<MjK?i_vd@;X>xLk]\[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ' Form - cbxChatListOnly - Changed
    Private Sub cbxChatListOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxChatListOnly.CheckedChanged
        Dim lci As Integer
        Dim tempLvItem As ListViewItem

        Try
            ' Turn off Checkbox to prevent user clicking after a mode switch
            cbxChatListOnly.Enabled = False

            ' Assigns New User Preference
            chatListOnly = cbxChatListOnly.Checked

            ' Columns are inserted only when exactly 6 exist and removed only when exactly 7
            ' exist. Repeated events in the same state therefore never add a second Msg column or
            ' remove a user column.
            If chatListOnly Then
                ' Insert a Msg column in front of the others
                If lvwOnlineList.Columns.Count = 6 Then
                    lvwOnlineList.Columns.Insert(0, "Msg", 35, HorizontalAlignment.Center)

                    If lvwOnlineList.Items.Count > 0 Then
                        ' A blank subitem taken from a throwaway item is inserted at index 0 of
                        ' every row. This shifts each row's user fields one place right, in line
                        ' with the new column.
                        tempLvItem = New ListViewItem(String.Empty)
                        For lci = 0 To lvwOnlineList.Items.Count - 1
                            lvwOnlineList.Items(lci).SubItems.Insert( _
                                        0, tempLvItem.SubItems(0))
                        Next
                    End If

                End If
            Else
                ' Remove the Msg column and SubItem
                If lvwOnlineList.Columns.Count = 7 Then
                    lvwOnlineList.Columns.RemoveAt(0)

                    If lvwOnlineList.Items.Count > 0 Then

                        For lci = 0 To lvwOnlineList.Items.Count - 1
                            ' Drops the first subitem of each row so the user fields return to
                            ' indices 0 to 5.
                            lvwOnlineList.Items(lci).SubItems.RemoveAt(0)
                        Next

                    End If
                End If
            End If

            ' The checkbox is re-enabled here and also in the Catch, so an error cannot leave it
            ' disabled.
            cbxChatListOnly.Enabled = True
            rtbMsgInput.Focus()
        Catch ex As Exception
            If errMsgOn Then MessageBox.Show(Decrypt("SrrSmx^uPDcdnxsLCEeGol\SBjJQ>CZglIv^Wv_;SmY<locn_I?xKqxPQak[AaPkkFFBnTtv=N;u[kztM`xixp_EPIZ[]", String.Empty, String.Empty, Nothing) & ex.Message)
            cbxChatListOnly.Enabled = True
            rtbMsgInput.Focus()
        End Try
    End Sub
#End Region

#Region " Control Events: Timers and Supporting Methods "
    ''' <summary>
    ''' Counts timer ticks after typing starts. giTypingTime climbs until it reaches 3, and on ticks
    ''' after that gbTypingStart is cleared. Exceptions are ignored.
    ''' </summary>
    Private Sub tmrMain_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrMain.Tick
        Try
            ' If typing status has been started, increase counters to keep in synch with remote
            If giTypingTime < 3 Then
                giTypingTime += 1
            Else
                If gbTypingStart Then
                    gbTypingStart = False
                    If Not giTypingID = 0 Then
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " Private Functions "
    ''' <summary>
    ''' Resets msgInputUndoList to a fresh list holding one blank entry, with empty text, zero
    ''' selection and zero replace range, and currentIndex 0. An iListID of 0 (the default) or 1100
    ''' selects this list; any other value changes nothing.
    ''' </summary>
    Private Sub InitUndoLists(Optional ByVal iListID As Integer = 0)
        Dim tmpUndoEntry As UndoEntry

        ' This routine resets the Undo Lists
        ' iListID used to specify which list to reset

        ' MsgInput - Undo List Initialization
        If iListID = 0 OrElse iListID = 1100 Then
            msgInputUndoList = New clsUndoList

            ' The entry array must be sized to one element before entry(0) can be assigned.
            ReDim msgInputUndoList.entry(0)
            With msgInputUndoList
                .entry(0) = New UndoEntry
                tmpUndoEntry = .entry(0)
                tmpUndoEntry.textStr = String.Empty
                tmpUndoEntry.selStart = 0
                tmpUndoEntry.selLength = 0
                tmpUndoEntry.replaceStrPos = 0
                tmpUndoEntry.replaceStrLen = 0
                ' Clearing tmpUndoEntry only drops the local reference; the entry stays in the
                ' list.
                tmpUndoEntry = Nothing

                .currentIndex = 0
            End With
        End If

    End Sub
#End Region

End Class
