' Shows the notes received from one or more senders and lets the user pick which senders to reply
' to. On load it restores the window size and position, panel sizes, word-wrap choices and
' sender-list column order and widths from shared msgDisp* variables. It then fills the list from
' senderList and seeds the first entry of the reply undo list. On closing it writes the same
' layout values back and releases senderList and winMsgDisp. Selecting rows looks up each row's
' matching senderList entry and shows the combined notes, and the Reply button is enabled only
' while something is selected.
Imports System.ComponentModel
Imports System.Text

Partial Friend Class frmMessageDisplay
    Inherits Form

#Region " Global Variables "

#Region " Windows Form Designer generated code "

#End Region 'Windows Form Designer generated code

#End Region 'Global Variables

#Region " Form Events "

    Private Sub frmMessageDisplay_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' If any step throws, setup stops at that step and the message is shown only when errMsgOn
        ' is set, so later layout, list filling and undo seeding are skipped.
        Try
            ' The form stays hidden while its size, panels and columns are applied, and is made
            ' visible only after the last setup step.
            Visible = False

            ' The four image lists are read from the resource set of frmFlash, each by a key built
            ' from the list's own name plus ".ImageStream".
            Dim resources As New System.Resources.ResourceManager(GetType(frmFlash))
            With imgLED
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(15, 6)
                .ImageStream = CType(resources.GetObject("imgLED.ImageStream"), ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With

            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                .ImageStream = CType(resources.GetObject("btn52x20.ImageStream"), ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With

            With btn58x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(58, 20)
                .ImageStream = CType(resources.GetObject("btn58x20.ImageStream"), ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With

            With btn68x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(68, 20)
                .ImageStream = CType(resources.GetObject("btn68x20.ImageStream"), ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With

            ' Image index 1 of each strip is used as the button background, and each button's list
            ' is chosen by the button's pixel width.
            btnReply.BackgroundImage = btn52x20.Images(1)
            btnClose.BackgroundImage = btn52x20.Images(1)
            btnSelectAll.BackgroundImage = btn58x20.Images(1)

            clearAfterSend = False

            ' Every caption below is produced at run time by passing a stored string and two empty
            ' strings to Decrypt, and the word-wrap caption is reused for both checkboxes.
            Dim decryptErr As String = Nothing
            Dim tempStr As String = "GvVjqGUOHERdGPs^PSr<lc<J`NXmPrMqk^g^IlY^gDPaHWt[]"
            Me.Text = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
            tempStr = "K=wuMX`c]_JMHrbyThuAv=tD<QBM\nigjqaklJMxI]n["
            labSim.Text = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
            tempStr = "?V=dukz_]QYAHIkjn<NmDmp^bd_Z_Zo[]"
            gbxSenderList.Text = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
            tempStr = ";ODl;vmD<`qTvcqvwLP^iKwq=XveT];["
            btnSelectAll.Text = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
            tempStr = "Co<YSn\;Qu?\A@]d>ncnvJxLBT[[]"
            gbxMsgDisp.Text = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
            tempStr = "kgh=E^Um`Ak]NWaBoxsMSUtwYRSpd<aKz]EQh]\["
            gbxReply.Text = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
            tempStr = "PCshxLBxJdAp;kFZouIPi`QxmeB]G["
            cbxMsgDispWordWrap.Text = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
            cbxReplyWordWrap.Text = cbxMsgDispWordWrap.Text
            tempStr = "KS_q;TIh;clZ?hJJPnvNXyf[]"
            btnReply.Text = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
            tempStr = "cRG]dpRa`]`GV;ucCICQkDP[]"
            btnClose.Text = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)

            'set up the window size, position, and other display stuff
            If msgDispMaxWin Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' Restores the saved size first because the centering arithmetic below needs the
                ' form's current width and height.
                Me.Width = msgDispWidth
                Me.Height = msgDispHeight
                If msgDispLeft < 0 Then
                    ' A negative saved left is replaced by a value that centers the form
                    ' horizontally on the primary screen's working area, e.g. working width 1920
                    ' and form width 800 give (1920 - 800) \ 2 = 560.
                    If msgDispLeft <= Me.Width Then msgDispLeft = ((Screen.PrimaryScreen.WorkingArea.Width) - Me.Width) \ 2
                End If
                If msgDispTop < 0 Then
                    ' The same centering applies vertically, e.g. working height 1040 and form
                    ' height 600 give 220.
                    If msgDispTop <= Me.Height Then msgDispTop = ((Screen.PrimaryScreen.WorkingArea.Height) - Me.Height) \ 2
                End If
                Me.Left = msgDispLeft
                Me.Top = msgDispTop
                Me.WindowState = FormWindowState.Normal
            End If

            ' The display panel is kept 8 pixels narrower and 33 pixels shorter than its group
            ' box, so a saved display width of 400 gives a panel width of 392.
            If panMsgDisp.Width <> (msgDispDisplayWidth - 8) Then
                panMsgDisp.Width = msgDispDisplayWidth - 8
            End If

            If panMsgDisp.Height <> (msgDispDisplayHeight - 33) Then
                panMsgDisp.Height = msgDispDisplayHeight - 33
            End If

            ' These sizes were written by the closing handler, so a layout the user dragged is
            ' restored as it was left.
            panListSelection.Width = msgDispPanListWidth
            panListSelection.Height = msgDispPanListHeight
            panSelection.Width = msgDispPanSelWidth
            panSelection.Height = msgDispPanSelHeight
            gbxSenderList.Width = msgDispSenderWidth
            gbxSenderList.Height = msgDispSenderHeight
            ' The message group box sits 8 pixels to the right of the sender group box's saved
            ' width.
            gbxMsgDisp.Left = msgDispSenderWidth + 8
            gbxMsgDisp.Width = msgDispDisplayWidth
            gbxMsgDisp.Height = msgDispDisplayHeight
            cbxMsgDispWordWrap.Checked = msgDispSelMsgWW
            cbxReplyWordWrap.Checked = msgDispReplyWW
            ' The reply box fills what the selection panel leaves of the list panel, e.g. list
            ' height 300 and selection height 120 give top 123 and height 177.
            gbxReply.Top = msgDispPanSelHeight + 3
            gbxReply.Width = msgDispPanSelWidth
            gbxReply.Height = msgDispPanListHeight - (msgDispPanSelHeight + 3)
            rtbMsgDisp.WordWrap = cbxMsgDispWordWrap.Checked
            rtbReply.WordWrap = cbxReplyWordWrap.Checked
            ' Saved column positions are used only if all six are within 0 to 5 and no two are
            ' equal; otherwise default columns are built.
            Dim reorder As Boolean = True
            If msgDispUsrNameIndex < 0 OrElse msgDispUsrNameIndex > 5 _
                OrElse msgDispUsrHostIndex < 0 OrElse msgDispUsrHostIndex > 5 _
                OrElse msgDispUsrIPIndex < 0 OrElse msgDispUsrIPIndex > 5 _
                OrElse msgDispSvrNameIndex < 0 OrElse msgDispSvrNameIndex > 5 _
                OrElse msgDispSvrHostIndex < 0 OrElse msgDispSvrHostIndex > 5 _
                OrElse msgDispSvrIPIndex < 0 OrElse msgDispSvrIPIndex > 5 _
            Then
                reorder = False
            Else
                For i As Int32 = 0 To 5
                    Dim count As Int32 = 0
                    If msgDispUsrNameIndex = i Then count += 1
                    If msgDispUsrHostIndex = i Then count += 1
                    If msgDispUsrIPIndex = i Then count += 1
                    If msgDispSvrNameIndex = i Then count += 1
                    If msgDispSvrHostIndex = i Then count += 1
                    If msgDispSvrIPIndex = i Then count += 1
                    ' For example, if the sender name and server IP were both saved as position 2,
                    ' the count for 2 reaches 2 and the saved order and widths are discarded.
                    If count > 1 Then
                        reorder = False
                        Exit For
                    End If
                Next i
            End If
            If reorder Then
                ' Columns are added in the fixed sub-item order, and each is then moved to its
                ' saved slot.
                With lvwSenderList.Columns
                    ' These header texts are the keys the closing handler matches on to save each
                    ' column's position and width, so a renamed header must be renamed there too.
                    .Add("Sender Name", msgDispUsrNameWidth, HorizontalAlignment.Left)
                    .Add("Sender Host", msgDispUsrHostWidth, HorizontalAlignment.Left)
                    .Add("Sender IP", msgDispUsrIPWidth, HorizontalAlignment.Left)
                    .Add("Server Name", msgDispSvrNameWidth, HorizontalAlignment.Left)
                    .Add("Server Host", msgDispSvrHostWidth, HorizontalAlignment.Left)
                    .Add("Server IP", msgDispSvrIPWidth, HorizontalAlignment.Left)
                End With
                For i As Int32 = 0 To 5
                    With lvwSenderList.Columns
                        If msgDispUsrNameIndex = i Then .Item(0).DisplayIndex = i
                        If msgDispUsrHostIndex = i Then .Item(1).DisplayIndex = i
                        If msgDispUsrIPIndex = i Then .Item(2).DisplayIndex = i
                        If msgDispSvrNameIndex = i Then .Item(3).DisplayIndex = i
                        If msgDispSvrHostIndex = i Then .Item(4).DisplayIndex = i
                        If msgDispSvrIPIndex = i Then .Item(5).DisplayIndex = i
                    End With
                Next i
            Else
                ' Fallback layout used when the saved positions are invalid, with all columns at
                ' width 100 in their natural order.
                With lvwSenderList.Columns
                    .Add("Sender Name", 100, HorizontalAlignment.Left)
                    .Add("Sender Host", 100, HorizontalAlignment.Left)
                    .Add("Sender IP", 100, HorizontalAlignment.Left)
                    .Add("Server Name", 100, HorizontalAlignment.Left)
                    .Add("Server Host", 100, HorizontalAlignment.Left)
                    .Add("Server IP", 100, HorizontalAlignment.Left)
                End With
            End If
            ' Empties the list so the rows below are the only ones present.
            With lvwSenderList
                .BeginUpdate()
                .Items.Clear()
                .EndUpdate()
            End With

            If senderList IsNot Nothing Then
                Dim newItem As ListViewItem
                For i As Int32 = 0 To senderList.Length - 1
                    ' The row text is the sender name and the five sub-items follow in column
                    ' order, which is the order SelectedIndexChanged reads back by sub-item index.
                    newItem = New ListViewItem(senderList(i).name)
                    With newItem.SubItems
                        .Add(senderList(i).hostName)
                        .Add(senderList(i).IP.ToString)
                        .Add(senderList(i).serverName)
                        .Add(senderList(i).serverHostName)
                        .Add(senderList(i).connectToIP.ToString)
                    End With
                    With lvwSenderList
                        .BeginUpdate()
                        .Items.Add(newItem)
                        .EndUpdate()
                    End With
                Next i
                ' The first row is preselected and its note is shown with trailing whitespace
                ' removed.
                lvwSenderList.Items(0).Selected = True
                rtbMsgDisp.Text = senderList(0).note.TrimEnd
                lvwSenderList.Enabled = True
                btnSelectAll.Enabled = True
                btnReply.Enabled = True
            Else
                ' With no sender data the list, Select All and Reply are disabled, so the user can
                ' only read and close.
                lvwSenderList.Enabled = False
                btnSelectAll.Enabled = False
                btnReply.Enabled = False
            End If

            'reply init stuff
            giTypingID = 0
            '(1) init replyUndoList
            InitUndoLists(2100)
            '(2) init the first undo entry
            rtbReply.SelectionStart = rtbReply.TextLength
            ' The caret is placed at the end of the reply text so the first undo entry records
            ' that position.
            rtbReply.SelectionLength = 0
            ' This entry holds the starting state of the reply box and becomes entry 0 of
            ' replyUndoList.
            Dim newEntry As New UndoEntry
            With newEntry
                .textStr = rtbReply.Text
                .selStart = rtbReply.TextLength
                .selLength = 0
            End With
            ' Entry 0 is filled by copying from newEntry, and gbReplyNewUndoEntry is then set to
            ' True.
            replyUndoList.CopyEntry(replyUndoList.entry(0), newEntry)
            gbReplyNewUndoEntry = True

            ' Refresh forces an immediate repaint now that the layout is complete.
            Visible = True
            Refresh()

        Catch ex As Exception
            ' The shown message is the decrypted prefix followed by the exception's own text.
            If errMsgOn Then
                Dim tempStr As String = "ScaQ<NLYCK;[=Ov>rsOHtg@;beDqpMk\\UP@yETiA]F[YCbXp<;I_^xgR>>JOXg[]"
                Dim decryptErr As String = Nothing
                Dim msg As String = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
                MessageBox.Show(msg & ex.Message)
            End If
        End Try

    End Sub

    Private Sub frmMessageDisplay_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

        ' Every time the window is activated, the keyboard goes straight to the reply box.
        rtbReply.Focus()

    End Sub

    Private Sub frmMessageDisplay_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

        Try
            Dim i As Int32
            ' Smallest column width that will be saved, so a column the user shrank to 0 is stored
            ' as 3 and stays reachable next time.
            Dim minSize As Int32 = 3

            ' A maximized window saves position 0,0, and its size is saved from the current Width
            ' and Height below.
            If Me.WindowState = FormWindowState.Maximized Then
                msgDispMaxWin = True
                msgDispLeft = 0
                msgDispTop = 0
            Else
                msgDispMaxWin = False
                ' Position is saved only from a normal window; a minimized window saves 0,0.
                If Me.WindowState = FormWindowState.Normal Then
                    msgDispLeft = Me.Left
                    msgDispTop = Me.Top
                Else
                    msgDispLeft = 0
                    msgDispTop = 0
                End If
            End If
            ' While minimized, Width and Height do not hold the usable size, so the restore bounds
            ' are saved instead.
            If Me.WindowState = FormWindowState.Minimized Then
                msgDispWidth = Me.RestoreBounds.Width
                msgDispHeight = Me.RestoreBounds.Height
            Else
                msgDispWidth = Me.Width
                msgDispHeight = Me.Height
            End If
            ' Panel and group box sizes are saved for the load handler to reapply, including the
            ' -8 and -33 display panel insets.
            msgDispPanListWidth = panListSelection.Width
            msgDispPanListHeight = panListSelection.Height
            msgDispPanSelWidth = panSelection.Width
            msgDispPanSelHeight = panSelection.Height
            msgDispSenderWidth = gbxSenderList.Width
            msgDispSenderHeight = gbxSenderList.Height
            msgDispDisplayWidth = gbxMsgDisp.Width
            msgDispDisplayHeight = gbxMsgDisp.Height
            msgDispSelMsgWW = cbxMsgDispWordWrap.Checked
            msgDispReplyWW = cbxReplyWordWrap.Checked

            'get column width data
            For i = 0 To 5
                ' Columns are identified by header text rather than collection position, and each
                ' one's DisplayIndex is saved as the position the load handler validates.
                Select Case lvwSenderList.Columns(i).Text
                    Case "Sender Name"
                        msgDispUsrNameIndex = lvwSenderList.Columns(i).DisplayIndex
                        ' Widths above minSize are kept as is, so for example width 2 is saved as
                        ' 3 and width 150 as 150.
                        If lvwSenderList.Columns(i).Width > minSize Then
                            msgDispUsrNameWidth = lvwSenderList.Columns(i).Width
                        Else
                            msgDispUsrNameWidth = minSize
                        End If
                        Exit Select
                    Case "Sender Host"
                        msgDispUsrHostIndex = lvwSenderList.Columns(i).DisplayIndex
                        If lvwSenderList.Columns(i).Width > minSize Then
                            msgDispUsrHostWidth = lvwSenderList.Columns(i).Width
                        Else
                            msgDispUsrHostWidth = minSize
                        End If
                        Exit Select
                    Case "Sender IP"
                        msgDispUsrIPIndex = lvwSenderList.Columns(i).DisplayIndex
                        If lvwSenderList.Columns(i).Width > minSize Then
                            msgDispUsrIPWidth = lvwSenderList.Columns(i).Width
                        Else
                            msgDispUsrIPWidth = minSize
                        End If
                        Exit Select
                    Case "Server Name"
                        msgDispSvrNameIndex = lvwSenderList.Columns(i).DisplayIndex
                        If lvwSenderList.Columns(i).Width > minSize Then
                            msgDispSvrNameWidth = lvwSenderList.Columns(i).Width
                        Else
                            msgDispSvrNameWidth = minSize
                        End If
                        Exit Select
                    Case "Server Host"
                        msgDispSvrHostIndex = lvwSenderList.Columns(i).DisplayIndex
                        If lvwSenderList.Columns(i).Width > minSize Then
                            msgDispSvrHostWidth = lvwSenderList.Columns(i).Width
                        Else
                            msgDispSvrHostWidth = minSize
                        End If
                        Exit Select
                    Case "Server IP"
                        msgDispSvrIPIndex = lvwSenderList.Columns(i).DisplayIndex
                        If lvwSenderList.Columns(i).Width > minSize Then
                            msgDispSvrIPWidth = lvwSenderList.Columns(i).Width
                        Else
                            msgDispSvrIPWidth = minSize
                        End If
                        Exit Select
                End Select
            Next i

            ' Releasing these shared references lets a new message window be created and filled
            ' later, and the same is done on the error path.
            senderList = Nothing
            winMsgDisp = Nothing

        Catch ex As Exception
            If errMsgOn Then
                Dim tempStr As String = "c<yDZc[ipbuws]_lzQmVx^ZkRXGGsmWoT]iv@DRVioMoKHRu;=EvMcI]\iutjA<GKEi[]"
                Dim decryptErr As String = Nothing
                Dim msg As String = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
                MessageBox.Show(msg & ex.Message)
            End If
            senderList = Nothing
            winMsgDisp = Nothing
        Finally
            ' A collection is forced whether or not the save succeeded.
            GC.Collect()
        End Try

    End Sub

#End Region 'Form Events

#Region " lvwSenderList Events "

    Private Sub lvwSenderList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lvwSenderList.Click

        Try
            ' Moves focus after a click: to the reply box if it holds only whitespace, to Reply if
            ' text is ready, and to Close when nothing is selected; errors here are ignored.
            If lvwSenderList.Items.Count > 0 Then
                If lvwSenderList.SelectedItems.Count > 0 Then
                    If String.Equals(rtbReply.Text.Trim(), String.Empty) Then  'if no reply text
                        rtbReply.Focus()
                    Else
                        btnReply.Focus()
                    End If
                Else
                    btnClose.Focus()
                End If
            Else
                btnClose.Focus()
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub lvwSenderList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwSenderList.SelectedIndexChanged

        Try
            Dim itemCnt As Int32 = lvwSenderList.Items.Count
            Dim selectCnt As Int32 = lvwSenderList.SelectedItems.Count
            ' Needs sender data, at least one row and at least one selected row; otherwise Reply
            ' is disabled and the note display is cleared.
            If senderList IsNot Nothing AndAlso itemCnt > 0 AndAlso selectCnt > 0 Then
                If btnReply.Enabled = False Then btnReply.Enabled = True
                Dim strBuilder As New StringBuilder
                For i As Int32 = 0 To selectCnt - 1

                    'dump the current item we're looking at into a temp variable
                    Dim current As ListViewItem = lvwSenderList.SelectedItems(i)

                    'grab the values for the current list view selected item so we can
                    'use them to compare with the senderList entries
                    Dim lvwName As String
                    Dim lvwHostName As String
                    Dim lvwIP As String
                    Dim lvwSvrName As String
                    Dim lvwSvrHostName As String
                    Dim lvwConnectIP As String
                    With current
                        ' Sub-item 0 is the row's own text, here the sender name, so indexes 0 to
                        ' 5 match the six columns filled in the load handler.
                        lvwName = .SubItems(0).Text
                        lvwHostName = .SubItems(1).Text
                        lvwIP = .SubItems(2).Text
                        lvwSvrName = .SubItems(3).Text
                        lvwSvrHostName = .SubItems(4).Text
                        lvwConnectIP = .SubItems(5).Text
                    End With

                    'get the values from the senderList entry that we can use to compare against
                    'the listview selected item values....once we find a match, append the
                    'note to our string builder
                    For j As Int32 = 0 To senderList.Length - 1
                        ' Each selected row is compared against senderList entries in order until
                        ' one matches all six fields.
                        If senderList(j) IsNot Nothing Then
                            With senderList(j) 'take a peek at the current entry
                                Dim structName As String = .name
                                Dim structHost As String = .hostName
                                Dim structIP As String = .IP.ToString
                                Dim structSvrName As String = .serverName
                                Dim structSvrHost As String = .serverHostName
                                Dim structSvrIP As String = .connectToIP.ToString
                                ' Names and host names are compared ignoring case, while both IP
                                ' strings must match exactly as ToString produced them.
                                If String.Equals(lvwName.ToLower(), structName.ToLower()) AndAlso String.Equals(lvwHostName.ToLower(), structHost.ToLower()) AndAlso String.Equals(lvwIP, structIP) AndAlso String.Equals(lvwSvrName.ToLower(), structSvrName.ToLower()) AndAlso String.Equals(lvwSvrHostName.ToLower(), structSvrHost.ToLower()) AndAlso String.Equals(lvwConnectIP, structSvrIP) Then
                                    ' Only the first matching entry's note is used, and notes of
                                    ' several selected rows are joined in selection order with no
                                    ' separator.
                                    strBuilder.Append(senderList(j).note)
                                    Exit For
                                End If
                            End With
                        End If
                    Next j

                Next i
                ' If no selected row matched any entry, the previously shown note is left in
                ' place.
                If strBuilder.Length > 0 Then
                    rtbMsgDisp.Text = strBuilder.ToString
                End If

            Else 'nothing selected, buh-byee
                ' Reply is disabled only if currently enabled, so the property is not set when it
                ' already holds the value.
                If btnReply.Enabled Then btnReply.Enabled = False
                rtbMsgDisp.Text = String.Empty
            End If

        Catch ex As Exception
            If errMsgOn Then
                Dim tempStr As String = "kSnOzziE>I\pvAAGgRcNN]mh=fR[tyBr<PgfyWD;dFUWZmyozfpsjCmd;wMXjI`NtNkvP>OT_]jK\fmWpRDPKye>?GlEZZO_TpUBkjJ[]"
                Dim decryptErr As String = Nothing
                Dim msg As String = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
                MessageBox.Show(msg & ex.Message)
            End If
        End Try

    End Sub

    Private Sub lvwSenderList_Invalidated(ByVal sender As Object, ByVal e As InvalidateEventArgs) Handles lvwSenderList.Invalidated

        Try

            ' Repeats the enable check of SelectedIndexChanged on every repaint of the list, but
            ' only clears the display and never rebuilds the notes.
            Dim itemCnt As Int32 = lvwSenderList.Items.Count
            Dim selectCnt As Int32 = lvwSenderList.SelectedItems.Count
            If senderList IsNot Nothing AndAlso itemCnt > 0 AndAlso selectCnt > 0 Then
                If btnReply.Enabled = False Then btnReply.Enabled = True
            Else 'nothing selected, buh-byee
                If btnReply.Enabled Then btnReply.Enabled = False
                rtbMsgDisp.Text = String.Empty
            End If
        Catch ex As Exception
            If errMsgOn Then
                Dim tempStr As String = "GXdP^Sy[<JRgD_jg?rW?C=j@jIhVmcsRNfgWxbOj[EZvY_K>Mdhx\d>nGE[THlTNO\XwKk^PN@=eBz;P@OGeUUa]xwL[]"
                Dim decryptErr As String = Nothing
                Dim msg As String = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
                MessageBox.Show(msg & ex.Message)
            End If
        End Try

    End Sub

#End Region 'lvwSenderList Events

#Region " Button Events "

    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectAll.Click

        Try
            With lvwSenderList
                If .Items.Count > 0 Then
                    ' Acts as a toggle: when every row is already selected the click clears the
                    ' selection, otherwise it selects the remaining rows.
                    If .Items.Count = .SelectedItems.Count Then
                        ' BeginUpdate and EndUpdate hold back repainting while the selection
                        ' changes.
                        .BeginUpdate()
                        .SelectedItems.Clear()
                        .EndUpdate()
                    Else
                        .BeginUpdate()
                        ' Only unselected rows are changed, so each added selection raises
                        ' SelectedIndexChanged, which rebuilds the combined note.
                        For i As Int32 = 0 To .Items.Count - 1
                            If Not .Items(i).Selected Then
                                .Items(i).Selected = True
                            End If
                        Next i
                        .EndUpdate()
                    End If
                End If
            End With
        Catch ex As Exception
            If errMsgOn Then
                Dim tempStr As String = "[aNfrx[CErKTlg>Wb_<orjuvg;sovCxq=SbKFnR>i<@_xSApbSvfbfJlEveGHv\BeKbmBC^FVMdkNT[b_]R["
                Dim decryptErr As String = Nothing
                Dim msg As String = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
                MessageBox.Show(msg & ex.Message)
            End If
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click

        Try
            ' Closing raises the Closing handler, which saves the layout and releases the shared
            ' sender data.
            Me.Close()
        Catch ex As Exception
            If errMsgOn Then
                Dim tempStr As String = "@^DnxoFnuDGgUu;jmPlmTgiG;GlbJqEVrdt]=oOV;z@<vmjdHJU]`dTDG;E?njHGVPfPoF`oN@h]r["
                Dim decryptErr As String = Nothing
                Dim msg As String = Decrypt(tempStr, String.Empty, String.Empty, decryptErr)
                MessageBox.Show(msg & ex.Message)
            End If
            ' After reporting an error the close is attempted again so the window does not stay
            ' open.
            Me.Close()
        End Try

    End Sub

#End Region 'Button Events

End Class
