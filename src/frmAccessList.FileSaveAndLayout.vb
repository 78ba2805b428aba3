' Writes the form's access-list settings to a file and keeps the form's layout in step with its
' size. SaveAccessList builds one string in which markers from Hash wrap Encrypt output for the
' password hint, the application password, the two enable flags and every accept and refuse entry,
' then writes that string in a single call. The Save As handler picks the file name and passes it
' to SaveAccessList. Resizing flows downward: panAccessList_Resize sizes the two group boxes,
' their Resize handlers size each box's label, inner panel and list view, and the inner panels'
' handlers size the host text boxes. Dragging on the panel moves the split between the lists,
' measured from panAccListX, which MouseDown records; the remaining handlers swap btn52x20 images
' by mouse state.
Option Strict Off
Option Explicit On

Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once the whole document is written and the streams are closed, and False after
    ''' any exception caught inside the Try. FileMode.Create replaces an existing file of the same
    ''' name. The markers are built before the Try, so an exception from Hash goes to the caller
    ''' rather than to these handlers.
    ''' </summary>
    Private Function SaveAccessList(ByVal sFileName As String) As Boolean

        ' Each section is bracketed by a start and an end marker computed here on each save. Both
        ' lists reuse the same entry markers, so entries are told apart only by the list section
        ' that encloses them.
        Dim sHeadStart As String = Hash("<AccessListFile>")
        Dim sHeadEnd As String = Hash("</AccessListFile>")

        Dim sPassHintStart As String = Hash("<PassHint>")
        Dim sPassHintEnd As String = Hash("</PassHint>")

        Dim sAppPassStart As String = Hash("<AppPass>")
        Dim sAppPassEnd As String = Hash("</AppPass>")

        Dim sAcceptEnableStart As String = Hash("<AcceptListEnable>")
        Dim sAcceptEnableEnd As String = Hash("</AcceptListEnable>")

        Dim sRefuseEnableStart As String = Hash("<RefuseListEnable>")
        Dim sRefuseEnableEnd As String = Hash("</RefuseListEnable>")

        Dim sAcceptListStart As String = Hash("<AcceptList>")
        Dim sAcceptListEnd As String = Hash("</AcceptList>")

        Dim sRefuseListStart As String = Hash("<RefuseList>")
        Dim sRefuseListEnd As String = Hash("</RefuseList>")

        Dim sEntryStart As String = Hash("<Entry>")
        Dim sEntryEnd As String = Hash("</Entry>")

        Dim sFrIpStart As String = Hash("<FrIP>")
        Dim sFrIpEnd As String = Hash("</FrIP>")

        Dim sToIpStart As String = Hash("<ToIP>")
        Dim sToIpEnd As String = Hash("</ToIP>")

        Dim sHostStart As String = Hash("<HostName>")
        Dim sHostEnd As String = Hash("</HostName>")

        Dim sEntryOptStart As String = Hash("<EntryOpt>")
        Dim sEntryOptEnd As String = Hash("</EntryOpt>")

        ' The outer Try covers opening the file and the writer. The inner Try covers building and
        ' writing, and closes both objects before reporting.
        Try

            Dim fs As IO.FileStream
            fs = New IO.FileStream(sFileName, IO.FileMode.Create)
            Dim sw As IO.StreamWriter
            sw = New IO.StreamWriter(fs)
            Try

                Dim sb As Text.StringBuilder
                sb = New Text.StringBuilder
                Dim i As Integer
                Dim xEHash As String
                ' xEHash starts as vbNullString, and the same variable is handed to every Encrypt
                ' call below.
                xEHash = vbNullString
                sb.Append(sHeadStart)
                ' Inside With, only names written with a leading dot are read from accessPrefs;
                ' passHint, appPass and homeSite resolve from the enclosing scope.
                With accessPrefs

                    sb.Append(sPassHintStart)
                    ' The hint and the password get homeSite as the third Encrypt argument, while
                    ' every later field gets appPass, so appPass must already hold its value when
                    ' this runs.
                    sb.Append(Encrypt(passHint, "", homeSite, xEHash))
                    sb.Append(sPassHintEnd)

                    sb.Append(sAppPassStart)
                    sb.Append(Encrypt(appPass, "", homeSite, xEHash))
                    sb.Append(sAppPassEnd)

                    sb.Append(sAcceptEnableStart)
                    ' The Booleans are converted with ToString before encryption, so the text
                    ' passed to Encrypt is "True" or "False".
                    sb.Append(Encrypt(.acceptListEnable.ToString, "", appPass, xEHash))
                    sb.Append(sAcceptEnableEnd)

                    sb.Append(sRefuseEnableStart)
                    sb.Append(Encrypt(.refuseListEnable.ToString, "", appPass, xEHash))
                    sb.Append(sRefuseEnableEnd)

                    sb.Append(sAcceptListStart)
                    ' When the list is Nothing, the section is still written with its start and
                    ' end markers and no entries between them. A zero-length array gives the same
                    ' result because the loop runs no times.
                    If Not .acceptList Is Nothing Then
                        ' Each entry always holds four fields in fixed order: frIP, toIP,
                        ' hostName, then entryOpt. Anything that reads the file depends on that
                        ' order.
                        For i = 0 To .acceptList.Length - 1
                            sb.Append(sEntryStart)

                            sb.Append(sFrIpStart)
                            sb.Append(Encrypt _
                                (.acceptList(i).frIP, "", appPass, _
                                xEHash))
                            sb.Append(sFrIpEnd)

                            sb.Append(sToIpStart)
                            sb.Append(Encrypt _
                                (.acceptList(i).toIP, "", appPass, _
                                xEHash))
                            sb.Append(sToIpEnd)

                            sb.Append(sHostStart)
                            sb.Append(Encrypt _
                                (.acceptList(i).hostName, "", appPass, _
                                xEHash))
                            sb.Append(sHostEnd)

                            sb.Append(sEntryOptStart)
                            ' entryOpt is converted with ToString, so its text form, not its raw
                            ' value, is what gets encrypted.
                            sb.Append(Encrypt _
                                (.acceptList(i).entryOpt.ToString, "", _
                                appPass, xEHash))
                            sb.Append(sEntryOptEnd)

                            sb.Append(sEntryEnd)
                        Next
                    End If
                    sb.Append(sAcceptListEnd)

                    sb.Append(sRefuseListStart)
                    ' The refuse list uses the same null check and the same field order as the
                    ' accept list. Because the two lists share the entry markers, a layout change
                    ' in one loop must be matched in the other.
                    If Not .refuseList Is Nothing Then
                        For i = 0 To .refuseList.Length - 1
                            sb.Append(sEntryStart)

                            sb.Append(sFrIpStart)
                            sb.Append(Encrypt _
                                (.refuseList(i).frIP, "", appPass, _
                                xEHash))
                            sb.Append(sFrIpEnd)

                            sb.Append(sToIpStart)
                            sb.Append(Encrypt _
                                (.refuseList(i).toIP, "", appPass, _
                                xEHash))
                            sb.Append(sToIpEnd)

                            sb.Append(sHostStart)
                            sb.Append(Encrypt _
                                (.refuseList(i).hostName, "", appPass, _
                                xEHash))
                            sb.Append(sHostEnd)

                            sb.Append(sEntryOptStart)
                            sb.Append(Encrypt _
                                (.refuseList(i).entryOpt.ToString, "", _
                                appPass, xEHash))
                            sb.Append(sEntryOptEnd)

                            sb.Append(sEntryEnd)
                        Next
                    End If
                    sb.Append(sRefuseListEnd)

                End With
                sb.Append(sHeadEnd)

                ' The whole document is held in memory and written at once. If an exception occurs
                ' before this line, the file that FileMode.Create opened is left empty.
                sw.Write(sb.ToString)

                ' Closing the writer first flushes its buffered text into the stream and also
                ' closes that stream. The later fs.Close therefore acts on a stream that is
                ' already closed, which FileStream tolerates.
                If Not sw Is Nothing Then
                    sw.Close()
                    sw = Nothing
                End If

                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If

                Return True

            Catch exc As System.Exception

                ' The same cleanup runs here, so a failure during encryption or writing still
                ' releases the file.
                If Not sw Is Nothing Then
                    sw.Close()
                    sw = Nothing
                End If

                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If

                ' The message is shown only when errMsgOn is True. Otherwise the only sign of the
                ' failure is the False result.
                If errMsgOn = True Then
                    MessageBox.Show(Decrypt _
                        ("kitJvuKi`K>tBHiR\B`pQibMrN;Tgv>ynhd^MJv=<]WGDL^>]Oa]_DEu>[cKghbIXH<RBKL\mltYyt<W_Qv]]cEyVPj[]", _
                        "", "", vbNullString) & exc.Message)
                End If
                Return False

            End Try

        Catch exc As System.Exception

            ' Reached when the FileStream or StreamWriter cannot be created, for example because
            ' the path is invalid or access is denied.
            If errMsgOn = True Then
                MessageBox.Show(Decrypt _
                    ("[>N^A=?N^[AYpM`CEHrLKv<jlEj?kGm\TxiFbT>UwZk;JFG[REeMYipOKB[`X\c>m@aqfr]FQo;yo]=[", _
                    "", "", vbNullString) & exc.Message)
            End If
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Lets the user pick a target file and hands its name to SaveAccessList. Cancelling the dialog
    ''' saves nothing.
    ''' </summary>
    Private Sub mnuFilSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilSaveAs.Click
        Dim cd As New SaveFileDialog
        Try
            With cd
                ' With AddExtension and DefaultExt set, a name typed without an extension gets
                ' .apl appended. OverwritePrompt asks before an existing file is replaced, which
                ' matters because the save truncates that file.
                .AddExtension = True
                .DefaultExt = ".apl"
                ' Decrypt gives hidden text back as it is; as a filter it throws, and the dialog goes on without one.
                Try
                    .Filter = Decrypt _
                        ("et]Mm[grcNUTon=yu^RfXONViAauCaaFQ^CNyrmylW@ZXt_dciV^hf=ZK<SryKXjOnBsikL<zBcA>EAJniZ]b[", _
                         "", "", vbNullString)
                Catch exFilter As ArgumentException
                End Try
                .FilterIndex = 1
                ' The dialog opens in the process's current directory, which may differ from the
                ' program's own folder.
                .InitialDirectory = System.Environment.CurrentDirectory
                .OverwritePrompt = True
                .Title = Decrypt _
                    ("Kgh]>BKz\`gmN]XGbq;<JGYy<z_`M@OJeR?uX]h[", "", "", vbNullString)
                .ValidateNames = True
            End With
            If cd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' The result does not change what happens next, because this is the handler's last
                ' step; SaveAccessList reports its own failures.
                If SaveAccessList(cd.FileName) = False Then Return
            End If
        Catch exc As System.Exception
            If errMsgOn = True Then
                MessageBox.Show(Decrypt _
                    ("AyMNu>kFXsbRdbWhM`<]XA@p;E;SwFtwNp^^iz^_uJ?y?PhLvp`L[SEcx@jKB@fn<QTBkWjonQw]a[", _
                     "", "", vbNullString) & exc.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closing goes through SaveChangesAndCloseWindow. Any exception it lets out is reported here
    ''' under the same errMsgOn rule.
    ''' </summary>
    Private Sub mniFilClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniFilClose.Click
        Try
            SaveChangesAndCloseWindow()
        Catch exc As System.Exception
            If errMsgOn = True Then
                MessageBox.Show(Decrypt _
                    ("gvaregCSZmxWkYtvkZrKRo_nsXpugj^F?EYE=d=sW><Yu_@we`Q>KJ?WUDd?F;?uJVWpHuBG_Sj[]", _
                    "", "", vbNullString) & exc.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fits the split view to the form. It caps the panel at the form size less a margin, enforces
    ''' a 699 by 322 minimum, and divides the width between the group boxes in their current ratio.
    ''' It also pins the check boxes and the OK and Cancel buttons to the bottom and right edges.
    ''' </summary>
    Private Sub panAccessList_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panAccessList.Resize
        ' This static flag keeps its value between calls. It blocks re-entry, because assigning
        ' panAccessList.Width or Height below raises this same Resize event again.
        Static doNotClose As Boolean = False
        Try
            If doNotClose = True Then Return
            doNotClose = True

            ' While the form is minimized, the layout is left exactly as it was.
            If Not Me.WindowState = FormWindowState.Minimized Then
                ' The panel only ever shrinks here, to 8 pixels narrower and 34 pixels shorter
                ' than the form. That happens only when the form is at least 707 by 356, which is
                ' the 699 by 322 minimum plus those margins.
                If panAccessList.Width > Me.Width - 8 _
                    AndAlso Me.Width >= 707 Then
                    panAccessList.Width = Me.Width - 8
                End If
                If panAccessList.Height > Me.Height - 34 _
                    AndAlso Me.Height >= 356 Then
                    panAccessList.Height = Me.Height - 34
                End If

                ' These are the minimum panel sizes. At a width of 699, the clamp range used below
                ' (338 to 699 - 361) collapses to 338, so both boxes are then exactly 338 wide.
                If panAccessList.Width < 699 Then panAccessList.Width = 699
                If panAccessList.Height < 322 Then panAccessList.Height = 322

                Dim i As Integer
                ' In VB, dividing one Integer by another with "/" yields a Double, so this is the
                ' accept box's share of the two widths times the usable width; 23 pixels go to the
                ' margins and the gap. Example: two 400-wide boxes in a 900-wide panel give 0.5 *
                ' 877 = 438.5, which CInt rounds to the even value 438.
                i = CInt(gbxAcceptList.Width / (gbxAcceptList.Width + gbxRefuseList.Width) _
                    * (panAccessList.Width - 23))
                ' The lower bound keeps the accept box at least 338 wide. The upper bound, width -
                ' 361, leaves 338 for the refuse box plus the 23-pixel margin.
                If i < 338 Then i = 338
                If i > panAccessList.Width - 361 Then _
                    i = panAccessList.Width - 361
                If gbxAcceptList.Width <> i Then
                    gbxAcceptList.Width = i
                End If

                ' The refuse box takes the remaining width. In the example, that is 900 - (438 +
                ' 23) = 439, and its Left becomes 438 + 14 = 452.
                i = panAccessList.Width - (gbxAcceptList.Width + 23)
                If i < 338 Then i = 338
                If i > panAccessList.Width - 361 Then _
                    i = panAccessList.Width - 361
                If gbxRefuseList.Width <> i Then _
                    gbxRefuseList.Width = i
                If gbxRefuseList.Left <> (gbxAcceptList.Width + 14) Then _
                    gbxRefuseList.Left = gbxAcceptList.Width + 14

                ' Both boxes stop 37 pixels above the bottom of the panel. That leaves room for
                ' the check boxes, placed 27 pixels up, and the buttons, placed 29 pixels up.
                If gbxAcceptList.Height <> panAccessList.Height - 37 Then _
                    gbxAcceptList.Height = panAccessList.Height - 37
                If gbxRefuseList.Height <> panAccessList.Height - 37 Then _
                    gbxRefuseList.Height = panAccessList.Height - 37

                If cbxEnableAccept.Top <> panAccessList.Height - 27 Then _
                    cbxEnableAccept.Top = panAccessList.Height - 27


                ' The refuse check box follows the refuse box's left edge, so it stays under that
                ' list after the split moves.
                If cbxEnableRefuse.Left <> gbxRefuseList.Left Then _
                    cbxEnableRefuse.Left = gbxRefuseList.Left

                If cbxEnableRefuse.Top <> panAccessList.Height - 27 Then _
                    cbxEnableRefuse.Top = panAccessList.Height - 27

                ' OK and Cancel sit at fixed offsets from the right edge: OK at width - 63 and
                ' Cancel at width - 120.
                If btnCancel.Left <> panAccessList.Width - 120 Then _
                    btnCancel.Left = panAccessList.Width - 120
                If btnCancel.Top <> panAccessList.Height - 29 Then _
                    btnCancel.Top = panAccessList.Height - 29
                If btnOK.Left <> panAccessList.Width - 63 Then _
                    btnOK.Left = panAccessList.Width - 63
                If btnOK.Top <> panAccessList.Height - 29 Then _
                    btnOK.Top = panAccessList.Height - 29


            End If
            ' The flag is cleared after a normal pass and again in the Catch, so one failure
            ' cannot leave it set and stop all later layout. The early Return at the top leaves it
            ' set, and the outer call clears it.
            doNotClose = False
        Catch exc As System.Exception
            If errMsgOn = True Then
                MessageBox.Show(Decrypt _
                    ("?LLx\FXPA;YCkx>hdc\wGuckQZ_pRBoQFpv^>CHHZctx]MTQ<@`\ioIntK^@=<TiicmJa=OaweE=rId[]", _
                     "", "", vbNullString) & exc.Message)
            End If
            doNotClose = False
        End Try
    End Sub


    ''' <summary>
    ''' Drags the split between the two lists while the left button is held. Each step is measured
    ''' from the last X position seen, not from the press point, because panAccListX is updated on
    ''' every move.
    ''' </summary>
    Private Sub panAccessList_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panAccessList.MouseMove
        Try

            If e.Button = MouseButtons.Left _
            AndAlso panAccListX <> e.X Then

                Dim i As Integer
                Dim j As Integer
                If panAccListX > e.X Then
                    ' Both branches give the signed difference e.X - panAccListX. For example, a
                    ' move from 450 to 440 gives -10, which narrows the accept box by 10.
                    i = -Math.Abs(panAccListX - e.X)
                Else
                    i = Math.Abs(panAccListX - e.X)
                End If
                ' A step that would push the accept box outside the range 338 to width - 361 is
                ' dropped entirely. panAccListX still advances, so the next step is measured from
                ' the new pointer position.
                If gbxAcceptList.Width + i >= 338 _
                AndAlso gbxAcceptList.Width + i <= panAccessList.Width - 361 Then
                    gbxAcceptList.Width += i
                    ' This uses the same arithmetic as the Resize handler: the refuse box gets the
                    ' remaining width less 23, and its Left is the accept width plus 14.
                    j = panAccessList.Width - gbxAcceptList.Width - 23
                    If j >= 338 AndAlso j <= panAccessList.Width - 361 Then
                        If gbxRefuseList.Width <> j Then
                            gbxRefuseList.Width = j
                        End If
                        If gbxRefuseList.Left <> gbxAcceptList.Width + 14 Then _
                            gbxRefuseList.Left = gbxAcceptList.Width + 14
                    End If
                    ' Repaints the panel so its surface keeps up with the moving split during the
                    ' drag.
                    panAccessList.Refresh()
                End If

                panAccListX = e.X

            End If

        Catch exc As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Records where the drag starts, so the first MouseMove is measured from the press point.
    ''' </summary>
    Private Sub panAccessList_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panAccessList.MouseDown
        If e.Button = MouseButtons.Left Then _
            panAccListX = e.X
    End Sub

    ''' <summary>
    ''' Keeps the accept box's label, inner panel and list view matched to the box. The list view's
    ''' height always leaves 231 pixels of the box for the other controls.
    ''' </summary>
    Private Sub gbxAcceptList_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbxAcceptList.Resize
        Try
            If Not Me.WindowState = FormWindowState.Minimized Then
                If labAcceptList.Width <> gbxAcceptList.Width - 18 Then _
                    labAcceptList.Width = gbxAcceptList.Width - 18
                If panAccept.Width <> gbxAcceptList.Width - 18 Then _
                    panAccept.Width = gbxAcceptList.Width - 18
                If lvwAcceptList.Width <> gbxAcceptList.Width - 17 Then _
                    lvwAcceptList.Width = gbxAcceptList.Width - 17
                If lvwAcceptList.Height <> gbxAcceptList.Height - 231 Then _
                    lvwAcceptList.Height = gbxAcceptList.Height - 231
            End If
        Catch exc As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does the same for the refuse side, with the same offsets of 18, 17 and 231.
    ''' </summary>
    Private Sub gbxRefuseList_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbxRefuseList.Resize
        Try
            If Not Me.WindowState = FormWindowState.Minimized Then
                If labRefuseList.Width <> gbxRefuseList.Width - 18 Then _
                    labRefuseList.Width = gbxRefuseList.Width - 18
                If panRefuse.Width <> gbxRefuseList.Width - 18 Then _
                    panRefuse.Width = gbxRefuseList.Width - 18
                If lvwRefuseList.Width <> gbxRefuseList.Width - 17 Then _
                    lvwRefuseList.Width = gbxRefuseList.Width - 17
                If lvwRefuseList.Height <> gbxRefuseList.Height - 231 Then _
                    lvwRefuseList.Height = gbxRefuseList.Height - 231
            End If
        Catch exc As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' This is the last link of the resize chain: the accept host text box follows panAccept's
    ''' width less 17.
    ''' </summary>
    Private Sub panAccept_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panAccept.Resize
        Try
            If Not Me.WindowState = FormWindowState.Minimized Then
                If tbxAcceptHost.Width <> panAccept.Width - 17 Then _
                    tbxAcceptHost.Width = panAccept.Width - 17
            End If
        Catch exc As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does the same for the refuse host text box, following panRefuse.
    ''' </summary>
    Private Sub panRefuse_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panRefuse.Resize
        Try
            If Not Me.WindowState = FormWindowState.Minimized Then
                If tbxRefuseHost.Width <> panRefuse.Width - 17 Then _
                    tbxRefuseHost.Width = panRefuse.Width - 17
            End If
        Catch exc As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Across these handlers, the image follows the mouse state: index 0 while pressed, 1 after the
    ''' pointer leaves, and 2 while the pointer is over the button. btn52x20 must therefore hold at
    ''' least three images.
    ''' </summary>
    Private Sub btnOK_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        btnOK.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        btnOK.BackgroundImage = btn52x20.Images(1)
    End Sub


    Private Sub btnOK_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter
        btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' Releasing the button changes nothing, so OK keeps the pressed image until the pointer leaves
    ''' or re-enters.
    ''' </summary>
    Private Sub btnOK_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
    End Sub

    Private Sub btnCancel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        btnCancel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnCancel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        btnCancel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnCancel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.MouseEnter
        btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' As with OK, releasing the button leaves Cancel showing the pressed image.
    ''' </summary>
    Private Sub btnCancel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
    End Sub

    Private Sub btnAcceptClear_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAcceptClear.MouseDown
        btnAcceptClear.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnAcceptClear_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptClear.MouseLeave
        btnAcceptClear.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnAcceptClear_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptClear.MouseEnter
        btnAcceptClear.BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' The Clear, New and Del buttons return to the hover image on release, since the pointer is
    ''' normally still over them.
    ''' </summary>
    Private Sub btnAcceptClear_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAcceptClear.MouseUp
        btnAcceptClear.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnRefuseClear_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefuseClear.MouseDown
        btnRefuseClear.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnRefuseClear_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefuseClear.MouseLeave
        btnRefuseClear.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnRefuseClear_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefuseClear.MouseEnter
        btnRefuseClear.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnRefuseClear_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefuseClear.MouseUp
        btnRefuseClear.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnAcceptNew_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAcceptNew.MouseDown
        btnAcceptNew.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnAcceptNew_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptNew.MouseLeave
        btnAcceptNew.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnAcceptNew_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptNew.MouseEnter
        btnAcceptNew.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnAcceptNew_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAcceptNew.MouseUp
        btnAcceptNew.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnRefuseNew_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefuseNew.MouseDown
        btnRefuseNew.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnRefuseNew_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefuseNew.MouseLeave
        btnRefuseNew.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnRefuseNew_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefuseNew.MouseEnter
        btnRefuseNew.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnRefuseNew_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefuseNew.MouseUp
        btnRefuseNew.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnAcceptDel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAcceptDel.MouseDown
        btnAcceptDel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnAcceptDel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptDel.MouseLeave
        btnAcceptDel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnAcceptDel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptDel.MouseEnter
        btnAcceptDel.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnAcceptDel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAcceptDel.MouseUp
        btnAcceptDel.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnRefuseDel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefuseDel.MouseDown
        btnRefuseDel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnRefuseDel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefuseDel.MouseLeave
        btnRefuseDel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnRefuseDel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefuseDel.MouseEnter
        btnRefuseDel.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnRefuseDel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefuseDel.MouseUp
        btnRefuseDel.BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' For btnCopyToLock, only the pressed image is set here.
    ''' </summary>
    Private Sub btnCopyToLock_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCopyToLock.MouseDown
        btnCopyToLock.BackgroundImage = btn52x20.Images(0)
    End Sub
End Class
