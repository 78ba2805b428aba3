' Shows the program's current connections in a list view, lets the user disconnect selected rows,
' and copies rows into the accept-only or lock-out access lists. Load builds the columns in an
' order taken from shared index settings, falling back to a fixed order when those settings are
' out of range or collide, and then adds one row per conList entry. btnCloseConnection_Click
' matches each selected row back to conList, rebuilds conList without that entry, sends a
' disconnect message to the matching server or client connection and sets its flag in
' disconnectServer or disconnectClient. The shared conListBusy flag keeps the click and selection
' handlers from running over each other. The Invalidated handler keeps the counters in step and
' stops the status LED once the list has shrunk by the number of rows being disconnected. Closing
' writes column order, widths, position and size back to the shared settings that the next Load
' reads.
Option Strict On
Friend Class frmConnectionList
    Inherits System.Windows.Forms.Form

#Region " code "

    ''' <summary>
    ''' Row count captured when a disconnect starts. The Invalidated handler stops the LED once the
    ''' list holds iTotalEntry - iDiscEntry rows: with 5 rows and 2 selected, it stops when 3
    ''' remain.
    ''' </summary>
    Private iTotalEntry As Integer
    ''' <summary>
    ''' Number of rows that were selected when the disconnect started; it is the amount the list is
    ''' expected to shrink by.
    ''' </summary>
    Private iDiscEntry As Integer

    ''' <summary>
    ''' InitializeComponent must run here, before Load, because Load configures the image lists,
    ''' buttons, labels and list view that it creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Loads the images, the texts, the column layout and the rows. Every failure is caught and
    ''' reported, and the flash window is hidden on every path.
    ''' </summary>
    Private Sub frmConnectionList_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles MyBase.Load
        Try
            ' The form stays hidden while images, texts and columns are set up, and is made
            ' visible only at the end of the Try block. If an exception is raised, it stays
            ' hidden.
            Me.Visible = False
            ' All four image streams are read from the resource set of frmFlash, not from this
            ' form's own resources.
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFlash))
            ' LED frames. Index 0 is the idle image, shown whenever the animation stops; the timer
            ' tick cycles only through indices 1 to Count-1.
            With Me.imgLED
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(15, 6)
                .ImageStream = CType(resources.GetObject("imgLED.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            ' In each button image list, index 0 is shown on MouseDown, index 1 at rest and on
            ' MouseLeave, and index 2 on MouseEnter. The handlers at the end of the class depend
            ' on this layout.
            With Me.btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                .ImageStream = CType(resources.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            With Me.btn58x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(58, 20)
                .ImageStream = CType(resources.GetObject("btn58x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            With Me.btn114x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(114, 20)
                .ImageStream = CType(resources.GetObject("btn114x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            ' Every button starts with its resting image, index 1.
            Me.btnOK.BackgroundImage = btn52x20.Images.Item(1)
            Me.btnListSelectAll.BackgroundImage = btn58x20.Images.Item(1)
            Me.btnListSelectAll.BackgroundImage = btn58x20.Images.Item(1)
            Me.btnCloseConnection.BackgroundImage = btn114x20.Images.Item(1)
            ' The LED starts idle. Frame 0 is shown only if the stream held at least one image,
            ' which avoids an index error on an empty list.
            Me.tmrStatusLED.Enabled = False
            If Me.imgLED.Images.Count > 0 Then
                Me.picStatusLED.Image = Me.imgLED.Images.Item(0)
            End If
            Me.picStatusLED.Refresh()
            ' Size is restored from the shared settings that Closing writes.
            Me.Width = conListWidth
            Me.Height = conListHeight
            ' A negative stored Left (Closing stores -1 when the window is not Normal) means
            ' centre horizontally. A negative value always passes the inner test, because the
            ' width is never negative. Example: a 1920-wide working area and a 600-wide form give
            ' (1920 - 600) \ 2 = 660, using integer division.
            If (conListLeft < 0) Then
                If (conListLeft <= Me.Width) Then
                    conListLeft = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width) \ 2
                End If
            End If
            ' Same rule for Top. Example: a working-area height of 1040 and a form height of 400
            ' give (1040 - 400) \ 2 = 320.
            If (conListTop < 0) Then
                If (conListTop <= Me.Height) Then
                    conListTop = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height) \ 2
                End If
            End If
            ' Because the centred values were written back into conListLeft and conListTop, later
            ' opens reuse them until Closing stores a new position.
            Me.Left = conListLeft
            Me.Top = conListTop
            ' Each caption and label text comes from modRegOps.Decrypt applied to a stored string,
            ' with empty second and third arguments and m_sTo passed as the fourth. The same call
            ' pattern repeats for every text on this form.
            Dim m_sFrom As String = "wM]jTw;EvK^_rIckemIhZxsxs]FXZBlA_N^Ha@tg;wSnffw]C["
            Dim m_sTo As String
            Me.Text = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
            m_sFrom = "cQHLu@wyAv>bQiiGOeX[]"
            Me.btnOK.Text = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
            m_sFrom = "kg`zuSbv>zcKy\pVjOLKSENNsVyXb]j["
            Me.btnListSelectAll.Text = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
            m_sFrom = ";LLGxEypVMeIDEQiIyHKe[_JA]YOO]eNbDuIh]T["
            Me.btnCloseConnection.Text = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
            m_sFrom = "IaJ;]@e<smZ[k=RatyFRE_`]CPquQFfYSWV]F["
            Me.labConnectionList.Text = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
            m_sFrom = "OWEf@Oh[EqwnN[Q=xnDmmsVfnkz@>zv[]"
            Me.labConListCount.Text = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
            m_sFrom = "ZW<NjPKB[A`=h\<>MjtlUCb>Mqv]K["
            Me.labConListSelect.Text = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
            ' Close Connection starts disabled. SelectedIndexChanged and Invalidated enable it
            ' only while at least one row is selected.
            Me.btnCloseConnection.Enabled = False

            ' The Connection List Indices must be unique. 
            ' Build the list view.
            Dim sColType As String
            Dim sColName As String
            Dim sColHostName As String
            Dim sColIP As String
            Dim sColRunAs As String
            Dim bIsIndexOK As Boolean = True
            ' The stored indices are used only if all five lie in 0 to 4 and no two are equal,
            ' which makes them a permutation of the five slots. Example: Type=0, Name=1, Host=2,
            ' IP=3, RunAs=3 passes the range test, but slot 3 counts 2 and the fixed order is used
            ' instead.
            If (conListTypeIndex < 0 OrElse conListTypeIndex > 4 OrElse _
                conListNameIndex < 0 OrElse conListNameIndex > 4 OrElse _
                conListHostIndex < 0 OrElse conListHostIndex > 4 OrElse _
                conListIPIndex < 0 OrElse conListIPIndex > 4 OrElse _
                conListRunAsIndex < 0 OrElse conListRunAsIndex > 4) Then
                ' --- The list indices extend beyond range.
                bIsIndexOK = False
            Else
                ' Counts how many columns claim slot i. A count above 1 means a collision, and the
                ' scan ends early.
                For i As Integer = 0 To 4
                    Dim iCount As Integer = 0
                    If (conListTypeIndex = i) Then iCount += 1
                    If (conListNameIndex = i) Then iCount += 1
                    If (conListHostIndex = i) Then iCount += 1
                    If (conListIPIndex = i) Then iCount += 1
                    If (conListRunAsIndex = i) Then iCount += 1
                    If (iCount > 1) Then
                        ' --- 2 or more columns occupy the same list index.
                        bIsIndexOK = False
                        Exit For
                    End If
                Next
            End If
            ' Header texts are decrypted on both paths, so the valid-index branch and the fallback
            ' branch use the same captions.
            sColType = modRegOps.Decrypt("KtrZTCHMalS`IkrTXf@\I]<[", String.Empty, String.Empty, m_sTo)
            sColName = modRegOps.Decrypt("k[mpr@WLLWs=Z`kKpvpil]A[", String.Empty, String.Empty, m_sTo)
            sColHostName = modRegOps.Decrypt("y=ck[M`Pne_@=wCjfLkrKMw<Tfe]F[", String.Empty, String.Empty, m_sTo)
            sColIP = modRegOps.Decrypt("kk<xtAk;cFXk?YGypOj[]", String.Empty, String.Empty, m_sTo)
            sColRunAs = modRegOps.Decrypt("EHijT_lIEJLx]QkHQjfJZR>]R[", String.Empty, String.Empty, m_sTo)
            If (bIsIndexOK) Then
                ' Pass i adds the column whose index equals i. Since the indices were checked to
                ' be a permutation, exactly one column is added per pass, five in total, in the
                ' stored order. Example: Type=4 and the others at 0 to 3 puts Type last.
                For i As Integer = 0 To 4
                    If (conListTypeIndex = i) Then
                        lvwConList.Columns.Add(sColType, conListTypeWidth, HorizontalAlignment.Left)
                    End If
                    If (conListNameIndex = i) Then
                        lvwConList.Columns.Add(sColName, conListNameWidth, HorizontalAlignment.Left)
                    End If
                    If (conListHostIndex = i) Then
                        lvwConList.Columns.Add(sColHostName, conListHostWidth, HorizontalAlignment.Left)
                    End If
                    If (conListIPIndex = i) Then
                        lvwConList.Columns.Add(sColIP, conListIPWidth, HorizontalAlignment.Left)
                    End If
                    If (conListRunAsIndex = i) Then
                        lvwConList.Columns.Add(sColRunAs, conListRunAsWidth, HorizontalAlignment.Left)
                    End If
                Next
            Else
                ' Fixed fallback order: Type, Name, Host Name, IP, Run As, each with its stored
                ' width.
                With lvwConList.Columns
                    .Add(sColType, conListTypeWidth, HorizontalAlignment.Left)
                    .Add(sColName, conListNameWidth, HorizontalAlignment.Left)
                    .Add(sColHostName, conListHostWidth, HorizontalAlignment.Left)
                    .Add(sColIP, conListIPWidth, HorizontalAlignment.Left)
                    .Add(sColRunAs, conListRunAsWidth, HorizontalAlignment.Left)
                End With
            End If
            ' Clears any rows left over before the list is filled from conList.
            With Me.lvwConList
                .BeginUpdate()
                .Items.Clear()
                .EndUpdate()
            End With

            ' Note: lvwConList.SubItems(0) is NOT matched with lvwConList.Columns(0).Text.
            ' SubItems(0) is treated as the first sub item and has NO correlation with the column header text.
            ' SubItems is a collection of the first sub item to the last. Any column header unused will NOT be 
            ' added. For example, if only Column(0).Text and Column(4).Text is used, only 2 sub items will be 
            ' added: SubItems(0) and SubItems(1). Thus the collection is different from the Columns() collection
            ' and is used only to obtain the values of the sub items.

            ' --- Memory efficient way of comparing strings.
            Dim sMsgType As String = String.Intern(modRegOps.Decrypt("AErHdCnjjbXieqyh`MB`dWt]o[", String.Empty, String.Empty, m_sTo))
            ' sMsgServer and sMsgType are the two labels used for the type and Run As cells.
            ' String.Intern returns the pooled instance, so the same text decrypted again in
            ' btnCloseConnection_Click yields an equal string for matching.
            Dim sMsgServer As String = String.Intern(modRegOps.Decrypt("n\XMe=\FNSH[tlBauWATQWG]N[", String.Empty, String.Empty, m_sTo))
            ' One row per conList element. When conList is Nothing the list stays empty and
            ' Invalidated shows zero counts.
            If (Not conList Is Nothing) Then
                For i As Integer = 0 To conList.Length - 1
                    Dim lvwItem As ListViewItem
                    ' Rows always fill SubItems 0 to 4 in the order type, name, host, IP, run-as,
                    ' whatever the column order. btnCloseConnection_Click and PopupMenuOps read
                    ' them back by these positions. Client entries use name, hostName and IP; all
                    ' other entries use serverName, serverHostName and connectToIP.
                    If (conList(i).connectAsClient) Then
                        lvwItem = New ListViewItem(sMsgType)
                        With lvwItem.SubItems
                            .Add(conList(i).name)
                            .Add(conList(i).hostName)
                            .Add(conList(i).IP.ToString)
                            ' The Run As cell depends only on runAsServer: sMsgServer when it is
                            ' set, sMsgType otherwise, for both kinds of entry.
                            If (conList(i).runAsServer) Then
                                .Add(sMsgServer)
                            Else
                                .Add(sMsgType)
                            End If
                        End With
                    Else
                        lvwItem = New ListViewItem(sMsgServer)
                        With lvwItem.SubItems
                            .Add(conList(i).serverName)
                            .Add(conList(i).serverHostName)
                            .Add(conList(i).connectToIP.ToString)
                            If (conList(i).runAsServer) Then
                                .Add(sMsgServer)
                            Else
                                .Add(sMsgType)
                            End If
                        End With
                    End If
                    ' Each row is added inside its own BeginUpdate/EndUpdate pair.
                    With lvwConList
                        .BeginUpdate()
                        .Items.Add(lvwItem)
                        .EndUpdate()
                    End With
                Next
            End If
            ' Reached only when everything above succeeded.
            Me.Visible = True
            Me.Refresh()
        Catch ex As Exception
            ' Errors are shown only when errMsgOn is set. The shown text is a decrypted prefix
            ' followed by the exception message, the same pattern used by every handler here.
            If (errMsgOn) Then
                Dim m_sFrom As String = "ev[Q^DxtNbgqsmVw>rFzgzi]NMUxJ\NrXXrMkVGswIDDYcFWLxLinQmAm;^U;j\KY^@]h["
                Dim m_sTo As String
                m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
            End If
        Finally
            ' Runs on success and on failure, so the flash window never stays visible after this
            ' form has tried to load.
            If (Not winFlash Is Nothing) Then
                If (winFlash.Visible) Then winFlash.Visible = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closing the form raises the Closing handler, which stores the layout. If Close throws, the
    ''' error is reported and Close is tried once more.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Me.Close()
        Catch ex As Exception
            If (errMsgOn) Then
                Dim m_sFrom As String = "?lGmcGMgOUCGDKD>>@Pc<ux<Lc>t<oJSi@VfIqm_>Y`qYpfKZVV^;sJYGR?LIlfljE`@IPD]c["
                Dim m_sTo As String
                m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
            End If
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Disconnects the selected rows. For each selected row it finds the matching conList entry,
    ''' rebuilds conList without it, then writes a disconnect message to the matching server or
    ''' client connection and flags that connection's index.
    ''' </summary>
    Private Sub btnCloseConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseConnection.Click
        Dim i As Integer
        ' --- Below are NOT statics. After btnClose Enabled = False, the procedure can be re-entered
        Dim iClose As Integer
        Dim iNewLength As Integer
        Dim lvwItem As System.Windows.Forms.ListViewItem
        Dim j As Integer
        Dim discID() As ID
        Dim sTo As String
        Try
            ' Returns while another handler holds conListBusy. The return is inside the Try, so
            ' the Finally below still clears labNote and re-enables the button.
            If (conListBusy) Then Return
            ' Nothing to disconnect without a connection list or without rows.
            If (conList Is Nothing OrElse lvwConList.Items.Count = 0) Then Return
            ' The busy flag and the disabled button block a second run until this one finishes.
            ' The Finally and both catch paths release them again.
            conListBusy = True
            Me.btnCloseConnection.Enabled = False

            ' Starts the LED animation. It is stopped by Invalidated once the expected rows are
            ' gone, or by any of the catch blocks.
            If (Not Me.tmrStatusLED.Enabled) Then Me.tmrStatusLED.Enabled = True

            ' --- Memory efficient way of comparing strings.
            Dim sMsgType As String = String.Intern(modRegOps.Decrypt("AErHdCnjjbXieqyh`MB`dWt]o[", String.Empty, String.Empty, sTo))
            ' Matching below depends on these labels equalling the texts that Load put into the
            ' type column.
            Dim sMsgServer As String = String.Intern(modRegOps.Decrypt("n\XMe=\FNSH[tlBauWATQWG]N[", String.Empty, String.Empty, sTo))

            ' Snapshot for the LED stop test in Invalidated. Example: 6 rows with 2 selected give
            ' iTotalEntry=6 and iDiscEntry=2, so the LED stops at 4 rows.
            iTotalEntry = lvwConList.Items.Count
            iDiscEntry = lvwConList.SelectedItems.Count
            iClose = iDiscEntry

            Try
                ' Ops: Send "Disconnect" message to selected connection by setting disconnect byte(s) to true.
                If (iClose > 0) Then
                    ' One message is built up front and written to every matched peer: the result
                    ' of modRegOps.Hash for "Disconnect", followed by a null character.
                    Dim sMsg As String = modRegOps.Hash("Disconnect") & vbNullChar
                    For i = 0 To iClose - 1
                        ' Selected rows are read by position. This loop removes no rows from the
                        ' list view, so positions stay stable during the loop.
                        lvwItem = lvwConList.SelectedItems.Item(i)
                        Dim msgType As String
                        Dim itemName As String
                        Dim hostName As String
                        Dim sIP As String
                        Dim sRunAs As String
                        With lvwItem
                            ' Cells are read in the fixed SubItems order that Load used, not in
                            ' column order.
                            msgType = .SubItems(0).Text
                            itemName = .SubItems(1).Text
                            hostName = .SubItems(2).Text
                            sIP = .SubItems(3).Text
                            sRunAs = .SubItems(4).Text
                        End With
                        ' --- Locate items in conList() with Index j and update the item's connection
                        ' --- If client is disconnected, set the corresponding element in disconnectClient to True
                        ' --- If server is disconnected, set the corresponding element in disconnectServer to True
                        Dim bIsFound As Boolean = False    ' --- With lvwItem and conList() match
                        ' discID is reset for each selected row. It then collects copies of every
                        ' entry except the matched one.
                        discID = Nothing                   ' --- Used to capture items not found
                        Dim sMsgDisc As String
                        Dim sMsgConn As String
                        Dim sMsgHostName As String
                        Dim sMsgIP As String
                        If (Not conList Is Nothing) Then
                            For j = 0 To conList.Length - 1
                                ' The fields compared are chosen the same way Load chose what to
                                ' display, by connectAsClient, so a row and its source entry
                                ' produce identical strings.
                                Dim tmpID As ID = conList(j)
                                ' --- Find conList(j) and perform connection updates if allowed
                                If (tmpID.connectAsClient) Then
                                    sMsgConn = sMsgType
                                    sMsgDisc = tmpID.name
                                    sMsgHostName = tmpID.hostName
                                    sMsgIP = tmpID.IP.ToString
                                Else
                                    sMsgConn = sMsgServer
                                    sMsgDisc = tmpID.serverName
                                    sMsgHostName = tmpID.serverHostName
                                    sMsgIP = tmpID.connectToIP.ToString
                                End If
                                tmpID = Nothing
                                ' A match needs type, name, host and IP to be equal; the Run As
                                ' cell is not compared. The first match ends the search, so when
                                ' two entries look identical, one selected row removes only one of
                                ' them.
                                If (String.Equals(msgType, sMsgConn) AndAlso String.Equals(itemName, sMsgDisc) _
                                   AndAlso String.Equals(hostName, sMsgHostName) AndAlso String.Equals(sIP, sMsgIP)) Then

                                    ' --- List view and conList() match
                                    Dim k As Integer = -1
                                    ' Copies every other entry through the ID copy constructor.
                                    ' Example: with 3 entries and a match at j=1, discID holds
                                    ' copies of entries 0 and 2, so k ends at 1.
                                    For m As Integer = 0 To conList.Length - 1
                                        If (m <> j) Then
                                            ' --- This connection is to be retained. Add it to the discID() array
                                            k += 1
                                            ReDim Preserve discID(k)
                                            discID(k) = New ID(conList(m))
                                        End If
                                    Next
                                    ' --- Mark the list view and conList() has a match
                                    bIsFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        ' --- Modify the connection list on a match, otherwise do NOTHING
                        If (bIsFound) Then
                            ' conList is rebuilt from discID. When the matched entry was the only
                            ' one, discID is Nothing and conList stays Nothing, so later selected
                            ' rows in this loop find no match and change nothing.
                            conList = Nothing
                            If (Not discID Is Nothing) Then
                                ' iNewLength is the upper bound, not the count, so ReDim
                                ' conList(iNewLength) gives discID.Length elements.
                                iNewLength = discID.Length - 1
                                ReDim conList(iNewLength)
                                For j = 0 To iNewLength
                                    conList(j) = New ID(discID(j))
                                Next
                            End If
                            ' --- Disconnect a server or client by updating the respective disconnect byte array
                            Select Case msgType
                                ' A Select Case on strings compares values. Rows labelled
                                ' sMsgServer are looked up in serverConnection by serverName,
                                ' serverHostName and connectToIP.
                                Case sMsgServer
                                    If (Not serverConnection Is Nothing) Then
                                        ' --- Set matching entries to disconnect
                                        bIsFound = False
                                        For j = 0 To serverConnection.Length - 1
                                            ' Only connections that are present, have a writable
                                            ' stream and carry a connectID are compared. Others
                                            ' are skipped without being flagged.
                                            If (Not serverConnection(j) Is Nothing AndAlso serverConnection(j).socketStream.CanWrite) Then
                                                If (Not serverConnection(j).connectID Is Nothing) Then
                                                    With serverConnection(j).connectID
                                                        sMsgDisc = .serverName
                                                        sMsgHostName = .serverHostName
                                                        sMsgIP = .connectToIP.ToString
                                                    End With
                                                    If (String.Equals(itemName, sMsgDisc) AndAlso _
                                                       String.Equals(hostName, sMsgHostName) AndAlso String.Equals(sIP, sMsgIP)) Then

                                                        ' --- Allow the targeted server to disconnect to avoid an exception
                                                        ' --- when they later attempt to send a response after disconnection
                                                        Try
                                                            ' Write and flush errors are swallowed, so the
                                                            ' disconnect flag below is still set when the peer
                                                            ' cannot be reached.
                                                            serverConnection(j).netWriter.Write(sMsg)
                                                            serverConnection(j).netWriter.Flush()
                                                        Catch ex As Exception
                                                        End Try
                                                        ' Flags the element at the same index as the
                                                        ' connection, only when disconnectServer exists and
                                                        ' is long enough. The search then stops at the first
                                                        ' match.
                                                        If (Not disconnectServer Is Nothing AndAlso j < disconnectServer.Length) Then disconnectServer(j) = True
                                                        bIsFound = True
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                ' Rows labelled sMsgType are looked up in clientConnection by
                                ' name, hostName and IP, mirroring the server branch.
                                Case sMsgType
                                    If (Not clientConnection Is Nothing) Then
                                        ' --- Set matching entries to disconnect
                                        bIsFound = False
                                        For j = 0 To clientConnection.Length - 1
                                            If (Not clientConnection(j) Is Nothing AndAlso clientConnection(j).socketStream.CanWrite) Then
                                                If (Not clientConnection(j).connectID Is Nothing) Then
                                                    With clientConnection(j).connectID
                                                        sMsgDisc = .name
                                                        sMsgHostName = .hostName
                                                        sMsgIP = .IP.ToString
                                                    End With
                                                    If (String.Equals(itemName, sMsgDisc) AndAlso _
                                                       String.Equals(hostName, sMsgHostName) AndAlso String.Equals(sIP, sMsgIP)) Then

                                                        ' --- Allow the targeted client to disconnect to avoid an exception
                                                        ' --- when they later attempt to send a response after disconnection
                                                        Try
                                                            ' As in the server branch, a failed write does not
                                                            ' stop the flag from being set.
                                                            clientConnection(j).netWriter.Write(sMsg)
                                                            clientConnection(j).netWriter.Flush()
                                                        Catch ex As Exception
                                                        End Try
                                                        ' Same bounds check against disconnectClient as for
                                                        ' servers.
                                                        If (Not disconnectClient Is Nothing AndAlso j < disconnectClient.Length) Then disconnectClient(j) = True
                                                        bIsFound = True
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                            End Select
                        End If
                    Next
                End If
            Catch ex As Net.Sockets.SocketException
                ' Socket errors are reported separately from other errors. Execution then
                ' continues after this inner Try, so the busy flag is still released below.
                If (errMsgOn) Then
                    Dim m_sFrom As String = "[chcSKM^fx[yvm_V<wZhrrLrr^<gRgrAYS=h>;i\yLLdRNRfiXbLyu@_\i[UB^NB@=tyKyQsNgMGPXuYafyNPGqFT]\["
                    Dim m_sTo As String
                    m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                    System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
                End If
                ' --- Indicate that SEND/RECEIVE is no longer possible
                ' --- If disconnected by the host or client, do NOT destroy the array. 
                ' --- The ReadWrite function will update the arrays.
                If (tmrStatusLED.Enabled) Then Me.tmrStatusLED.Enabled = False
                ' The LED returns to its idle frame 0, and only if frames were loaded.
                If (Me.imgLED.Images.Count > 0) Then
                    Me.picStatusLED.Image = Me.imgLED.Images.Item(0)
                End If
                Me.picStatusLED.Refresh()
            Catch ex As Exception
                If (errMsgOn) Then
                    Dim m_sFrom As String = "[ItmHKAIp\ily]@FtEetxHHaehMl[LgCbiwDCGYergde<Ds^`ykKOQ=xxaIFTHgiPQOZBDbVc`XKF@RVcVemCVQxf]R["
                    Dim m_sTo As String
                    m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                    System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
                End If
                ' --- Indicate that SEND/RECEIVE is no longer possible
                ' --- If disconnected by the host or client, do NOT destroy the array. 
                ' --- The ReadWrite function will update the arrays.
                If (tmrStatusLED.Enabled) Then Me.tmrStatusLED.Enabled = False
                If (Me.imgLED.Images.Count > 0) Then
                    Me.picStatusLED.Image = Me.imgLED.Images.Item(0)
                End If
                Me.picStatusLED.Refresh()
            End Try
            ' Reached after a normal finish and after either inner catch. It releases the
            ' temporary references and frees conListBusy for the selection handler.
            lvwItem = Nothing
            discID = Nothing
            conListBusy = False

        Catch ex As Exception
            ' Errors outside the inner Try land here. This path also stops the LED and clears
            ' conListBusy, so the form does not stay locked.
            If (errMsgOn) Then
                Dim m_sFrom As String = "[KQxRxYnbt[lZsgRAGCc\g[IgTPTzY=IkUMyp=AGB@pCr>bJlQ>Ic^>hxRun^iQIQg;hOHvfJZROsGkIu]N["
                Dim m_sTo As String
                m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
            End If
            ' --- Indicate that SEND/RECEIVE is no longer possible
            ' --- If disconnected by the host or client, do NOT destroy the array. 
            ' --- The ReadWrite function will update the arrays.
            If (tmrStatusLED.Enabled) Then Me.tmrStatusLED.Enabled = False
            If (Me.imgLED.Images.Count > 0) Then
                Me.picStatusLED.Image = Me.imgLED.Images.Item(0)
            End If
            Me.picStatusLED.Refresh()
            lvwItem = Nothing
            discID = Nothing
            conListBusy = False

        Finally
            ' Runs on every path, early returns included. It clears the note set by
            ' btnCloseConnection_MouseDown, re-enables the button even when nothing was selected,
            ' and forces a collection.
            Me.labNote.Text = String.Empty
            Me.btnCloseConnection.Enabled = True
            System.GC.Collect()

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the selection counter and the Close Connection button in step with the selection. It
    ''' is skipped while a disconnect holds conListBusy.
    ''' </summary>
    Private Sub lvwConList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles lvwConList.SelectedIndexChanged
        Try
            If (conListBusy) Then Return
            conListBusy = True
            Dim iSelectCount As Integer = Me.lvwConList.SelectedItems.Count
            ' The count is interned and compared first, so the label is assigned only when its
            ' text actually changes. This avoids needless redraws.
            Dim sCount As String = String.Intern(iSelectCount.ToString)
            If (Not String.Equals(Me.labSelectCount.Text, sCount)) Then Me.labSelectCount.Text = sCount
            ' Close Connection is enabled only while one or more rows are selected. Each Enabled
            ' change is guarded so it is assigned only when it differs.
            If (iSelectCount > 0) Then
                If (Not Me.btnCloseConnection.Enabled) Then Me.btnCloseConnection.Enabled = True
            Else
                If (Me.btnCloseConnection.Enabled) Then Me.btnCloseConnection.Enabled = False
            End If
            conListBusy = False
        Catch ex As Exception
            If (errMsgOn) Then
                Dim m_sFrom As String = "SUyBd^YSbiau<?ZOwyoyxmep=aRkp@lOxt_WvzSU?KEZisDqWHo`KvV;hJ_NWHe=D[DYiERoi>Fdp?MHkRxdnlJXBFchFIYHrje[]"
                Dim m_sTo As String
                m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every repaint request of the list and re-syncs the list count, the selection count
    ''' and both buttons. sListCount starts at "0" for the empty branch.
    ''' </summary>
    Private Sub lvwConList_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles lvwConList.Invalidated
        Dim sListCount As String = "0"
        Try
            If (Me.lvwConList.Items.Count > 0) Then
                ' --- Memory efficient way of comparing strings.
                sListCount = String.Intern(lvwConList.Items.Count.ToString)
                If (Not String.Equals(Me.labListCount.Text, sListCount)) Then
                    Me.labListCount.Text = sListCount
                End If

                sListCount = String.Intern(lvwConList.SelectedItems.Count.ToString)
                If (Not String.Equals(Me.labSelectCount.Text, sListCount)) Then
                    Me.labSelectCount.Text = sListCount
                End If

                If (lvwConList.SelectedItems.Count > 0) Then
                    If (Not Me.btnCloseConnection.Enabled) Then Me.btnCloseConnection.Enabled = True
                Else
                    If (Me.btnCloseConnection.Enabled) Then Me.btnCloseConnection.Enabled = False
                End If

                ' Select All stays usable whenever there is at least one row.
                If (Not Me.btnListSelectAll.Enabled) Then Me.btnListSelectAll.Enabled = True

            Else    ' No more Connections. Disable the controls.
                ' With no rows, both counters show "0" and both Close Connection and Select All
                ' are disabled.
                If (Not String.Equals(Me.labListCount.Text, sListCount)) Then
                    Me.labListCount.Text = sListCount
                End If
                If (Not String.Equals(Me.labSelectCount.Text, sListCount)) Then
                    Me.labSelectCount.Text = sListCount
                End If

                If (Me.btnCloseConnection.Enabled) Then Me.btnCloseConnection.Enabled = False
                If (Me.btnListSelectAll.Enabled) Then Me.btnListSelectAll.Enabled = False

            End If
        Catch ex As Exception
            If (errMsgOn) Then
                Dim m_sFrom As String = "CYNoRuWIgVq@>?UcenmHAIlMC`YmP;eIUiNLP@Q\``pZCRGixw^FzUmBNir@jYAwhSjJFRztJZOEMKdZ[GwuoQ][]"
                Dim m_sTo As String
                m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
            End If
        Finally
            ' Stops the LED once the list has shrunk to the expected size. Both fields are 0 until
            ' the first disconnect, so before then the LED is reset here only when the list is
            ' empty.
            If (Me.lvwConList.Items.Count = iTotalEntry - iDiscEntry) Then
                If (tmrStatusLED.Enabled) Then Me.tmrStatusLED.Enabled = False
                If (Me.imgLED.Images.Count > 0) Then
                    Me.picStatusLED.Image = Me.imgLED.Images.Item(0)
                End If
                Me.picStatusLED.Refresh()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the selection. If every row is selected, all are deselected; otherwise the
    ''' unselected rows are selected. Example: with 4 rows and 2 selected, one click selects all 4
    ''' and the next click clears them.
    ''' </summary>
    Private Sub btnListSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListSelectAll.Click
        Try
            ' Toggle: Select All / Deselect All
            With lvwConList
                Dim i As Integer
                Dim iCount As Integer = .Items.Count
                If (iCount > 0) Then
                    ' --- Compare number of selected items with total number of items
                    If (.SelectedItems.Count = iCount) Then
                        ' --- All elements are selected. De-select them
                        .BeginUpdate()
                        .SelectedItems.Clear()
                        .EndUpdate()
                    Else
                        ' --- Selected item count < total. Set them to selected, only if unselected
                        .BeginUpdate()
                        ' Only rows that are not yet selected are changed, inside one
                        ' BeginUpdate/EndUpdate pair.
                        For i = 0 To iCount - 1
                            If (Not .Items(i).Selected) Then
                                .Items(i).Selected = True
                            End If
                        Next
                        .EndUpdate()
                    End If
                End If
            End With
        Catch ex As Exception
            If (errMsgOn) Then
                Dim m_sFrom As String = "_T[EkTbx;AmpRihYKgqtI<v[KTRBKqnPId__bLYUz;A^HMpceQaK;HrVRcf@aw_tExH^c^t?rWBFErzsydg>juY[]"
                Dim m_sTo As String
                m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
            End If
            conListBusy = False
        End Try

    End Sub

    ''' <summary>
    ''' Stores the column layout, position and size into the shared settings that Load reads.
    ''' Columns are identified by their header text, and a header matching none of the cases leaves
    ''' its stored index and width unchanged.
    ''' </summary>
    Private Sub frmConnectionList_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles MyBase.Closing
        Try
            Dim i As Integer
            ' j is the minimum stored width. A column 3 pixels wide or narrower, such as one
            ' dragged to 0, is stored as 3.
            Dim j As Integer = 3
            ' In serverMode five columns are read; otherwise only the first three are examined.
            If (serverMode) Then
                For i = 0 To 4
                    ' Select Case compares string values, so interning has no effect on which case
                    ' matches.
                    Select Case String.Intern(lvwConList.Columns.Item(i).Text)
                        Case "Type"
                            conListTypeIndex = i
                            If (lvwConList.Columns.Item(i).Width > j) Then
                                conListTypeWidth = lvwConList.Columns.Item(i).Width
                            Else
                                conListTypeWidth = j
                            End If
                        Case "Name"
                            conListNameIndex = i
                            If (lvwConList.Columns.Item(i).Width > j) Then
                                conListNameWidth = lvwConList.Columns.Item(i).Width
                            Else
                                conListNameWidth = j
                            End If
                        Case "Host Name"
                            conListHostIndex = i
                            If (lvwConList.Columns.Item(i).Width > j) Then
                                conListHostWidth = lvwConList.Columns.Item(i).Width
                            Else
                                conListHostWidth = j
                            End If
                        Case "IP"
                            conListIPIndex = i
                            If (lvwConList.Columns.Item(i).Width > j) Then
                                conListIPWidth = lvwConList.Columns.Item(i).Width
                            Else
                                conListIPWidth = j
                            End If
                        Case "Run As"
                            conListRunAsIndex = i
                            If (lvwConList.Columns.Item(i).Width > j) Then
                                conListRunAsWidth = lvwConList.Columns.Item(i).Width
                            Else
                                conListRunAsWidth = j
                            End If
                    End Select
                Next
            Else
                For i = 0 To 2
                    Select Case String.Intern(lvwConList.Columns.Item(i).Text)
                        Case "Name"
                            conListNameIndex = i
                            If (lvwConList.Columns.Item(i).Width > j) Then
                                conListNameWidth = lvwConList.Columns.Item(i).Width
                            Else
                                conListNameWidth = j
                            End If
                        Case "Host Name"
                            conListHostIndex = i
                            If (lvwConList.Columns.Item(i).Width > j) Then
                                conListHostWidth = lvwConList.Columns.Item(i).Width
                            Else
                                conListHostWidth = j
                            End If
                        Case "IP"
                            conListIPIndex = i
                            If (lvwConList.Columns.Item(i).Width > j) Then
                                conListIPWidth = lvwConList.Columns.Item(i).Width
                            Else
                                conListIPWidth = j
                            End If
                    End Select
                Next
            End If

            ' Retain information
            conList = Nothing

            ' The position is kept only in the Normal state. Minimized or maximized forms store -1
            ' and -1, which Load treats as a request to centre. The size is always stored,
            ' including a maximized size; a minimized form stores the size it returns to.
            If (Me.WindowState = FormWindowState.Normal) Then
                conListLeft = Me.Left
                conListTop = Me.Top
            Else
                ' Reset Left and Top so that the form is centered on open
                conListLeft = -1
                conListTop = -1
            End If
            If Me.WindowState = FormWindowState.Minimized Then
                conListWidth = Me.RestoreBounds.Width
                conListHeight = Me.RestoreBounds.Height
            Else
                conListWidth = Me.Width
                conListHeight = Me.Height
            End If
            ' winConList is set to Nothing here and again on the error path, so it is cleared
            ' however Closing ends.
            winConList = Nothing
        Catch ex As Exception
            If (errMsgOn) Then
                Dim m_sFrom As String = "?utjUuIcm\fpXDpZBKmP=L^?V@g]QlI;Rk_Ovp?gMaev@exZzAsAu[>b[CNUqH^QYoNcm^Nt`y`>zyZp@QLEV>t?eXD[]"
                Dim m_sTo As String
                m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
            End If
            winConList = Nothing
        Finally
            ' Forces a collection after the shared list has been released.
            System.GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' Lays out the panel and its children from the form size, with fixed offsets in pixels. Every
    ''' assignment is guarded by an inequality, so unchanged values raise no further layout events.
    ''' </summary>
    Private Sub panCloseConnection_Resize(ByVal sender As Object, ByVal e As EventArgs) _
    Handles panCloseConnection.Resize
        ' Must use Static flag to reduce recursive calls to panCloseConnection_Resize() at
        ' Connection List window resize as this call leads to label flickering.
        ' panCloseConnection_Resize() is recursively called because scroll bars can automatically appear on the Connection List
        ' Window when resizing the form. This has the (unwanted) side effect of changing the height and width of panCloseConnection
        ' and thus prompt a call on this routine.
        ' This resizing is necessary to take into account the changing Connection List Window size.
        ' Re-entry guard to prevent recursive call of panCloseConnection_Resize()
        Static bInProgress As Boolean = False
        Try
            ' Static bInProgress makes nested calls return at once. Every exit path clears it
            ' again.
            If (bInProgress) Then Return
            bInProgress = True
            ' Save some calculation. No need to process a minimized form
            If (Me.WindowState = FormWindowState.Minimized) Then
                bInProgress = False
                Return
            End If
            ' --- Prevent the Connection List from being drawn too big for the form.
            If (Me.panCloseConnection.Width > Me.Width - 8 AndAlso Me.Width >= 442) Then
                Me.panCloseConnection.Width = Me.Width - 8
            End If
            ' Same rule for height: the panel is capped at the form height less 34 once the form
            ' is at least 302 high. Example: a form 500 high gives at most 466.
            If (Me.panCloseConnection.Height > Me.Height - 34 AndAlso Me.Height >= 302) Then
                Me.panCloseConnection.Height = Me.Height - 34
            End If
            ' --- This section is required in case event OnResize() fired before Form_Load completes for the first time.
            ' --- Prevent the Connection List from drawn too small for the form.
            If (Me.panCloseConnection.Width < 434) Then Me.panCloseConnection.Width = 434
            If (Me.panCloseConnection.Height < 146) Then Me.panCloseConnection.Height = 146
            ' The title label is 217 narrower than the panel up to a panel width of 631, giving
            ' 414, and stays at 414 beyond that. Example: panel 600 gives 383; panel 800 gives
            ' 414.
            If (Me.labConnectionList.Width <> Me.panCloseConnection.Width - 217) Then
                If (Me.panCloseConnection.Width <= 631) Then
                    Me.labConnectionList.Width = Me.panCloseConnection.Width - 217
                ElseIf (Me.labConnectionList.Width <> 414) Then
                    Me.labConnectionList.Width = 414
                End If
            End If
            ' The count labels stay anchored to the right edge. Example: a panel 434 wide places
            ' them at 233, 299, 327 and 393.
            If (Me.labConListCount.Left <> panCloseConnection.Width - 201) Then
                Me.labConListCount.Left = panCloseConnection.Width - 201
            End If
            If (Me.labListCount.Left <> panCloseConnection.Width - 135) Then
                Me.labListCount.Left = panCloseConnection.Width - 135
            End If
            If (Me.labConListSelect.Left <> panCloseConnection.Width - 107) Then
                Me.labConListSelect.Left = panCloseConnection.Width - 107
            End If
            If (Me.labSelectCount.Left <> panCloseConnection.Width - 41) Then
                Me.labSelectCount.Left = panCloseConnection.Width - 41
            End If
            ' The list keeps margins of 20 in width and 80 in height. Example: a 434 by 146 panel
            ' gives a 414 by 66 list.
            If (Me.lvwConList.Width <> Me.panCloseConnection.Width - 20) Then
                Me.lvwConList.Width = Me.panCloseConnection.Width - 20
            End If
            If (Me.lvwConList.Height <> Me.panCloseConnection.Height - 80) Then
                Me.lvwConList.Height = Me.panCloseConnection.Height - 80
            End If
            ' The Close Connection button sits 32 above the panel bottom. The LED, the note and
            ' Select All take their Top from it, so they move with it.
            If (Me.btnCloseConnection.Top <> panCloseConnection.Height - 32) Then
                Me.btnCloseConnection.Top = panCloseConnection.Height - 32
            End If
            If (Me.picStatusLED.Top <> Me.btnCloseConnection.Top - 8) Then
                Me.picStatusLED.Top = Me.btnCloseConnection.Top - 8
            End If
            If (Me.labNote.Top <> Me.btnCloseConnection.Top + 2) Then
                Me.labNote.Top = Me.btnCloseConnection.Top + 2
            End If
            If (Me.btnListSelectAll.Top <> Me.btnCloseConnection.Top) Then
                Me.btnListSelectAll.Top = Me.btnCloseConnection.Top
            End If
            ' OK is placed 64 from the right edge of the panel, on the same row as Close
            ' Connection.
            If (Me.btnOK.Left <> Me.panCloseConnection.Width - 64) Then
                Me.btnOK.Left = Me.panCloseConnection.Width - 64
            End If
            If (Me.btnOK.Top <> Me.btnCloseConnection.Top) Then Me.btnOK.Top = Me.btnCloseConnection.Top
            bInProgress = False
        Catch ex As Exception
            If (errMsgOn) Then
                Dim m_sFrom As String = "kmnp;HOyGKuEkhZWm\WgrcMgsB@CinARihU>k=;wxCSIYW]Bd[;Eli?FzAb]lLDnb[s`H^aIt>O<OtCNd`\[elFM?xC[]"
                Dim m_sTo As String
                m_sFrom = modRegOps.Decrypt(m_sFrom, String.Empty, String.Empty, m_sTo)
                System.Windows.Forms.MessageBox.Show(m_sFrom & ex.Message)
            End If
            bInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Handles only ID 4100, the connection list. Both access-list menu items are shown when rows
    ''' exist and hidden when the list is empty. Errors are ignored.
    ''' </summary>
    Private Sub PopupMenu(ByVal iPopupID As Integer)
        Try
            Dim iListCount As Integer
            Select Case iPopupID
                Case 4100   ' lvwConList
                    iListCount = lvwConList.Items.Count
                    If (iListCount > 0) Then
                        If (Not mniConListAddToAccept.Visible) Then mniConListAddToAccept.Visible = True
                        If (Not mniConListAddToRefuse.Visible) Then mniConListAddToRefuse.Visible = True
                    Else
                        If (mniConListAddToAccept.Visible) Then mniConListAddToAccept.Visible = False
                        If (mniConListAddToRefuse.Visible) Then mniConListAddToRefuse.Visible = False
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs a context-menu action on the connection list, chosen by giObjectID, which the
    ''' right-click handler sets, and by iOpMode: 11 adds to the accept-only list, 12 to the
    ''' lock-out list. isBusy is saved first and restored on both exit paths.
    ''' </summary>
    Private Sub PopupMenuOps(ByVal iOpMode As Integer)
        Dim bIsBusy As Boolean = isBusy
        Dim m_sTo As String
        Try
            Dim i, iListCount, iSelectCount, resp As Integer
            Select Case giObjectID
                Case 4100   ' lvwConList
                    Select Case iOpMode
                        Case 11   ' Add To Accept-Only List
                            ' The menu item is disabled while its action runs and re-enabled
                            ' afterwards, including in the catch block below.
                            Me.mniConListAddToAccept.Enabled = False
                            iListCount = Me.lvwConList.Items.Count
                            iSelectCount = Me.lvwConList.SelectedItems.Count
                            If (iListCount > 0) Then
                                ' A partial selection acts on the selected rows only. When no rows
                                ' or all rows are selected, the else branch acts on every row.
                                ' Example: with 5 rows, 2 selected give 2 entries, and 5 selected
                                ' give all 5.
                                If (iSelectCount > 0 AndAlso iSelectCount < iListCount) Then
                                    Dim sType As String
                                    Dim sCaptionTitle As String
                                    sType = "Ky]]VuLCcIBgcRkLZUAejYdJ`Wi`Wr]evnLaKNOuhObPBYV[]"
                                    sCaptionTitle = modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo)
                                    Dim sMsg As New System.Text.StringBuilder
                                    ' The message wording depends on whether one row or several
                                    ' are involved. Both variants end with a line break followed
                                    ' by the same closing text.
                                    If (iSelectCount = 1) Then
                                        sType = "qkyRS\F[nFsd_nhVaDVxqiIKO]sX>wq;?fVhLH]RfVqK]EI\cM@YBKLdVjBRX]>okktyE=sBO>JP\fK=NBRqkp;=mof]Q["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                        sType = "cAEbagsOKqFCDqkI_?sNTFhGjLeW;oCooC_xYXhkGDCwEp;uQ\YWMAz@NdesMXHf?NCU<JdKfkuKzP_bXUj<fAHW>?WzG[l]F["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                        sType = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sMsg.Append(vbCrLf)
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    Else
                                        sType = "\whxgnlBtZBBZcXosPucbK\Ir\qqhWWe?d^tBLP;?UZDsGIz[\p\J@daWryhjzVwjMe\Z`;Or_C\xggx?_\tCuto_YAmKbRAbyR];["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                        sType = "@=D=`JYFAmcj\dF_u;=IAmjXF`^;o@dJd^tlQ]boyKROHfCYQ@_KkqrllutXaETdtKGDwBx]pWwfZZuO?oC^tHF>rjfJXVI]u["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                        sType = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sMsg.Append(vbCrLf)
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    End If
                                    Dim sMessage As String = sMsg.ToString
                                    ' Only a response of 1 from MsgWin goes on to build the list;
                                    ' any other response leaves acceptOnlyList untouched.
                                    resp = MsgWin(sMessage, sCaptionTitle, 1, 4)
                                    sMsg = Nothing
                                    If (resp = 1) Then
                                        ' ReDim without Preserve replaces acceptOnlyList entirely,
                                        ' so earlier entries are dropped and only the rows chosen
                                        ' now remain.
                                        ReDim acceptOnlyList(iSelectCount - 1)
                                        Dim sHostName As String
                                        Dim sItemName As String
                                        Dim sItemIP As String
                                        For i = 0 To iSelectCount - 1
                                            acceptOnlyList(i) = New clsAccessList
                                            ' In serverMode the name, host and IP are read from
                                            ' SubItems 1 to 3; otherwise from SubItems 0 to 2.
                                            If (serverMode) Then
                                                With Me.lvwConList.SelectedItems(i)
                                                    sItemName = .SubItems(1).Text
                                                    sHostName = .SubItems(2).Text
                                                    sItemIP = .SubItems(3).Text
                                                End With
                                            Else
                                                With Me.lvwConList.SelectedItems(i)
                                                    sItemName = .SubItems(0).Text
                                                    sHostName = .SubItems(1).Text
                                                    sItemIP = .SubItems(2).Text
                                                End With
                                            End If
                                            ' Each entry gets entryOpt 0, the row's IP text as
                                            ' frIP, an empty toIP and the host name. The name cell
                                            ' is read but not stored.
                                            With acceptOnlyList(i)
                                                .entryOpt = 0
                                                .frIP = sItemIP
                                                .toIP = String.Empty
                                                .hostName = sHostName
                                            End With
                                        Next
                                        ' When winAccList does not exist, AccessListEdit is called
                                        ' before AccessListUpdate; otherwise only AccessListUpdate
                                        ' is called.
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If

                                Else
                                    Dim sType As String
                                    Dim sCaptionTitle As String
                                    sType = "kk_p?RysgvKymGngr[Cmdn<`^jVDOGrIXXbkiObtauTsNa\[]"
                                    sCaptionTitle = modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo)
                                    Dim sMsg As New System.Text.StringBuilder
                                    If (iListCount = 1) Then
                                        sType = "wTLxOovXwqb`yiu<mmKRzxil;=ElyMYypX?\VOfOZmxHZTHD`MDhgxEIvC[xYfTTpzFLvosT@jkBCtt]yZJF[[YbVKeYo@I]^["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    Else
                                        sType = ";^qSebiyeSDPxu;xMvxuwOY@NaxI^mdZg\JOP=Xjj`<uhv_CoG_XslNZozynZSPwVZFVAVK@ItWKDqJw<p?]FJ@>_LiBUoSWa\elYHisk]d["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    End If
                                    sType = "V]tQnJFiHe@YH\zIFiaMdjRi^niVq\SpdLlT]jfB?ZSxSqvjoUyPZuxnLact`\AAFW?_XBdDuL=KmC?@^pnKtgnxDTFhvCf]l["
                                    sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    sType = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                    sMsg.Append(vbCrLf)
                                    sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    Dim sMessage As String = sMsg.ToString
                                    resp = MsgWin(sMessage, sCaptionTitle, 1, 4)
                                    sMsg = Nothing
                                    If (resp = 1) Then
                                        ' All-rows variant: the list is sized to every row in the
                                        ' view, and the rows are read through Items rather than
                                        ' SelectedItems.
                                        ReDim acceptOnlyList(iListCount - 1)
                                        Dim sHostName As String
                                        Dim sItemName As String
                                        Dim sItemIP As String
                                        For i = 0 To iListCount - 1
                                            acceptOnlyList(i) = New clsAccessList
                                            If (serverMode) Then
                                                With Me.lvwConList.Items(i)
                                                    sItemName = .SubItems(1).Text
                                                    sHostName = .SubItems(2).Text
                                                    sItemIP = .SubItems(3).Text
                                                End With
                                            Else
                                                With Me.lvwConList.Items(i)
                                                    sItemName = .SubItems(0).Text
                                                    sHostName = .SubItems(1).Text
                                                    sItemIP = .SubItems(2).Text
                                                End With
                                            End If
                                            With acceptOnlyList(i)
                                                .entryOpt = 0
                                                .frIP = sItemIP
                                                .toIP = String.Empty
                                                .hostName = sHostName
                                            End With
                                        Next

                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                End If
                            End If
                            Me.mniConListAddToAccept.Enabled = True
                        ' Lock-out counterpart of mode 11. It uses the same selection rule, dialog
                        ' pattern and entry layout, but writes into lockOutList.
                        Case 12  ' Add To Lock-Out List
                            Me.mniConListAddToRefuse.Enabled = False
                            iListCount = Me.lvwConList.Items.Count
                            iSelectCount = Me.lvwConList.SelectedItems.Count
                            If (iListCount > 0) Then
                                If (iSelectCount > 0 AndAlso iSelectCount < iListCount) Then
                                    Dim sType As String
                                    Dim sCaptionTitle As String
                                    sType = ";dmuj@Vvxx]dj;WOnauSMgsQ[I<ODYbiLMRTOr`geku[]"
                                    sCaptionTitle = modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo)
                                    Dim sMsg As New System.Text.StringBuilder
                                    If (iSelectCount = 1) Then
                                        sType = "dzkEMyzrvP?YCv?eweT@Dc`;tc>OzUhvxRwnKgbXyI^yyLmmWO@wi?Pwa;_wKSW;?HO_nYGzQwQy;FKacLNTBWE]f["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                        sType = "UlLeuVn=>Xh`FPOyrwMpyEICMZw=yMXEGtBm=SezxSZApIaud[pQ`iWSgc^LXGzVuoDWMGAgOi`viWObBVnfrXi]NLhc[YJ]@["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                        sType = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sMsg.Append(vbCrLf)
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    Else
                                        sType = "A@RzGj>JcsnTtfWOMRzMCYTPpGmKJE[p>YFiqifeDmyzq\[AA?TdC;TS<BZ`irSYdg`now<xPYX]\\Er]XvxbfkzzCqnyRe]>["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                        sType = "KGJacS;`vjYbDbQlUqvaAGp`jpezdB`KRPsHMUPogVLcBAjqFXK;Gd^NCqO>ZOxNnKVoOmBnAjt;AWRTUmVu[mko`vc]ych]>["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                        sType = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                        sMsg.Append(vbCrLf)
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    End If
                                    Dim sMessage As String = sMsg.ToString
                                    resp = MsgWin(sMessage, sCaptionTitle, 1, 4)
                                    sMsg = Nothing
                                    If (resp = 1) Then
                                        ' As above, ReDim discards any earlier lockOutList
                                        ' contents.
                                        ReDim lockOutList(iSelectCount - 1)
                                        Dim sHostName As String
                                        Dim sItemName As String
                                        Dim sItemIP As String
                                        For i = 0 To iSelectCount - 1
                                            lockOutList(i) = New clsAccessList
                                            If (serverMode) Then
                                                With Me.lvwConList.SelectedItems(i)
                                                    sItemName = .SubItems(1).Text
                                                    sHostName = .SubItems(2).Text
                                                    sItemIP = .SubItems(3).Text
                                                End With
                                            Else
                                                With Me.lvwConList.SelectedItems(i)
                                                    sItemName = .SubItems(0).Text
                                                    sHostName = .SubItems(1).Text
                                                    sItemIP = .SubItems(2).Text
                                                End With
                                            End If
                                            ' Lock-out entries use the same field layout as
                                            ' accept-only entries: entryOpt 0, frIP from the IP
                                            ' cell, empty toIP and the host name.
                                            With lockOutList(i)
                                                .entryOpt = 0
                                                .frIP = sItemIP
                                                .toIP = String.Empty
                                                .hostName = sHostName
                                            End With
                                        Next
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If

                                Else
                                    ' --- If an item in the Connection List is selected, add that item only to the lock out list.
                                    ' --- Otherwise add all items to the lock out list.
                                    Dim sType As String
                                    Dim sCaptionTitle As String
                                    sType = "kz=uyXjBIe[b_TCG>rKiNhKC=JbHiRy[Hf;]ytV>Rz][]"
                                    sCaptionTitle = modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo)
                                    Dim sMsg As New System.Text.StringBuilder
                                    If (iListCount = 1) Then
                                        sType = "hqkOrMboE`miBuWnheFRMZI>oG@FFLmhnOHjrkuE=gY?[xjVAsA;_\KGftnwtcuj?tEJc>NixNTmWp\UOEmYiKqg]rm];["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    Else
                                        sType = ";STK=lb`YApxQnbYvYCSpNRk`Ekd_;n@[KKaaWIsA<SOKQsJjiz@pKaGgMJJ=KaDZzySGzsJ[qbZ=bjHJt@?L[aZShG;F^eXnOarg]F["
                                        sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    End If
                                    sType = "lIU];M;>\B<jbaJg;KfKsOnjwyvkLjHm^xQgD<hewuAD>;nM>zHNcrdjCN=>EPNLlH@NxXgXgWOOfCFQP_@YJfvTCe`MNwq]V["
                                    sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    sType = "mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C["
                                    sMsg.Append(vbCrLf)
                                    sMsg.Append(modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo))
                                    Dim sMessage As String = sMsg.ToString
                                    resp = MsgWin(sMessage, sCaptionTitle, 1, 4)
                                    sMsg = Nothing
                                    If (resp = 1) Then
                                        ' Every row in the view becomes a lock-out entry when the
                                        ' selection is empty or complete.
                                        ReDim lockOutList(iListCount - 1)
                                        Dim sHostName As String
                                        Dim sItemName As String
                                        Dim sItemIP As String
                                        For i = 0 To iListCount - 1
                                            lockOutList(i) = New clsAccessList
                                            If (serverMode) Then
                                                With Me.lvwConList.Items(i)
                                                    sItemName = .SubItems(1).Text
                                                    sHostName = .SubItems(2).Text
                                                    sItemIP = .SubItems(3).Text
                                                End With
                                            Else
                                                With Me.lvwConList.Items(i)
                                                    sItemName = .SubItems(0).Text
                                                    sHostName = .SubItems(1).Text
                                                    sItemIP = .SubItems(2).Text
                                                End With
                                            End If
                                            With lockOutList(i)
                                                .entryOpt = 0
                                                .frIP = sItemIP
                                                .toIP = String.Empty
                                                .hostName = sHostName
                                            End With
                                        Next
                                        If (winAccList Is Nothing) Then
                                            AccessListEdit()
                                            AccessListUpdate()
                                        Else
                                            AccessListUpdate()
                                        End If
                                    End If
                                End If
                            End If
                            Me.mniConListAddToRefuse.Enabled = True
                    End Select

            End Select
            ' isBusy returns to the value it had on entry, whatever the action did.
            isBusy = bIsBusy
        Catch ex As Exception
            ' On error the disabled menu item is re-enabled, using the same dispatch as the normal
            ' path.
            Select Case giObjectID
                Case 4100   ' lvwConList
                    Select Case iOpMode
                        Case 11
                            Me.mniConListAddToAccept.Enabled = True
                        Case 12
                            Me.mniConListAddToRefuse.Enabled = True
                    End Select
            End Select
            isBusy = bIsBusy
        End Try

    End Sub

    ''' <summary>
    ''' A right click stores 4100 in giObjectID, which PopupMenuOps dispatches on, and sets the
    ''' visibility of the menu items for the current row count. Left clicks do nothing here.
    ''' </summary>
    Private Sub lvwConList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lvwConList.MouseDown
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
                    giObjectID = 4100
                    PopupMenu(giObjectID)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' No action is taken for either button on release.
    ''' </summary>
    Private Sub lvwConList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lvwConList.MouseUp
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Exit Sub
                Case MouseButtons.Right
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ping-pongs the LED between frames 1 and Count-1, keeping frame 0 for idle. The static state
    ''' carries over between runs. Example with 4 frames: 2, 3, hold (direction flips), 2, 1, hold.
    ''' Each end therefore lasts two ticks.
    ''' </summary>
    Private Sub tmrStatusLED_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatusLED.Tick
        Static iStep As Integer = 1
        Static bUP As Boolean = True
        Try
            If (bUP) Then
                If (iStep < imgLED.Images.Count - 1) Then
                    iStep += 1
                    Me.picStatusLED.Image = imgLED.Images(iStep)
                Else
                    bUP = False
                End If
            Else
                If (iStep > 1) Then
                    iStep -= 1
                    Me.picStatusLED.Image = imgLED.Images(iStep)
                Else
                    bUP = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Add To Accept-Only List: mode 11 of PopupMenuOps.
    ''' </summary>
    Private Sub mniConListAddToAccept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mniConListAddToAccept.Click
        ' Add To New/Existing Access List
        PopupMenuOps(11)
    End Sub

    ''' <summary>
    ''' Add To Lock-Out List: mode 12 of PopupMenuOps.
    ''' </summary>
    Private Sub mniConListAddToRefuse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mniConListAddToRefuse.Click
        ' Add To New/Existing Lock-Out List
        PopupMenuOps(12)
    End Sub

#Region " Mouse operations on btnOK "

    ''' <summary>
    ''' OK switches between images 0, 1 and 2 of btn52x20. Its MouseUp handler is empty, so the
    ''' pressed image stays until the mouse leaves; the other two buttons switch to image 2 on
    ''' release.
    ''' </summary>
    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        Me.btnOK.BackgroundImage = btn52x20.Images(0)
    End Sub
    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        Me.btnOK.BackgroundImage = btn52x20.Images(1)
    End Sub
    Private Sub btnOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter
        Me.btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub
    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
    End Sub
#End Region

#Region " Mouse operations on btnListSelectAll "

    ''' <summary>
    ''' Select All uses btn58x20: image 0 while pressed, 1 at rest, and 2 on hover and after
    ''' release.
    ''' </summary>
    Private Sub btnListSelectAll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnListSelectAll.MouseDown
        Me.btnListSelectAll.BackgroundImage = btn58x20.Images(0)
    End Sub
    Private Sub btnListSelectAll_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnListSelectAll.MouseLeave
        Me.btnListSelectAll.BackgroundImage = btn58x20.Images(1)
    End Sub
    Private Sub btnListSelectAll_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnListSelectAll.MouseEnter
        Me.btnListSelectAll.BackgroundImage = btn58x20.Images(2)
    End Sub
    Private Sub btnListSelectAll_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnListSelectAll.MouseUp
        Me.btnListSelectAll.BackgroundImage = btn58x20.Images(2)
    End Sub

#End Region

#Region " Mouse operations on btnCloseConnection "

    ''' <summary>
    ''' Pressing Close Connection starts the LED and shows a note before the Click handler runs.
    ''' btnCloseConnection_Click's Finally clears the note again.
    ''' </summary>
    Private Sub btnCloseConnection_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCloseConnection.MouseDown
        Dim m_sTo As String
        Try
            If (Not Me.tmrStatusLED.Enabled) Then Me.tmrStatusLED.Enabled = True
            Dim sType As String = "ojVM[CuFcV@@GJwQbNTU>f`ztjtCSb^?Hyr[]"
            Me.labNote.Text = modRegOps.Decrypt(sType, String.Empty, String.Empty, m_sTo)
            Me.btnCloseConnection.BackgroundImage = btn114x20.Images(0)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Close Connection uses btn114x20 with the same index meanings as the other buttons.
    ''' </summary>
    Private Sub btnCloseConnection_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCloseConnection.MouseLeave
        Me.btnCloseConnection.BackgroundImage = btn114x20.Images(1)
    End Sub
    Private Sub btnCloseConnection_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCloseConnection.MouseEnter
        Me.btnCloseConnection.BackgroundImage = btn114x20.Images(2)
    End Sub
    Private Sub btnCloseConnection_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCloseConnection.MouseUp
        Me.btnCloseConnection.BackgroundImage = btn114x20.Images(2)
    End Sub
#End Region

#End Region

End Class
