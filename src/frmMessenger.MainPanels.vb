' Lays out the messenger window's split panels and keeps the chat list consistent with the online
' list. When lvwOnlineList is invalidated, chat rows with no matching online row are removed.
' Entries of activeChatList that match an online row then take that row's server name, server host
' name and connect-to address, and lvwChatList is updated in place or given a new row. The resize
' handlers keep panMsg beside panSel inside panMain, and gbxMsgDisp above gbxMsgInput inside
' panMsg, within fixed pixel limits. Left-button drags move the dividers, measured from panMainX
' and panMsgY, which the MouseDown handlers set. Button enabled states follow the item and
' selection counts of both lists, and errors are shown only when errMsgOn is true.
Imports System
Imports System.Xml.Serialization
Imports System.Net
Imports System.Net.Sockets
Imports System.Web
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices


Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Add-to-chat is enabled when anything is selected, or when the online list holds exactly one
    ''' item so that item can be added without being selected; otherwise it is disabled. Each
    ''' Enabled flag is written only when its value actually changes.
    ''' </summary>
    Private Sub lvwOnlineList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwOnlineList.SelectedIndexChanged
        Try
            If lvwOnlineList.SelectedItems.Count > 0 Then
                If btnAddToChat.Enabled = False Then btnAddToChat.Enabled = True
            ElseIf lvwOnlineList.Items.Count = 1 Then
                If btnAddToChat.Enabled = False Then btnAddToChat.Enabled = True
            Else
                If btnAddToChat.Enabled = True Then btnAddToChat.Enabled = False
            End If
        Catch ex As Exception
            ' Any exception here is swallowed unless errMsgOn is true, in which case the Decrypt
            ' result is shown followed by the exception message; every handler in this class
            ' follows the same pattern.
            If errMsgOn = True Then MessageBox.Show(Decrypt("K=bhxc^jZBuwiRSHHpebJCJPfe`Z?G>L[YFq_H>aeAIIrrKVv^mDzF=PLT_[PXUGwpaXE\JsmYjYoWuZRz]d\oCkdymV>Ub]^[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Invalidated fires whenever the online list is invalidated, so the reconciliation below runs
    ''' on every such redraw, not only when the online items change.
    ''' </summary>
    Private Sub lvwOnlineList_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles lvwOnlineList.Invalidated
        Try
            If lvwOnlineList.Items.Count > 0 Then
                Dim i As Integer
                Dim j As Integer
                Dim k As Integer
                ' The online list's name cell is read at subitem k and the following fields at k+1
                ' onward. When chatListOnly is true, every online field is therefore read one
                ' column further right: name at 1, host at 2 and IP at 3, instead of 0, 1 and 2.
                If chatListOnly = True Then
                    k = 1
                Else
                    k = 0
                End If
                If lvwChatList.Items.Count > 0 Then
                    If btnChatSelectAll.Enabled = False Then btnChatSelectAll.Enabled = True
                    ' Rows to drop are collected first and removed after the scan, because
                    ' removing from lvwChatList.Items inside the index loop would shift the later
                    ' indices and skip rows.
                    Dim remList() As ListViewItem
                    Dim aryCount As Integer = 0
                    For i = 0 To lvwChatList.Items.Count - 1
                        Dim listViewItem1 As ListViewItem = lvwChatList.Items.Item(i)
                        Dim listName As String
                        Dim hostName As String
                        Dim IP As String
                        With listViewItem1
                            listName = .SubItems(0).Text
                            hostName = .SubItems(1).Text
                            IP = .SubItems(2).Text
                        End With
                        Dim remChatItem As Boolean = False
                        For j = 0 To lvwOnlineList.Items.Count - 1
                            Dim listViewItem2 As ListViewItem = lvwOnlineList.Items.Item(j)
                            Dim onlineName As String
                            Dim onlineHostName As String
                            Dim onlineIP As String
                            With listViewItem2
                                onlineName = .SubItems(k).Text
                                onlineHostName = .SubItems(k + 1).Text
                                onlineIP = .SubItems(k + 2).Text
                            End With
                            If listName.ToLower = onlineName.ToLower AndAlso hostName.ToLower = onlineHostName.ToLower AndAlso IP = onlineIP Then
                                remChatItem = True
                                Exit For
                            End If
                        Next j
                        If remChatItem = False Then
                            ' The array grows by one slot per unmatched row, so remList always
                            ' holds exactly aryCount items.
                            ReDim Preserve remList(aryCount)
                            remList(aryCount) = listViewItem1
                            aryCount += 1
                        End If
                    Next i
                    If aryCount > 0 Then
                        ' The Do...Loop Until body runs at least once, so the aryCount > 0 check
                        ' above is what keeps it from reading remList(-1). Items are removed from
                        ' the last collected back to the first.
                        Do
                            Dim listViewItem3 As ListViewItem = remList(aryCount - 1)
                            With lvwChatList
                                .BeginUpdate()
                                .Items.Remove(listViewItem3)
                                .EndUpdate()
                            End With
                            aryCount -= 1
                        Loop Until aryCount = 0
                        remList = Nothing
                    End If
                    ' Remove-from-chat is set only after stale rows are gone, because removing a
                    ' selected row changes SelectedItems.Count.
                    If lvwChatList.SelectedItems.Count > 0 Then
                        If btnRemFrChat.Enabled = False Then btnRemFrChat.Enabled = True
                    Else
                        If btnRemFrChat.Enabled = True Then btnRemFrChat.Enabled = False
                    End If
                Else
                    If btnChatSelectAll.Enabled = True Then btnChatSelectAll.Enabled = False
                    If btnRemFrChat.Enabled = True Then btnRemFrChat.Enabled = False
                End If
                ' Each active chat entry is matched against the online rows using the same three
                ' keys. The first match copies any differing server name, server host name or
                ' connect-to text into the array element and flags the entry for the chat-list
                ' update below.
                If activeChatList IsNot Nothing Then
                    For i = 0 To activeChatList.Length - 1
                        Dim activeName As String
                        Dim activeHostName As String
                        Dim activeIP As String
                        Dim activeServerName As String
                        Dim activeServerHostName As String
                        Dim activeConnToIP As String
                        With activeChatList(i)
                            activeName = .name
                            activeHostName = .hostName
                            activeIP = .IP.ToString
                            activeServerName = .serverName
                            activeServerHostName = .serverHostName
                            activeConnToIP = .connectToIP.ToString
                        End With
                        Dim updateChatList As Boolean = False
                        For j = 0 To lvwOnlineList.Items.Count - 1
                            Dim listViewItem2 As ListViewItem = lvwOnlineList.Items.Item(j)
                            Dim onlineName As String
                            Dim onlineHostName As String
                            Dim onlineIP As String
                            Dim onlineServerName As String
                            Dim onlineServerHostName As String
                            Dim onlineConnToIP As String
                            With listViewItem2
                                onlineName = .SubItems(k).Text
                                onlineHostName = .SubItems(k + 1).Text
                                onlineIP = .SubItems(k + 2).Text
                                onlineServerName = .SubItems(k + 3).Text
                                onlineServerHostName = .SubItems(k + 4).Text
                                onlineConnToIP = .SubItems(k + 5).Text
                            End With
                            If activeName.ToLower = onlineName.ToLower AndAlso activeHostName.ToLower = onlineHostName.ToLower AndAlso activeIP = onlineIP Then
                                ' The comparison ignores case, so a server name that differs only
                                ' in letter case is left as it was.
                                If activeServerName.ToLower <> onlineServerName.ToLower Then
                                    activeServerName = onlineServerName
                                    activeChatList(i).serverName = activeServerName
                                End If
                                If activeServerHostName.ToLower <> onlineServerHostName.ToLower Then
                                    activeServerHostName = onlineServerHostName
                                    activeChatList(i).serverHostName = activeServerHostName
                                End If
                                If activeConnToIP <> onlineConnToIP Then
                                    activeConnToIP = onlineConnToIP
                                    ' If the online text does not parse as an address, the array
                                    ' stores 0.0.0.0. activeConnToIP keeps the raw text, and that
                                    ' text is what the chat-list row receives.
                                    Try
                                        activeChatList(i).connectToIP = IPAddress.Parse(activeConnToIP)
                                    Catch ex As Exception
                                        activeChatList(i).connectToIP = IPAddress.Parse("0.0.0.0")
                                    End Try
                                End If
                                updateChatList = True
                                Exit For
                            End If
                        Next j
                        ' The new row has six cells: name, host, IP, server name, server host and
                        ' connect-to. This is the column order the chat list is read in below. The
                        ' row is used only if no existing chat row matches.
                        If updateChatList = True Then
                            Dim listViewItem2 As New ListViewItem(activeName)
                            Dim listItem2SubItems As ListViewItem.ListViewSubItemCollection = listViewItem2.SubItems
                            With listItem2SubItems
                                .Add(activeHostName)
                                .Add(activeIP)
                                .Add(activeServerName)
                                .Add(activeServerHostName)
                                .Add(activeConnToIP)
                            End With
                            If lvwChatList.Items.Count > 0 Then
                                Dim listNameExists As Boolean = False
                                For j = 0 To lvwChatList.Items.Count - 1
                                    Dim listViewItem1 As ListViewItem = lvwChatList.Items.Item(j)
                                    Dim chatItem1SubItems As ListViewItem.ListViewSubItemCollection = listViewItem1.SubItems
                                    Dim listName As String
                                    Dim hostName As String
                                    Dim IP As String
                                    Dim listServerName As String
                                    Dim listServerHostName As String
                                    Dim connToIP As String
                                    With chatItem1SubItems
                                        listName = .Item(0).Text
                                        hostName = .Item(1).Text
                                        IP = .Item(2).Text
                                        listServerName = .Item(3).Text
                                        listServerHostName = .Item(4).Text
                                        connToIP = .Item(5).Text
                                    End With
                                    ' For an existing row with the same three keys, only cells 3
                                    ' to 5 that differ are rewritten, so the row object itself
                                    ' stays in the list.
                                    If activeName.ToLower = listName.ToLower AndAlso activeHostName.ToLower = hostName.ToLower AndAlso activeIP = IP Then
                                        If activeServerName.ToLower <> listServerName.ToLower Then
                                            With lvwChatList
                                                .BeginUpdate()
                                                .Items.Item(j).SubItems(3).Text = activeServerName
                                                .EndUpdate()
                                            End With
                                        End If
                                        If activeServerHostName.ToLower <> listServerHostName.ToLower Then
                                            With lvwChatList
                                                .BeginUpdate()
                                                .Items.Item(j).SubItems(4).Text = activeServerHostName
                                                .EndUpdate()
                                            End With
                                        End If
                                        If activeConnToIP <> connToIP Then
                                            With lvwChatList
                                                .BeginUpdate()
                                                .Items.Item(j).SubItems(5).Text = activeConnToIP
                                                .EndUpdate()
                                            End With
                                        End If
                                        listNameExists = True
                                        Exit For
                                    End If
                                Next j
                                ' An active entry whose person is online but which has no chat row
                                ' gets the new row appended.
                                If listNameExists = False Then
                                    With lvwChatList
                                        .BeginUpdate()
                                        .Items.Add(listViewItem2)
                                        .EndUpdate()
                                    End With
                                End If
                            Else
                                With lvwChatList
                                    .BeginUpdate()
                                    .Items.Add(listViewItem2)
                                    .EndUpdate()
                                End With
                            End If
                        End If
                    Next i
                End If
                ' With at least one online item, Send and online Select-all are enabled.
                ' Add-to-chat follows the same rule as the selection handler: enabled when there
                ' is a selection or exactly one item, disabled when several items exist and none
                ' is selected.
                If btnSend.Enabled = False Then btnSend.Enabled = True
                If btnOnlineSelectAll.Enabled = False Then btnOnlineSelectAll.Enabled = True
                If lvwOnlineList.SelectedItems.Count > 0 Then
                    If btnAddToChat.Enabled = False Then btnAddToChat.Enabled = True
                ElseIf lvwOnlineList.Items.Count > 1 Then
                    If btnAddToChat.Enabled = True Then btnAddToChat.Enabled = False
                ElseIf btnAddToChat.Enabled = False Then
                    btnAddToChat.Enabled = True ' Item count = 1
                End If
            Else
                ' With the online list empty, no chat row could match, so the chat list is cleared
                ' outright and all five buttons are disabled.
                With lvwChatList
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                End With
                If btnSend.Enabled = True Then btnSend.Enabled = False
                If btnOnlineSelectAll.Enabled = True Then btnOnlineSelectAll.Enabled = False
                If btnChatSelectAll.Enabled = True Then btnChatSelectAll.Enabled = False
                If btnAddToChat.Enabled = True Then btnAddToChat.Enabled = False
                If btnRemFrChat.Enabled = True Then btnRemFrChat.Enabled = False
            End If
            ' The chat list is repainted once here, after all the batched BeginUpdate/EndUpdate
            ' changes above.
            lvwChatList.Refresh()
        Catch ex As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("wR<DZb>D@C^YfCzlSl][VSqVmtRWGJ>vCPtGupUOfF=<scESTpaS@Wt\iWXw_oYWNaIuLa>NeR<][m=ix;n]A[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub


    Private Sub panMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panMain.Paint
    End Sub

    ''' <summary>
    ''' Setting panMain.Width or Height inside this handler raises Resize again. The Static
    ''' preventResize flag makes that nested call return at once, and it is cleared on both the
    ''' normal and the error path so later resizes are not blocked.
    ''' </summary>
    Private Sub panMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panMain.Resize
        Static preventResize As Boolean = False
        Try
            If preventResize = True Then Exit Sub
            preventResize = True
            If Me.WindowState <> FormWindowState.Minimized Then
                ' panMain is shrunk to the form, with 8 pixels of horizontal and 45 of vertical
                ' margin, only while the form is at least 535×411. Either way it is never made
                ' smaller than 490×344.
                If panMain.Width > Me.Width - 8 AndAlso Me.Width >= 535 Then panMain.Width = Me.Width - 8
                If panMain.Height > Me.Height - 45 AndAlso Me.Height >= 411 Then panMain.Height = Me.Height - 45
                If panMain.Width < 490 Then panMain.Width = 490
                If panMain.Height < 344 Then panMain.Height = 344
                ' panMsg keeps its current share of the width: panMsg/(panMsg+panSel) times
                ' (panMain.Width − 10). For example, with panMsg 200, panSel 300 and panMain 610,
                ' 200/500×600 gives 240. The Double result is converted when assigned to the
                ' Integer.
                Dim thisWidth As Integer = ((panMsg.Width / (panMsg.Width + panSel.Width)) * (panMain.Width - 10))
                If thisWidth < 193 Then thisWidth = 193
                ' The upper clamp runs after the lower one, so it wins when they conflict. At the
                ' 490 minimum, panMain.Width − 299 is 191, and panMsg ends at 191 rather than 193.
                If thisWidth > panMain.Width - 299 Then thisWidth = panMain.Width - 299
                If panMsg.Width <> thisWidth Then panMsg.Width = thisWidth
                ' panSel takes what is left after panMsg and a 10-pixel allowance, clamped to 289
                ' through panMain.Width − 203, and is placed 8 pixels past panMsg's width.
                ' Continuing the example: 610 − 250 = 360, and Left = 248.
                thisWidth = panMain.Width - (panMsg.Width + 10)
                If thisWidth < 289 Then thisWidth = 289
                If thisWidth > panMain.Width - 203 Then thisWidth = panMain.Width - 203
                If panSel.Width <> thisWidth Then panSel.Width = thisWidth
                If panSel.Left <> panMsg.Width + 8 Then panSel.Left = panMsg.Width + 8
                ' Both side panels are kept 35 pixels shorter than panMain.
                If panMsg.Height <> panMain.Height - 35 Then panMsg.Height = panMain.Height - 35
                If panSel.Height <> panMain.Height - 35 Then panSel.Height = panMain.Height - 35

            End If
            preventResize = False
        Catch ex As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("KUU_XaRFyfgLLoUwF>dwG\fhU\_PLz;eAX;<;sofk\k?MajAM_v>;T;A^rK>_XIu@Ulbk]K[", String.Empty, String.Empty, Nothing) & ex.Message)
            preventResize = False
        End Try

    End Sub

    ''' <summary>
    ''' Mouse events reach panMain only where no child covers it, such as the gap between the two
    ''' panels, so dragging there moves the divider. The two branches below reduce to tmpX = e.X −
    ''' panMainX.
    ''' </summary>
    Private Sub panMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panMain.MouseMove
        Try
            If e.Button = MouseButtons.Left Then
                If panMainX <> e.X Then
                    Dim tmpX As Integer
                    Dim tmpWidth As Integer
                    If panMainX > e.X Then tmpX = 0 - Math.Abs(panMainX - e.X) Else tmpX = Math.Abs(panMainX - e.X)
                    ' The move is applied only if panMsg stays within 193 through panMain.Width −
                    ' 299. For example, panMainX 250 and e.X 260 give tmpX 10, so panMsg grows
                    ' from 240 to 250 and panSel becomes panMain.Width − 260. Changing
                    ' panMsg.Width also raises panMsg_Resize, which re-lays out the message group
                    ' boxes.
                    If panMsg.Width + tmpX >= 193 AndAlso panMsg.Width + tmpX <= panMain.Width - 299 Then
                        panMsg.Width += tmpX
                        tmpWidth = panMain.Width - panMsg.Width - 10
                        If tmpWidth >= 289 AndAlso tmpWidth <= panMain.Width - 203 Then
                            If panSel.Width <> tmpWidth Then panSel.Width = tmpWidth
                            If panSel.Left <> panMsg.Width + 8 Then panSel.Left = panMsg.Width + 8
                        End If
                        panMain.Refresh()
                    End If
                    ' panMainX is updated even when the move was rejected, so movement beyond a
                    ' limit is discarded rather than carried into the next step.
                    panMainX = e.X
                End If
            End If
        Catch ex As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt(";L^wAMtPIWeIBWapGIVkiZswkDwCS=xdnarop`xWoDBDgisovcvbJIUeCADhkXGXLJ>ZjxVDD]X[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The press point is recorded so the first MouseMove measures its distance from where the drag
    ''' began.
    ''' </summary>
    Private Sub panMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panMain.MouseDown
        If e.Button = MouseButtons.Left Then panMainX = e.X
    End Sub


    Private Sub panMsg_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panMsg.Paint
    End Sub

    ''' <summary>
    ''' Uses the same re-entry guard as panMain_Resize. panMsg is kept at least 193×309, and both
    ''' group boxes track its width less 8.
    ''' </summary>
    Private Sub panMsg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panMsg.Resize
        Static preventResize As Boolean = False
        Try
            If preventResize = True Then Exit Sub
            preventResize = True
            If Me.WindowState <> FormWindowState.Minimized Then
                If panMsg.Width < 193 Then panMsg.Width = 193
                If panMsg.Height < 309 Then panMsg.Height = 309
                If gbxMsgDisp.Width <> panMsg.Width - 8 Then
                    gbxMsgDisp.Width = panMsg.Width - 8
                    gbxMsgInput.Width = panMsg.Width - 8
                End If
                ' gbxMsgDisp keeps its share of (panMsg.Height − 8), clamped to 55 through
                ' panMsg.Height − 88. For example, display 200 and input 100 in a panMsg resized
                ' to 408 give 200/300×400 ≈ 266.7, stored as 267.
                Dim thisHeight As Integer = (gbxMsgDisp.Height / (gbxMsgDisp.Height + gbxMsgInput.Height)) * (panMsg.Height - 8)
                If thisHeight < 55 Then thisHeight = 55
                If thisHeight > panMsg.Height - 88 Then thisHeight = panMsg.Height - 88
                If gbxMsgDisp.Height <> thisHeight Then gbxMsgDisp.Height = thisHeight
                ' gbxMsgInput takes the remaining height, clamped to 80 through panMsg.Height −
                ' 63, and starts 7 pixels below the display box's height. Continuing the example:
                ' 408 − 275 = 133, and Top = 274.
                thisHeight = panMsg.Height - (gbxMsgDisp.Height + 8)
                If thisHeight < 80 Then thisHeight = 80
                If thisHeight > panMsg.Height - 63 Then thisHeight = panMsg.Height - 63
                If gbxMsgInput.Height <> thisHeight Then gbxMsgInput.Height = thisHeight
                If gbxMsgInput.Top <> gbxMsgDisp.Height + 7 Then gbxMsgInput.Top = gbxMsgDisp.Height + 7
            End If
            preventResize = False
        Catch ex As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("tqjlIlai_I?ZAfXLUgWmsJVzChYi\fI@_[G[inDOfg[`uRJW[LJQj^k<\bwyJyHQYuo]D[", String.Empty, String.Empty, Nothing) & ex.Message)
            preventResize = False
        End Try
    End Sub

    ''' <summary>
    ''' This is the vertical counterpart of panMain_MouseMove. tmpY = e.Y − panMsgY resizes
    ''' gbxMsgDisp within 55 through panMsg.Height − 88. The input box is adjusted only if its new
    ''' height stays within 80 through panMsg.Height − 63.
    ''' </summary>
    Private Sub panMsg_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panMsg.MouseMove
        Try
            If e.Button = MouseButtons.Left Then
                If panMsgY <> e.Y Then
                    Dim tmpY As Integer
                    Dim tmpHeight As Integer
                    If panMsgY > e.Y Then tmpY = 0 - Math.Abs(panMsgY - e.Y) Else tmpY = Math.Abs(panMsgY - e.Y)
                    If gbxMsgDisp.Height + tmpY >= 55 AndAlso gbxMsgDisp.Height + tmpY <= panMsg.Height - 88 Then
                        gbxMsgDisp.Height += tmpY
                        tmpHeight = panMsg.Height - gbxMsgDisp.Height - 8
                        If tmpHeight >= 80 AndAlso tmpHeight <= panMsg.Height - 63 Then
                            If gbxMsgInput.Height <> tmpHeight Then gbxMsgInput.Height = tmpHeight
                            If gbxMsgInput.Top <> gbxMsgDisp.Height + 7 Then gbxMsgInput.Top = gbxMsgDisp.Height + 7
                        End If
                        panMsg.Refresh()
                    End If
                    ' As with the horizontal drag, the stored position always advances, so
                    ' movement past a limit is dropped.
                    panMsgY = e.Y
                End If
            End If
        Catch ex As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("@MsisuxdkPkbggB<WpUHWYro\pU@f^NfQre^ZpgkHyBwv_z[F_n=ChCvC<cFM>OLk_XCi^J]F[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

    Private Sub panMsg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panMsg.MouseDown
        If e.Button = MouseButtons.Left Then panMsgY = e.Y
    End Sub

    ''' <summary>
    ''' Runs after panMsg_Resize or a vertical drag changes the display box. The word-wrap check box
    ''' stays 86 pixels from its right edge. The text box fills the box less 18 pixels of width and
    ''' 48 of height. cbxChatListOnly sits 20 pixels above the bottom.
    ''' </summary>
    Private Sub gbxMsgDisp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbxMsgDisp.Resize
        Try
            If Me.WindowState <> FormWindowState.Minimized Then
                If cbxMsgDispWordWrap.Left <> gbxMsgDisp.Width - 86 Then
                    cbxMsgDispWordWrap.Left = gbxMsgDisp.Width - 86
                End If
                If rtbMsgDisp.Width <> gbxMsgDisp.Width - 18 Then
                    rtbMsgDisp.Width = gbxMsgDisp.Width - 18
                End If
                If rtbMsgDisp.Height <> gbxMsgDisp.Height - 48 Then
                    rtbMsgDisp.Height = gbxMsgDisp.Height - 48
                End If
                If cbxChatListOnly.Top <> gbxMsgDisp.Height - 20 Then
                    cbxChatListOnly.Top = gbxMsgDisp.Height - 20
                End If
            End If
        Catch ex As Exception
            If errMsgOn = True Then MessageBox.Show(Decrypt("KKqE]NBmp;TF;JRE=RAMZTXhv[q[ypHxIKtjd=nyFnbO[Kp\YBSUJOAGLTsbyH]BppQY?aKni]k[", String.Empty, String.Empty, Nothing) & ex.Message)
        End Try
    End Sub

End Class
