' Prepares the messenger window each time it loads. It hides the form, then fills the button and
' LED image lists from the resources of another form type. It sets control captions from stored
' encoded strings and lays out the panels and list-view columns from one of two groups of saved
' settings: the server group or the client group. Saved column orders are used only when their
' indexes cover every position exactly once; otherwise a fixed default order applies. In server
' mode it also starts the Listener thread. It then seeds the input undo list, creates fresh
' message and status logs, and shows the form, and the Finally block hides winFlash whatever the
' outcome.
Option Strict Off
Option Explicit On 

Imports System.Threading
Imports System.IO
Imports System.Text
Imports System.Resources
Imports System.Net.Sockets
Imports System.Windows.Forms

Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reads many fields that are set outside this method, such as serverMode, the svr* and cli*
    ''' layout settings, chatListOnly, msgEncrypt, gbRegValid, localServer and remoteServerList, so
    ''' these need their final values before the form loads.
    ''' </summary>
    Private Sub frmMessenger_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The outer Try wraps the whole load. Any exception skips every remaining step, including
        ' making the form visible again, and goes to the Catch. The Finally still runs in every
        ' case.
        Try

            ' The form stays hidden while it is resized and its columns are added, so the user
            ' sees only the finished layout. It is made visible again only after every step below
            ' has succeeded.
            Me.Visible = False

            iTrialTimeCount = 0

            Dim sCurrentDate As String
            ' Builds the full weekday, month, day and year text. It is compared with the label
            ' further down so that the label is written only when its text differs.
            sCurrentDate = String.Intern(Format(Now, "dddd, MMMM dd, yyyy"))
            ' The image streams are stored in the resources of frmFlash rather than this form, so
            ' the ResourceManager is bound to that type and each stream is fetched by its resource
            ' key.
            Dim flashResManager As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFlash))
            ' ImageSize has to match the frame size in the stored stream. The LED strip is cut
            ' into 15 by 6 pixel frames, and each frame is one LED state.
            With imgLED
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New System.Drawing.Size(15, 6)
                .ImageStream = CType(flashResManager.GetObject("imgLED.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            ' The four button lists follow the same pattern, one list per button width (52, 58, 68
            ' and 75 pixels, all 20 high), so each button gets a background that fits it exactly.
            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New System.Drawing.Size(52, 20)
                .ImageStream = CType(flashResManager.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            With btn58x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New System.Drawing.Size(58, 20)
                .ImageStream = CType(flashResManager.GetObject("btn58x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            With btn68x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New System.Drawing.Size(68, 20)
                .ImageStream = CType(flashResManager.GetObject("btn68x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            With btn75x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New System.Drawing.Size(75, 20)
                .ImageStream = CType(flashResManager.GetObject("btn75x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            ' Index 1, the second image, is used as the resting background of every button. Each
            ' button stream therefore needs at least two images; otherwise Images(1) throws and
            ' the load ends in the Catch with the form still hidden.
            btnServerListSetup.BackgroundImage = btn52x20.Images(1)

            ' All five 58-pixel buttons share the same second image from that list.
            With btn58x20.Images
                btnSend.BackgroundImage = .Item(1)
                btnRemFrChat.BackgroundImage = .Item(1)
                btnChatSelectAll.BackgroundImage = .Item(1)
                btnAddToChat.BackgroundImage = .Item(1)
                btnOnlineSelectAll.BackgroundImage = .Item(1)
            End With

            ' The two connection buttons use the 68-pixel list and the access-list button uses the
            ' 75-pixel list, again taking index 1.
            btnDisconnect.BackgroundImage = btn68x20.Images(1)
            btnConnect.BackgroundImage = btn68x20.Images(1)
            btnAccessList.BackgroundImage = btn75x20.Images(1)


            ' The LED starts idle, with its timer off and frame 0 shown. The Count check lets the
            ' load continue with an empty LED list and leaves the picture as the designer set it.
            tmrStatusLED.Enabled = False
            If imgLED.Images.Count > 0 Then picStatusLED.Image = imgLED.Images(0)
            picStatusLED.Refresh()

            If Equals(labDate.Text, sCurrentDate) = False Then labDate.Text = sCurrentDate
            ' The clock label starts at the current long time. labDate was updated just above only
            ' if it differed.
            labClock.Text = Now.ToLongTimeString
            clearAfterSend = False




            ' Each caption below is kept as an encoded string and converted to display text by
            ' Decrypt. Only the first argument changes between calls: sEncryptValue is reused for
            ' every caption and sDecryptValue is passed in each time.
            Dim sEncryptValue As String
            Dim sDecryptValue As String
            sEncryptValue = "kkwEWBJrix>qdfvGqV]Bp<dIzI@z]sDAsl[Gk]e["
            gbxMsgDisp.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = ";fagUL=Z>RUFL`ifoi[?rwgGe^W;oFwsQeJaU<\[VUV[pdnK;VMZ?G@g`P[ek]w["
            cbxChatListOnly.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "[fgqBiEw_\qdPqyEiPs_TGx?cwVZzngT=BfhS]c["
            gbxMsgInput.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "s=eWKFoeqpjcKS<o[h\vLiNCzwt]I["
            cbxMsgDispWordWrap.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            ' The input box's word-wrap checkbox copies the display box's caption instead of
            ' decoding a second string.
            cbxMsgInputWordWrap.Text = cbxMsgDispWordWrap.Text

            sEncryptValue = "[CnCcsr>SBmFtX`<nSNYm]z["
            btnSend.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "SeGMjQF>Sx\lr>m<RoK;_y;sEUuczIsh=KSR>p]]N["
            gbxStatus.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "[XxnnsQ`Qs]>GsZjmrjLOLJY;[]=EgmtHIT?l;`ln]o["
            gbxServerList.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "wL^qEhoccaoMvBvXeSYCdix[]"
            btnServerListSetup.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "KPqLZch=>Z_`p\lHEpLjl`WMptYvl]u["
            btnDisconnect.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "kyMyNHph_gBqZshAYHLFlKRcF]H["
            btnConnect.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "VVRp]mYmqwuyZE<gEdZapIRwD`enjOD]l["
            gbxOnlineList.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "Kv[HeC?oSzhn_jR]UgeKwipxT<sZZ]M["
            gbxChatList.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "Ajrl_=sQse_JSRa=WvzrSy\]l["
            btnRemFrChat.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "p=UqB;qZgPs?\][SyFK]w["
            btnAddToChat.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            sEncryptValue = "kgjPLkbHd=y`zd[`tsWC@PV?nGL]j]o["
            btnChatSelectAll.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            ' The online list's select-all button copies the chat list button's caption for the
            ' same reason.
            btnOnlineSelectAll.Text = btnChatSelectAll.Text

            sEncryptValue = "kX@\K]pcN?WiRQKTPRpMzOPMYoaldCy[]"
            btnAccessList.Text = Decrypt(sEncryptValue, String.Empty, String.Empty, sDecryptValue)

            ' args is replaced on every load with a fresh one-element Object array, so whatever it
            ' held before is dropped here.
            Dim argsArray(0) As Object
            args = argsArray

            ' Send starts disabled. Nothing in this method enables it again.
            btnSend.Enabled = False

            ' The layout has two near-identical branches: server mode reads the svr* settings and
            ' client mode reads the cli* settings. A change to the steps in one branch normally
            ' needs the matching change in the other.
            If serverMode = True Then
                ' A saved maximized state skips the stored size and position. The panel
                ' proportions below are applied in either case.
                If svrMaxWin = True Then
                    WindowState = System.Windows.Forms.FormWindowState.Maximized
                Else
                    Me.Width = svrWidth
                    Me.Height = svrHeight

                    ' A negative saved left edge means no usable position, so the window is
                    ' centred horizontally in the primary screen's working area. For example, a
                    ' 1920-wide working area and an 800-wide form give (1920 - 800) \ 2 = 560. The
                    ' result is written back to svrLeft.
                    If svrLeft < 0 Then
                        If svrLeft <= Me.Width Then
                            svrLeft = (((System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width)) \ 2)
                        End If
                    End If

                    ' The same centring applies vertically. A working area 1040 high and a form
                    ' 600 high give (1040 - 600) \ 2 = 220, which is stored back into svrTop.
                    If svrTop < 0 Then
                        If svrTop <= Me.Height Then
                            svrTop = (((System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height)) \ 2)
                        End If
                    End If

                    ' Left and Top are set before WindowState returns to Normal, so the restored
                    ' window opens at the stored or centred spot.
                    Me.Left = svrLeft
                    Me.Top = svrTop
                    WindowState = System.Windows.Forms.FormWindowState.Normal
                End If

                ' The message panel gets its saved share of panMain's width minus 10 pixels kept
                ' for gaps. For example, saved widths 300 and 200 with panMain 510 wide give 300 /
                ' 500 * 500 = 300. The / operator yields a Double, which Option Strict Off lets
                ' convert implicitly, with rounding, to the Integer width. Because only the ratio
                ' of the two saved values counts, the layout scales to the current window size. If
                ' both saved values are zero, the ratio is not a number and the conversion fails
                ' into the Catch.
                panMsg.Width = (((svrPanMsgWidth / (svrPanMsgWidth + svrPanSelWidth)) * (panMain.Width - 10)))
                ' The same ratio method applies vertically with 8 pixels reserved. Saved heights
                ' 120 and 40 with panMsg 408 high give 120 / 160 * 400 = 300 for the display box.
                gbxMsgDisp.Height = (((svrMsgDispHeight / (svrMsgDispHeight + svrMsgInputHeight)) * (panMsg.Height - 8)))
                cbxMsgDispWordWrap.Checked = svrMsgDispWW
                ' The input box sits 7 pixels below the display box and takes the rest of the
                ' height, so the two boxes always fill panMsg's height minus 8. With the 300
                ' above, the input box gets top 307 and height 408 - 308 = 100.
                gbxMsgInput.Top = gbxMsgDisp.Height + 7
                gbxMsgInput.Height = panMsg.Height - (gbxMsgDisp.Height + 8)
                cbxMsgInputWordWrap.Checked = svrMsgInputWW

                ' panSel fills the space to the right of panMsg. With panMsg 300 wide and panMain
                ' 510, panSel gets left 308 and width 510 - 310 = 200.
                panSel.Left = panMsg.Width + 8
                panSel.Width = panMain.Width - (panMsg.Width + 10)
                ' The status panel takes its saved share of panSel's height, with 3 pixels kept
                ' for the gap above panList.
                panStatus.Height = (((svrPanStatHeight / (svrPanStatHeight + svrPanListHeight)) * (panSel.Height - 3)))
                ' A saved index past the end of the server drop-down falls back to the last entry.
                ' With an empty list this becomes -1, which leaves nothing selected.
                If svrListIndex < ddlSelectServer.Items.Count Then
                    ddlSelectServer.SelectedIndex = svrListIndex
                Else
                    ddlSelectServer.SelectedIndex = ddlSelectServer.Items.Count - 1
                End If
                ' panList starts 3 pixels below panStatus and takes the remaining height of
                ' panSel, so the two panels always fill it together.
                panList.Top = panStatus.Height + 3
                panList.Height = panSel.Height - (panStatus.Height + 3)

                ' The chat and online boxes split panList's width by the saved ratio, with 15
                ' pixels kept for margins and the gap, and the online box starts 8 pixels after
                ' the chat box. For example, saved widths 1 and 1 with panList 415 wide give 200
                ' and 200.
                gbxChatList.Width = (((svrChatWidth / (svrChatWidth + svrOnlineWidth)) * (panList.Width - 15)))
                gbxOnlineList.Left = gbxChatList.Width + 8
                gbxOnlineList.Width = panList.Width - (gbxChatList.Width + 15)

                ' The saved input width decides which labels show. Above 327, both date and clock
                ' show; from 252 to 327, only the date; at 251 or less, neither. For example, a
                ' saved width of 300 shows the date and hides the clock.
                If svrMsgInputWidth > 327 Then
                    labDate.Visible = True
                    labClock.Visible = True
                ElseIf svrMsgInputWidth > 251 Then
                    labDate.Visible = True
                    labClock.Visible = False
                Else
                    labDate.Visible = False
                    labClock.Visible = False
                End If

                ' Checks whether the three saved status-column indexes form an arrangement of
                ' positions 0, 1 and 2. Each index must lie in range, and then the loop counts,
                ' for each position, how many indexes claim it. Three in-range values with no
                ' count above 1 fill every position exactly once.
                Dim bSvrStatMsgControl As Boolean

                bSvrStatMsgControl = True
                If svrStatMsgIndex < 0 OrElse svrStatMsgIndex > 2 OrElse svrStatTimeIndex < 0 OrElse _
                   svrStatTimeIndex > 2 OrElse svrStatDateIndex < 0 OrElse svrStatDateIndex > 2 Then

                    bSvrStatMsgControl = False
                Else
                    Dim g As Integer
                    Dim gg As Integer
                    For gg = 0 To 2
                        g = 0
                        If svrStatMsgIndex = gg Then g += 1
                        If svrStatTimeIndex = gg Then g += 1
                        If svrStatDateIndex = gg Then g += 1
                        ' For example, message 0, time 0 and date 2 give a count of 2 at position
                        ' 0, so the saved order is rejected and the default is used.
                        If g > 1 Then
                            bSvrStatMsgControl = False
                            Exit For
                        End If
                    Next gg
                End If
                ' Columns are added one position at a time. On each pass, the field whose saved
                ' index equals the pass number is added, so the ListView order follows the saved
                ' indexes. For example, message 2, time 0 and date 1 add Time, Date, Message. The
                ' check above guarantees exactly one column per pass. The g counter is reset here
                ' but not read.
                If bSvrStatMsgControl = True Then
                    Dim g As Integer
                    Dim gg As Integer

                    For gg = 0 To 2
                        g = 0
                        If svrStatMsgIndex = gg Then
                            lvwStatusDisp.Columns.Add("Message", svrStatMsgWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If svrStatTimeIndex = gg Then
                            lvwStatusDisp.Columns.Add("Time", svrStatTimeWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If svrStatDateIndex = gg Then
                            lvwStatusDisp.Columns.Add("Date", svrStatDateWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                    Next gg
                Else
                    ' When the saved order is rejected, the columns are added as Message, Time,
                    ' Date, still using the saved widths.
                    With lvwStatusDisp.Columns

                        .Add("Message", svrStatMsgWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Time", svrStatTimeWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Date", svrStatDateWidth, System.Windows.Forms.HorizontalAlignment.Left)
                    End With
                End If

                ' Runs the same arrangement check for the six chat-list fields over positions 0 to
                ' 5. For example, indexes 0 to 5 in any order pass, while two fields at 3 or any
                ' index of 6 fail.
                Dim bSvrChatControl As Boolean

                bSvrChatControl = True
                If svrChatUsrNameIndex < 0 OrElse _
                   svrChatUsrNameIndex > 5 OrElse _
                   svrChatUsrHostIndex < 0 OrElse _
                   svrChatUsrHostIndex > 5 OrElse _
                   svrChatUsrIPIndex < 0 OrElse _
                   svrChatUsrIPIndex > 5 OrElse _
                   svrChatSvrNameIndex < 0 OrElse _
                   svrChatSvrNameIndex > 5 OrElse _
                   svrChatSvrHostIndex < 0 OrElse _
                   svrChatSvrHostIndex > 5 OrElse _
                   svrChatSvrIPIndex < 0 OrElse _
                   svrChatSvrIPIndex > 5 Then

                    bSvrChatControl = False

                Else
                    Dim g As Integer
                    Dim gg As Integer

                    For gg = 0 To 5
                        g = 0
                        If svrChatUsrNameIndex = gg Then g += 1
                        If svrChatUsrHostIndex = gg Then g += 1
                        If svrChatUsrIPIndex = gg Then g += 1
                        If svrChatSvrNameIndex = gg Then g += 1
                        If svrChatSvrHostIndex = gg Then g += 1
                        If svrChatSvrIPIndex = gg Then g += 1
                        If g > 1 Then
                            bSvrChatControl = False
                            Exit For
                        End If
                    Next gg
                End If

                ' Six passes add the chat columns in saved order, each with its saved width. The
                ' user name, user host, user IP, server name, server host and server IP columns
                ' each appear once.
                If bSvrChatControl = True Then
                    Dim g As Integer
                    Dim gg As Integer

                    For gg = 0 To 5

                        g = 0
                        If svrChatUsrNameIndex = gg Then
                            lvwChatList.Columns.Add("User Name", svrChatUsrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If svrChatUsrHostIndex = gg Then
                            lvwChatList.Columns.Add("User Host", svrChatUsrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If svrChatUsrIPIndex = gg Then
                            lvwChatList.Columns.Add("User IP", svrChatUsrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If svrChatSvrNameIndex = gg Then
                            lvwChatList.Columns.Add("Server Name", svrChatSvrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If svrChatSvrHostIndex = gg Then
                            lvwChatList.Columns.Add("Server Host", svrChatSvrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If svrChatSvrIPIndex = gg Then
                            lvwChatList.Columns.Add("Server IP", svrChatSvrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If

                    Next gg
                Else
                    ' The chat fallback uses the fixed default order and a width of 100 for every
                    ' column, ignoring the saved widths, unlike the status fallback above.
                    With lvwChatList.Columns

                        .Add("User Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("User Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("User IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Server Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Server Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Server IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                    End With
                End If

                ' The online list's columns depend on chatListOnly. When it is True, a seventh,
                ' flag column exists and seven indexes must cover positions 0 to 6. Otherwise the
                ' flag index is not checked at all, and the six other indexes must cover 0 to 5.
                Dim bSvrOnlineControl As Boolean

                bSvrOnlineControl = True
                If chatListOnly = True Then
                    If svrOnlineFlagIndex < 0 OrElse _
                       svrOnlineFlagIndex > 6 OrElse _
                       svrOnlineUsrNameIndex < 0 OrElse _
                       svrOnlineUsrNameIndex > 6 OrElse _
                       svrOnlineUsrHostIndex < 0 OrElse _
                       svrOnlineUsrHostIndex > 6 OrElse _
                       svrOnlineUsrIPIndex < 0 OrElse _
                       svrOnlineUsrIPIndex > 6 OrElse _
                       svrOnlineSvrNameIndex < 0 OrElse _
                       svrOnlineSvrNameIndex > 6 OrElse _
                       svrOnlineSvrHostIndex < 0 OrElse _
                       svrOnlineSvrHostIndex > 6 OrElse _
                       svrOnlineSvrIPIndex < 0 OrElse _
                       svrOnlineSvrIPIndex > 6 Then

                        bSvrOnlineControl = False

                    Else
                        Dim g As Integer
                        Dim gg As Integer

                        For gg = 0 To 6

                            g = 0
                            If svrOnlineFlagIndex = gg Then g += 1
                            If svrOnlineUsrNameIndex = gg Then g += 1
                            If svrOnlineUsrHostIndex = gg Then g += 1
                            If svrOnlineUsrIPIndex = gg Then g += 1
                            If svrOnlineSvrNameIndex = gg Then g += 1
                            If svrOnlineSvrHostIndex = gg Then g += 1
                            If svrOnlineSvrIPIndex = gg Then g += 1
                            ' For example, with chatListOnly True, flag 6 and server IP 6 give a
                            ' count of 2 at position 6, so the saved online order is dropped.
                            If g > 1 Then
                                bSvrOnlineControl = False
                                Exit For
                            End If

                        Next gg
                    End If
                Else
                    If svrOnlineUsrNameIndex < 0 OrElse _
                       svrOnlineUsrNameIndex > 5 OrElse _
                       svrOnlineUsrHostIndex < 0 OrElse _
                       svrOnlineUsrHostIndex > 5 OrElse _
                       svrOnlineUsrIPIndex < 0 OrElse _
                       svrOnlineUsrIPIndex > 5 OrElse _
                       svrOnlineSvrNameIndex < 0 OrElse _
                       svrOnlineSvrNameIndex > 5 OrElse _
                       svrOnlineSvrHostIndex < 0 OrElse _
                       svrOnlineSvrHostIndex > 5 OrElse _
                       svrOnlineSvrIPIndex < 0 OrElse _
                       svrOnlineSvrIPIndex > 5 Then

                        bSvrOnlineControl = False
                    Else
                        Dim g As Integer
                        Dim gg As Integer

                        For gg = 0 To 5

                            g = 0
                            If svrOnlineUsrNameIndex = gg Then g += 1
                            If svrOnlineUsrHostIndex = gg Then g += 1
                            If svrOnlineUsrIPIndex = gg Then g += 1
                            If svrOnlineSvrNameIndex = gg Then g += 1
                            If svrOnlineSvrHostIndex = gg Then g += 1
                            If svrOnlineSvrIPIndex = gg Then g += 1
                            If g > 1 Then
                                bSvrOnlineControl = False
                                Exit For
                            End If
                        Next gg
                    End If
                End If

                ' These add the online columns in saved order, either seven columns or six
                ' depending on chatListOnly, matching the check just made.
                If bSvrOnlineControl = True Then
                    If chatListOnly = True Then
                        Dim g As Integer
                        Dim gg As Integer

                        For gg = 0 To 6

                            g = 0
                            ' The flag column is titled Msg, is fixed at 35 pixels and centred,
                            ' and has no saved width of its own.
                            If svrOnlineFlagIndex = gg Then
                                lvwOnlineList.Columns.Add("Msg", 35, System.Windows.Forms.HorizontalAlignment.Center)
                            End If
                            If svrOnlineUsrNameIndex = gg Then
                                lvwOnlineList.Columns.Add("User Name", svrOnlineUsrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineUsrHostIndex = gg Then
                                lvwOnlineList.Columns.Add("User Host", svrOnlineUsrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineUsrIPIndex = gg Then
                                lvwOnlineList.Columns.Add("User IP", svrOnlineUsrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineSvrNameIndex = gg Then
                                lvwOnlineList.Columns.Add("Server Name", svrOnlineSvrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineSvrHostIndex = gg Then
                                lvwOnlineList.Columns.Add("Server Host", svrOnlineSvrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineSvrIPIndex = gg Then
                                lvwOnlineList.Columns.Add("Server IP", svrOnlineSvrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                        Next gg
                    Else
                        Dim g As Integer
                        Dim gg As Integer

                        For gg = 0 To 5

                            g = 0
                            If svrOnlineUsrNameIndex = gg Then
                                lvwOnlineList.Columns.Add("User Name", svrOnlineUsrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineUsrHostIndex = gg Then
                                lvwOnlineList.Columns.Add("User Host", svrOnlineUsrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineUsrIPIndex = gg Then
                                lvwOnlineList.Columns.Add("User IP", svrOnlineUsrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineSvrNameIndex = gg Then
                                lvwOnlineList.Columns.Add("Server Name", svrOnlineSvrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineSvrHostIndex = gg Then
                                lvwOnlineList.Columns.Add("Server Host", svrOnlineSvrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If svrOnlineSvrIPIndex = gg Then
                                lvwOnlineList.Columns.Add("Server IP", svrOnlineSvrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If

                        Next gg
                    End If
                Else
                    ' The online fallback puts the flag column first when chatListOnly is True,
                    ' then the six fixed fields at 100 pixels each.
                    If chatListOnly = True Then
                        With lvwOnlineList.Columns
                            .Add("Msg", 35, System.Windows.Forms.HorizontalAlignment.Center)
                            .Add("User Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("User Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("User IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        End With
                    Else
                        With lvwOnlineList.Columns
                            .Add("User Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("User Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("User IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        End With
                    End If
                End If


                ' Shows the local server's name, address and port, separated by five spaces. When
                ' localServer is Nothing, labHostID keeps its previous text.
                If Not localServer Is Nothing Then
                    Dim sb As StringBuilder = New StringBuilder
                    With sb
                        .Append("Local Server: ")
                        .Append(localServer.name)
                        .Append(Space(5))
                        .Append("IP: ")
                        .Append(localServer.IP.ToString)
                        .Append(Space(5))
                        .Append("Port: ")
                        .Append(localServer.port.ToString)
                    End With

                    labHostID.Text = sb.ToString
                    sb = Nothing
                End If


                ' These two menu entries are shown only in server mode. The client branch hides
                ' them.
                mniTooSeparator3.Visible = True
                mniTooConList.Visible = True

                ' Listener starts on a new thread only after the server layout is done. From here
                ' on it runs at the same time as the rest of this method and the UI thread.
                Dim tListener As Thread = New Thread(AddressOf Listener)
                tListener.Start()

            Else
                ' The client branch repeats the server steps using the cli* settings, with the
                ' same centring, ratios, gaps and fallbacks.
                If cliMaxWin = True Then
                    WindowState = System.Windows.Forms.FormWindowState.Maximized
                Else
                    Me.Width = cliWidth
                    Me.Height = cliHeight

                    ' As in server mode, a negative saved position is replaced by the centred one
                    ' and written back. For example, a 1366-wide working area and a 700-wide form
                    ' give cliLeft 333.
                    If cliLeft < 0 Then
                        If cliLeft <= Me.Width Then
                            cliLeft = (((System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width)) \ 2)
                        End If
                    End If

                    If cliTop < 0 Then
                        If cliTop <= Me.Height Then
                            cliTop = (((System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height)) \ 2)
                        End If
                    End If

                    Me.Left = cliLeft
                    Me.Top = cliTop
                    WindowState = System.Windows.Forms.FormWindowState.Normal
                End If

                ' Uses the same ratio and 10-pixel reserve as the server branch. For example,
                ' saved widths 2 and 1 with panMain 610 wide give 2 / 3 * 600 = 400.
                panMsg.Width = (((cliPanMsgWidth / (cliPanMsgWidth + cliPanSelWidth)) * (panMain.Width - 10)))
                gbxMsgDisp.Height = (((cliMsgDispHeight / (cliMsgDispHeight + cliMsgInputHeight)) * (panMsg.Height - 8)))
                cbxMsgDispWordWrap.Checked = cliMsgDispWW
                gbxMsgInput.Top = gbxMsgDisp.Height + 7
                gbxMsgInput.Height = panMsg.Height - (gbxMsgDisp.Height + 8)
                cbxMsgInputWordWrap.Checked = cliMsgInputWW
                panSel.Left = panMsg.Width + 8
                panSel.Width = panMain.Width - (panMsg.Width + 10)
                panStatus.Height = (((cliPanStatHeight / (cliPanStatHeight + cliPanListHeight)) * (panSel.Height - 3)))
                ' As in server mode, an out-of-range saved index selects the last server entry, or
                ' -1 when the list is empty.
                If cliListIndex < ddlSelectServer.Items.Count Then
                    ddlSelectServer.SelectedIndex = cliListIndex
                Else
                    ddlSelectServer.SelectedIndex = ddlSelectServer.Items.Count - 1
                End If
                panList.Top = panStatus.Height + 3
                panList.Height = panSel.Height - (panStatus.Height + 3)

                gbxChatList.Width = (((cliChatWidth / (cliChatWidth + cliOnlineWidth)) * (panList.Width - 15)))
                gbxOnlineList.Left = gbxChatList.Width + 8
                gbxOnlineList.Width = panList.Width - (gbxChatList.Width + 15)

                ' Uses the same thresholds as in server mode. For example, a saved input width of
                ' 328 shows both the date and the clock.
                If cliMsgInputWidth > 327 Then
                    labDate.Visible = True
                    labClock.Visible = True
                ElseIf cliMsgInputWidth > 251 Then
                    labDate.Visible = True
                    labClock.Visible = False
                Else
                    labDate.Visible = False
                    labClock.Visible = False
                End If
                ' Checks the client's saved status-column indexes for a full arrangement of 0 to
                ' 2, as in the server branch.
                Dim bCliStatMsgControl As Boolean

                bCliStatMsgControl = True
                If cliStatMsgIndex < 0 OrElse cliStatMsgIndex > 2 OrElse cliStatTimeIndex < 0 OrElse _
                   cliStatTimeIndex > 2 OrElse cliStatDateIndex < 0 OrElse cliStatDateIndex > 2 Then

                    bCliStatMsgControl = False
                Else
                    Dim g As Integer
                    Dim gg As Integer
                    For gg = 0 To 2
                        g = 0
                        If cliStatMsgIndex = gg Then g += 1
                        If cliStatTimeIndex = gg Then g += 1
                        If cliStatDateIndex = gg Then g += 1
                        If g > 1 Then
                            bCliStatMsgControl = False
                            Exit For
                        End If
                    Next gg
                End If

                ' Client status columns follow the saved order. For example, date 0, message 1 and
                ' time 2 give Date, Message, Time.
                If bCliStatMsgControl = True Then
                    Dim g As Integer
                    Dim gg As Integer
                    For gg = 0 To 2
                        g = 0
                        If cliStatMsgIndex = gg Then
                            lvwStatusDisp.Columns.Add("Message", cliStatMsgWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If cliStatTimeIndex = gg Then
                            lvwStatusDisp.Columns.Add("Time", cliStatTimeWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If cliStatDateIndex = gg Then
                            lvwStatusDisp.Columns.Add("Date", cliStatDateWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If

                    Next gg
                Else
                    ' If the client order is invalid, the columns fall back to Message, Time, Date
                    ' with the client's saved widths.
                    With lvwStatusDisp.Columns

                        .Add("Message", cliStatMsgWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Time", cliStatTimeWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Date", cliStatDateWidth, System.Windows.Forms.HorizontalAlignment.Left)
                    End With
                End If

                ' Checks the six client chat indexes over positions 0 to 5, rejecting any value
                ' outside that range or any position claimed twice.
                Dim bCliChatControl As Boolean

                bCliChatControl = True
                If cliChatUsrNameIndex < 0 OrElse _
                   cliChatUsrNameIndex > 5 OrElse _
                   cliChatUsrHostIndex < 0 OrElse _
                   cliChatUsrHostIndex > 5 OrElse _
                   cliChatUsrIPIndex < 0 OrElse _
                   cliChatUsrIPIndex > 5 OrElse _
                   cliChatSvrNameIndex < 0 OrElse _
                   cliChatSvrNameIndex > 5 OrElse _
                   cliChatSvrHostIndex < 0 OrElse _
                   cliChatSvrHostIndex > 5 OrElse _
                   cliChatSvrIPIndex < 0 OrElse _
                   cliChatSvrIPIndex > 5 Then

                    bCliChatControl = False
                Else
                    Dim g As Integer
                    Dim gg As Integer

                    For gg = 0 To 5
                        g = 0
                        If cliChatUsrNameIndex = gg Then g += 1
                        If cliChatUsrHostIndex = gg Then g += 1
                        If cliChatUsrIPIndex = gg Then g += 1
                        If cliChatSvrNameIndex = gg Then g += 1
                        If cliChatSvrHostIndex = gg Then g += 1
                        If cliChatSvrIPIndex = gg Then g += 1
                        If g > 1 Then
                            bCliChatControl = False
                            Exit For
                        End If
                    Next gg
                End If

                ' Client chat columns are added pass by pass, each with its cli* saved width.
                If bCliChatControl = True Then
                    Dim g As Integer
                    Dim gg As Integer
                    For gg = 0 To 5

                        g = 0
                        If cliChatUsrNameIndex = gg Then
                            lvwChatList.Columns.Add("User Name", cliChatUsrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If cliChatUsrHostIndex = gg Then
                            lvwChatList.Columns.Add("User Host", cliChatUsrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If cliChatUsrIPIndex = gg Then
                            lvwChatList.Columns.Add("User IP", cliChatUsrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If cliChatSvrNameIndex = gg Then
                            lvwChatList.Columns.Add("Server Name", cliChatSvrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If cliChatSvrHostIndex = gg Then
                            lvwChatList.Columns.Add("Server Host", cliChatSvrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        If cliChatSvrIPIndex = gg Then
                            lvwChatList.Columns.Add("Server IP", cliChatSvrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        End If

                    Next gg
                Else
                    ' The client chat fallback uses the fixed order and 100-pixel widths.
                    With lvwChatList.Columns

                        .Add("User Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("User Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("User IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Server Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Server Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        .Add("Server IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                    End With
                End If

                ' The client online check depends on chatListOnly, exactly as in the server
                ' branch: seven indexes over 0 to 6 with the flag, or six indexes over 0 to 5
                ' without it.
                Dim bCliOnlineControl As Boolean

                bCliOnlineControl = True
                If chatListOnly = True Then
                    If cliOnlineFlagIndex < 0 OrElse _
                       cliOnlineFlagIndex > 6 OrElse _
                       cliOnlineUsrNameIndex < 0 OrElse _
                       cliOnlineUsrNameIndex > 6 OrElse _
                       cliOnlineUsrHostIndex < 0 OrElse _
                       cliOnlineUsrHostIndex > 6 OrElse _
                       cliOnlineUsrIPIndex < 0 OrElse _
                       cliOnlineUsrIPIndex > 6 OrElse _
                       cliOnlineSvrNameIndex < 0 OrElse _
                       cliOnlineSvrNameIndex > 6 OrElse _
                       cliOnlineSvrHostIndex < 0 OrElse _
                       cliOnlineSvrHostIndex > 6 OrElse _
                       cliOnlineSvrIPIndex < 0 OrElse _
                       cliOnlineSvrIPIndex > 6 Then

                        bCliOnlineControl = False

                    Else
                        Dim g As Integer
                        Dim gg As Integer

                        For gg = 0 To 6

                            g = 0
                            If cliOnlineFlagIndex = gg Then g += 1
                            If cliOnlineUsrNameIndex = gg Then g += 1
                            If cliOnlineUsrHostIndex = gg Then g += 1
                            If cliOnlineUsrIPIndex = gg Then g += 1
                            If cliOnlineSvrNameIndex = gg Then g += 1
                            If cliOnlineSvrHostIndex = gg Then g += 1
                            If cliOnlineSvrIPIndex = gg Then g += 1
                            If g > 1 Then
                                bCliOnlineControl = False
                                Exit For
                            End If

                        Next gg
                    End If
                Else
                    If cliOnlineUsrNameIndex < 0 OrElse _
                                  cliOnlineUsrNameIndex > 5 OrElse _
                                  cliOnlineUsrHostIndex < 0 OrElse _
                                  cliOnlineUsrHostIndex > 5 OrElse _
                                  cliOnlineUsrIPIndex < 0 OrElse _
                                  cliOnlineUsrIPIndex > 5 OrElse _
                                  cliOnlineSvrNameIndex < 0 OrElse _
                                  cliOnlineSvrNameIndex > 5 OrElse _
                                  cliOnlineSvrHostIndex < 0 OrElse _
                                  cliOnlineSvrHostIndex > 5 OrElse _
                                  cliOnlineSvrIPIndex < 0 OrElse _
                                  cliOnlineSvrIPIndex > 5 Then

                        bCliOnlineControl = False
                    Else
                        Dim g As Integer
                        Dim gg As Integer

                        For gg = 0 To 5

                            g = 0
                            If cliOnlineUsrNameIndex = gg Then g += 1
                            If cliOnlineUsrHostIndex = gg Then g += 1
                            If cliOnlineUsrIPIndex = gg Then g += 1
                            If cliOnlineSvrNameIndex = gg Then g += 1
                            If cliOnlineSvrHostIndex = gg Then g += 1
                            If cliOnlineSvrIPIndex = gg Then g += 1
                            If g > 1 Then
                                bCliOnlineControl = False
                                Exit For
                            End If
                        Next gg
                    End If
                End If

                ' Client online columns are added in saved order. The Msg flag column is included
                ' only when chatListOnly is True.
                If bCliOnlineControl = True Then
                    If chatListOnly = True Then
                        Dim g As Integer
                        Dim gg As Integer

                        For gg = 0 To 6

                            g = 0
                            If cliOnlineFlagIndex = gg Then
                                lvwOnlineList.Columns.Add("Msg", 35, System.Windows.Forms.HorizontalAlignment.Center)
                            End If
                            If cliOnlineUsrNameIndex = gg Then
                                lvwOnlineList.Columns.Add("User Name", cliOnlineUsrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineUsrHostIndex = gg Then
                                lvwOnlineList.Columns.Add("User Host", cliOnlineUsrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineUsrIPIndex = gg Then
                                lvwOnlineList.Columns.Add("User IP", cliOnlineUsrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineSvrNameIndex = gg Then
                                lvwOnlineList.Columns.Add("Server Name", cliOnlineSvrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineSvrHostIndex = gg Then
                                lvwOnlineList.Columns.Add("Server Host", cliOnlineSvrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineSvrIPIndex = gg Then
                                lvwOnlineList.Columns.Add("Server IP", cliOnlineSvrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                        Next gg
                    Else
                        Dim g As Integer
                        Dim gg As Integer

                        For gg = 0 To 5

                            g = 0
                            If cliOnlineUsrNameIndex = gg Then
                                lvwOnlineList.Columns.Add("User Name", cliOnlineUsrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineUsrHostIndex = gg Then
                                lvwOnlineList.Columns.Add("User Host", cliOnlineUsrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineUsrIPIndex = gg Then
                                lvwOnlineList.Columns.Add("User IP", cliOnlineUsrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineSvrNameIndex = gg Then
                                lvwOnlineList.Columns.Add("Server Name", cliOnlineSvrNameWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineSvrHostIndex = gg Then
                                lvwOnlineList.Columns.Add("Server Host", cliOnlineSvrHostWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If
                            If cliOnlineSvrIPIndex = gg Then
                                lvwOnlineList.Columns.Add("Server IP", cliOnlineSvrIPWidth, System.Windows.Forms.HorizontalAlignment.Left)
                            End If

                        Next gg

                    End If
                Else
                    ' The client online fallback is the same fixed layout as on the server side,
                    ' with the flag column first when chatListOnly is True.
                    If chatListOnly = True Then
                        With lvwOnlineList.Columns
                            .Add("Msg", 35, System.Windows.Forms.HorizontalAlignment.Center)
                            .Add("User Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("User Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("User IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        End With
                    Else
                        With lvwOnlineList.Columns
                            .Add("User Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("User Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("User IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server Name", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server Host", 100, System.Windows.Forms.HorizontalAlignment.Left)
                            .Add("Server IP", 100, System.Windows.Forms.HorizontalAlignment.Left)
                        End With
                    End If
                End If

                ' Client mode shows the host name and the local address. There is no Nothing check
                ' here, so if localAddress is Nothing, ToString throws and the load jumps to the
                ' Catch.
                Dim sb As StringBuilder = New StringBuilder
                With sb
                    .Append("Client Name: ")
                    .Append(hostName)
                    .Append(Space(5))
                    .Append("IP: ")
                    .Append(localAddress.ToString)
                End With

                labHostID.Text = sb.ToString()
                sb = Nothing

                ' The connection-list menu entries and their separator are hidden for clients.
                mniTooSeparator3.Visible = False
                mniTooConList.Visible = False
            End If

            ' Word wrap is applied only here, after either branch has set the two checkboxes from
            ' saved settings, so each text box matches its checkbox.
            rtbMsgInput.WordWrap = cbxMsgInputWordWrap.Checked

            ' Places the caret at the end of the display box with nothing selected.
            ' SelectionLength is cleared before SelectionStart moves to the end.
            With rtbMsgDisp
                .WordWrap = cbxMsgDispWordWrap.Checked
                .SelectionLength = 0
                .SelectionStart = .TextLength
            End With

            ' The checkbox and the menu item start from the current chatListOnly and msgEncrypt
            ' values.
            cbxChatListOnly.Checked = chatListOnly
            mniOptMsgEncrypt.Checked = msgEncrypt

            ' make sure registration is not an issue
            If gbRegValid = True Then
                ' With valid registration, the registration menu item is disabled and hidden along
                ' with its separator. Otherwise all three are shown.
                mniHlpReg.Enabled = False
                mniHlpReg.Visible = False
                mniHlpSeparator2.Visible = False
            Else
                mniHlpReg.Enabled = True
                mniHlpReg.Visible = True
                mniHlpSeparator2.Visible = True
            End If

            ' The server drop-down is enabled only when remoteServerList exists.
            If remoteServerList Is Nothing Then
                ddlSelectServer.Enabled = False
            Else
                ddlSelectServer.Enabled = True
            End If


            giTypingID = 0
            ' Sets up the undo lists through InitUndoLists(1100), and giTypingID restarts at zero.
            InitUndoLists(1100)

            rtbMsgInput.SelectionStart = rtbMsgInput.TextLength
            rtbMsgInput.SelectionLength = 0

            ' Builds a base undo state from the current input text with the caret at its end and
            ' no selection. It is handed to CopyEntry along with entry 0 of the input undo list,
            ' and then gbMsgInputNewUndoEntry is set to True.
            Dim ue As UndoEntry = New UndoEntry()
            ue.textStr = rtbMsgInput.Text
            ue.selStart = rtbMsgInput.TextLength
            ue.selLength = 0

            msgInputUndoList.CopyEntry(msgInputUndoList.entry(0), ue)
            gbMsgInputNewUndoEntry = True


            ' Both logs are created in the current working directory. FileMode.Create truncates
            ' any existing file, so every load starts with empty msglog.rtf and statlog.txt files.
            Try
                msgLogName = System.Environment.CurrentDirectory & "\msglog.rtf"
                fsMsgLog = New FileStream(msgLogName, FileMode.Create)
                swMsgLog = New StreamWriter(fsMsgLog)

                ' If opening either log throws, the inner Catch swallows the error so the form
                ' still opens. Any stream or writer not reached keeps its earlier value; for
                ' example, a failure on the status log leaves the message log open.
                statLogName = System.Environment.CurrentDirectory & "\statlog.txt"
                fsStatLog = New FileStream(statLogName, FileMode.Create)
                swStatLog = New StreamWriter(fsStatLog)

            Catch ex As Exception

            End Try

            ' Reached only when every step above succeeded. The Refresh then paints the finished
            ' layout at once.
            Me.Visible = True
            Me.Refresh()

        Catch ex As Exception
            ' An error is reported only when errMsgOn is True, as a decoded prefix followed by the
            ' exception text. Otherwise nothing is shown, and the form stays hidden because the
            ' step that makes it visible was skipped.
            If errMsgOn = True Then
                Dim encryptedStr As String
                Dim decryptedStr As String
                encryptedStr = "xhPG[NnRYEnuoKvPzp?TDZRwhhOw>`LAS<?`ORMDJ;Q>^HTlDnADQ\w]I["
                decryptedStr = Decrypt(encryptedStr, String.Empty, String.Empty, String.Empty)
                MessageBox.Show(decryptedStr & ex.Message)
            End If
        Finally
            ' Runs after success and failure alike. The Nothing check covers the case where no
            ' winFlash exists, and the Visible check leaves an already hidden window alone.
            If Not winFlash Is Nothing AndAlso winFlash.Visible Then winFlash.Visible = False
        End Try

    End Sub
End Class
