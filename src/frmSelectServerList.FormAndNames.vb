' Sets up and drives a dialog for editing a list of remote server entries. On load it restores the
' saved position and layout from the selSvr variables, fills the captions through Decrypt, and
' copies remoteServerList into the working array mTempList while listing each name in
' lbxServerList. The text boxes then write edits into the mTempList entry at miTempIndex. They
' share the serverListBusy flag, so a TextChanged event raised while another is being handled
' returns at once. The key handlers step focus along server name, login name, password and the
' first IP box, and closing stores the geometry back for the next load.
#Region " Imports "

Imports System.ComponentModel

#End Region

Partial Friend Class frmSelectServerList
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Builds the dialog while it is hidden: images, saved geometry, captions, then the working
    ''' copy of the server list, and only then shows it. An exception skips the remaining steps and,
    ''' when errMsgOn is set, is reported in a message box.
    ''' </summary>
    Private Sub frmSelectServerList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sRef As String = Nothing

        Try
            Visible = False
            ' Button images are read from the resources of frmFlash rather than this form, so the
            ' btn52x20.ImageStream entry must exist there.
            Dim oResources As New System.Resources.ResourceManager(GetType(frmFlash))

            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                .ImageStream = CType(oResources.GetObject("btn52x20.ImageStream"), ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With

            ' Every button uses image 1 of the list as its background, so the list must hold at
            ' least two images or Item(1) throws.
            With btn52x20.Images
                btnOK.BackgroundImage = .Item(1)
                btnCancel.BackgroundImage = .Item(1)
                btnDelete.BackgroundImage = .Item(1)
                btnCheck.BackgroundImage = .Item(1)
                btnCopy.BackgroundImage = .Item(1)
                btnNew.BackgroundImage = .Item(1)
            End With

            'Set position and shape ini vars
            Width = selSvrWidth
            Height = selSvrHeight
            ' A negative saved position means centre on the primary screen's working area.
            ' Example: after a non-normal close selSvrLeft is -514 and Width is 514, so on a
            ' 1920-pixel-wide working area Left becomes (1920 - 514) \ 2 = 703.
            If selSvrLeft < 0 AndAlso selSvrLeft <= Width Then
                selSvrLeft = (Screen.PrimaryScreen.WorkingArea.Width - Width) \ 2
            End If
            ' The same rule applies vertically, using Height and the working area height.
            If selSvrTop < 0 AndAlso selSvrTop <= Height Then
                selSvrTop = (Screen.PrimaryScreen.WorkingArea.Height - Height) \ 2
            End If
            Left = selSvrLeft : Top = selSvrTop

            ' The list group box is kept between 100 pixels and the panel width less 106, which
            ' leaves room for the selected-server group box. Example: with a 600-pixel panel and a
            ' saved width of 550, the width is cut to 494, so gbxSelectedServer starts at 500 and
            ' is 100 wide.
            If selSvrListWidth < 100 Then selSvrListWidth = 100
            If selSvrListWidth > (panServerListEdit.Width - 106) Then selSvrListWidth = panServerListEdit.Width - 106
            gbxServerList.Width = selSvrListWidth
            gbxSelectedServer.Left = selSvrListWidth + 6
            gbxSelectedServer.Width = panServerListEdit.Width - gbxSelectedServer.Left

            'load language specific control captions
            Text = Decrypt("aus[ln=t;Zgaq`>EgdWW?RWjG]DDIRmrDzjt=jooOsqeBYGZs]i]Z[", String.Empty, String.Empty, sRef)
            labSim.Text = Decrypt("kidZd]rIYkxAu\aypr[HKluf;qFo\woWqSJ@J;RoWe<?MR;[]", String.Empty, String.Empty, sRef)

            gbxServerList.Text = Decrypt("[adqeLcaKyi_Jz]IVahHrKxlHpyly_<W`chqGbLD`]i[", String.Empty, String.Empty, sRef)
            gbxSelectedServer.Text = Decrypt(";CnULC=bp`^@e@JIqjeI=x[_[S^MI\DJtFG`ld@[AVx[]", String.Empty, String.Empty, sRef)
            ' The instruction text is built from seven decrypted pieces. A line break follows
            ' pieces one, three, five and seven, so each even piece runs straight on into the
            ' next.
            rtbInstruction.Text = New System.Text.StringBuilder _
                (Decrypt("[t[s^nmqyhzNQiGmwh<n=>gE<h;XbAqyLik^tRTNla=SrE]DXDZAdRR=;?^Cq^rsNVhoino\VSWO]nSmYVoi\hzQ;p\cBn]mT<<lEH^G]Rj]Z[", String.Empty, String.Empty, sRef) & ControlChars.CrLf) _
                .Append(Decrypt("_EU^TdiVdrJJIlbOg\u=hbcVvuagJIrz@o?zcfVJje_R>aaK[TpMdrZSY\BJTLUpdn>^Y]B\TFoofa=MKQj\Q`jyLlc;abnrjh[q>cWUzZEyPgYPm?w?@s\[]", String.Empty, String.Empty, sRef)) _
                .Append(Decrypt("aM]wNYv<pPEX\GTcBwFzpOYJMouv[IX_GEdtEMuBZQu^yQ[ZTKoA]y>uyKKR@LRnf;\x_JBZ=Cro=D`KsZxTk=^LJL@okUt`;Q?Hz?ZX>rBRRFGAEFG]D[", String.Empty, String.Empty, sRef) & ControlChars.CrLf) _
                .Append(Decrypt("[pKh^wFSu\RyOcD@PaLpMKx[QfWD`FgcYZy]vPXvH_RALtt`X>vdD\BGAEO=x\j@=gUoxegQhQRklDqzFHKFunt@p?xWBOt]Pv@RXo_dC?QIkiTp<]O[", String.Empty, String.Empty, sRef)) _
                .Append(Decrypt("kHQ;w?kibimutcXKHlIKngVUDBpwm>Ltb<Mii_naNFjPVTK_jCoWG]R[", String.Empty, String.Empty, sRef) & ControlChars.CrLf) _
                .Append(Decrypt(";M<E=JIXz^cLwwqF^e;?bYfIyJBsv[t_`LHlRkrydK=GyJR>h^iYKfsNIZW;e`ohHDfCQadH=[FckY<li?qZ\okyi<[@sFo_ZFfRBc^n?]q[", String.Empty, String.Empty, sRef)) _
                .Append(Decrypt("ZvQiuv=BQavr`OFYsGld[>Dmf_K[^;U<NGy]D[", String.Empty, String.Empty, sRef) & ControlChars.CrLf) _
                .ToString

            labServerName.Text = Decrypt("?rjAsvTmkkyNox?bEh?Iodaoe?dUO;O[]", String.Empty, String.Empty, sRef)
            labLoginName.Text = Decrypt(";WH_]R]qSvP=n<KsTTfr\@RAyEX;^]Z[", String.Empty, String.Empty, sRef)
            labLoginPass.Text = Decrypt("CRZ<CO[[x=IFtMUKa@Ow@k]J<_VRsghL;MC[]", String.Empty, String.Empty, sRef)
            labServerIP.Text = Decrypt("cDig]LyzG^UKow?NrPZbc;^bUrwk[SoYnl?jM?V[]", String.Empty, String.Empty, sRef)
            labServerPort.Text = Decrypt("WYC?`QzQL\^IVv]vjZuVQTNhlX==LMr[]", String.Empty, String.Empty, sRef)
            labServerCount.Text = Decrypt("OWEf@Oh[EqwnN[Q=xnDmmsVfnkz@>zv[]", String.Empty, String.Empty, sRef)

            btnOK.Text = Decrypt("kYqVmQGSDAEcHD`FXGm[]", String.Empty, String.Empty, sRef)
            btnCancel.Text = Decrypt("CII=i`TL>onS<==Zbk@wWgP]a[", String.Empty, String.Empty, sRef)
            btnDelete.Text = Decrypt("qe_iualvrrxsH[CnuZtISr=]h[", String.Empty, String.Empty, sRef)
            btnCheck.Text = Decrypt("Koa?eAZvvNIGALCATi]iyE;[]", String.Empty, String.Empty, sRef)
            btnCopy.Text = Decrypt(";dJrZb?oZHt][kGaHFye`]a[", String.Empty, String.Empty, sRef)
            btnNew.Text = Decrypt("JeydbM<CTzg<_t=j<hO]p[", String.Empty, String.Empty, sRef)

            ' remoteServerIndex is clamped before use: no list gives -1, and an index past the end
            ' becomes the last entry, so 5 with three servers becomes 2.
            If remoteServerList Is Nothing Then
                remoteServerIndex = -1
            ElseIf remoteServerIndex >= remoteServerList.Length Then
                remoteServerIndex = remoteServerList.Length - 1
            End If
            ' miTempIndex is the working selection that every TextChanged handler below writes
            ' through, and it starts from the clamped remote index.
            miTempIndex = remoteServerIndex

            With lbxServerList
                ' Clearing first means a repeated load does not append names to those already
                ' shown.
                .BeginUpdate() : .Items.Clear() : .EndUpdate()
            End With

            If remoteServerList Is Nothing Then
                ' With no remote list, the working list is Nothing and nothing is selected.
                miTempIndex = -1 : mTempList = Nothing
            Else
                ' Each entry is rebuilt as a new ServerID holding the six fields. The list box
                ' gets the names in the same order, so a list box index and an mTempList index
                ' name the same server.
                Dim p As Integer = remoteServerList.Length
                Dim c As Integer = -1
                For i As Integer = 0 To p - 1
                    ' The array grows by one slot per entry with ReDim Preserve, and c equals i on
                    ' every pass.
                    c += 1 : ReDim Preserve mTempList(c)
                    mTempList(c) = New ServerID
                    With lbxServerList
                        .BeginUpdate() : .Items.Add(remoteServerList(i).name) : .EndUpdate()
                    End With
                    With mTempList(c)
                        .name = remoteServerList(i).name
                        .loginName = remoteServerList(i).loginName
                        .pass = remoteServerList(i).pass
                        .hostName = remoteServerList(i).hostName
                        .IP = remoteServerList(i).IP
                        .port = remoteServerList(i).port
                    End With
                Next i
            End If
            ' A value of -1 leaves the list box with no selection.
            lbxServerList.SelectedIndex = miTempIndex

            Visible = True
            Refresh()
        Catch eX As Exception
            ' Error reporting uses its own reference variable rather than sRef.
            Dim sErrRef As String = Nothing
            If errMsgOn Then MessageBox.Show _
                (Decrypt(";DI?Y[pP;cPOrRIc>HYFHnToFpfFAtfkKr<j\YaDhFjYb[uz=Bod=@y@cMCatCmGC]V[", String.Empty, String.Empty, sErrRef) _
                & eX.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the form's geometry and list width for the next load, but only while the window state
    ''' is Normal; in any other state fixed defaults are saved instead. GC.Collect in Finally runs
    ''' whether or not saving failed.
    ''' </summary>
    Private Sub frmSelectServerList_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

        Try : If WindowState = FormWindowState.Normal Then
                selSvrLeft = Left : selSvrTop = Top : selSvrWidth = Width
                selSvrHeight = Height : selSvrListWidth = gbxServerList.Width
            Else 'Place form at original screen position to make sure (most of) it is visible
                ' The negative left and top make the next load centre the 514 by 367 form, because
                ' that load treats any negative position as a request to centre.
                selSvrLeft = -514 : selSvrTop = -367 : selSvrWidth = 514
                selSvrHeight = 367 : selSvrListWidth = 241
            End If
        Catch eX As Exception
            Dim sErrRef As String = Nothing
            If errMsgOn Then MessageBox.Show _
                (Decrypt("kC]BZtd[SlPt;=Xrk>giRBUq]]t^d=S;q`dcohzDux@Dx\VMj;nsha]geZHtgHFgvap`g]J[", String.Empty, String.Empty, sErrRef) _
                & eX.Message)
        Finally : GC.Collect() : End Try

    End Sub

    ''' <summary>
    ''' Copies the trimmed server name into the selected working entry and into its list box row, so
    ''' the list shows the new name as it is typed.
    ''' </summary>
    Private Sub tbxServerName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxServerName.TextChanged

        ' While serverListBusy is set, this handler and the other TextChanged handlers return at
        ' once, so changes they cause do not re-enter them.
        Try : If serverListBusy Then Exit Sub
            serverListBusy = True

            Dim sID As String, sLD As String, sEd As String

            ' Nothing is written when no entry is selected (-1) or when the index lies beyond the
            ' working list.
            If miTempIndex >= 0 AndAlso miTempIndex < mTempList.Length Then
                ' Comparisons use trimmed text, so a trailing space typed in the box is not
                ' stored: typing "srv " keeps the stored name "srv".
                sEd = String.Intern(tbxServerName.Text.Trim) 'get edited
                sID = String.Intern(mTempList(miTempIndex).name.Trim) 'get ID-store original
                sLD = String.Intern(lbxServerList.Items(miTempIndex).Trim) 'get displayed
                If Not String.Equals(sID, sEd) Then mTempList(miTempIndex).name = sEd
                ' The list box row is replaced only when its text differs from the edit.
                If Not String.Equals(sLD, sEd) Then lbxServerList.Items(miTempIndex) = sEd
                ' At exactly 100 characters, focus jumps to the login name with its text selected,
                ' so reaching that length moves the user on.
                If tbxServerName.TextLength = 100 Then
                    With tbxLoginName
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0 : .SelectionLength = .TextLength : .Focus()
                        End If
                    End With
                End If
            End If

            serverListBusy = False
        Catch eX As Exception
            Dim sErrRef As String = Nothing
            If errMsgOn Then MessageBox.Show _
                (Decrypt("k?PFGr;=iHW?mqW^k_xFq]uVJV<W]HNaDPoWi^ghVHqQ`j?KcFVAG[UkuBlgulaRnAcn==CRbIO^Tp^QUgbtev>hUr_Tr]r[", String.Empty, String.Empty, sErrRef) _
                & eX.Message)
            ' The flag is cleared here as well, so one failure does not block every later edit.
            serverListBusy = False
        End Try

    End Sub

    ''' <summary>
    ''' Enter or Tab goes to the login name with its text selected. Left at the start of the text
    ''' goes back to btnNew, and Right at the end goes to the login name with the caret at its
    ''' start. Handled is set so the text box does not also act on the key, and exceptions are
    ''' ignored.
    ''' </summary>
    Private Sub tbxServerName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxServerName.KeyDown

        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxLoginName
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0 : .SelectionLength = .TextLength : .Focus()
                        End If
                    End With
                Case Keys.Left
                    If tbxServerName.SelectionStart = 0 Then
                        e.Handled = True
                        With btnNew
                            If .Visible AndAlso .Enabled Then .Focus()
                        End With
                    End If
                Case Keys.Right
                    If tbxServerName.SelectionStart = tbxServerName.TextLength Then
                        e.Handled = True
                        With tbxLoginName
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0 : .SelectionStart = 0 : .Focus()
                            End If
                        End With
                    End If
            End Select
        Catch
        End Try

    End Sub

    Private Sub tbxServerName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxServerName.KeyPress

        ' Any typed character clears a connection error message that is being shown.
        Try : If labConnectionError.Text.Length > 0 Then labConnectionError.Text = String.Empty
        Catch eX As Exception : End Try

    End Sub

    ''' <summary>
    ''' Follows the server name pattern, but only loginName in mTempList is updated, since no list
    ''' box row shows it.
    ''' </summary>
    Private Sub tbxLoginName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxLoginName.TextChanged

        Try : If serverListBusy Then Exit Sub
            serverListBusy = True

            Dim sID As String, sEd As String

            If miTempIndex >= 0 AndAlso miTempIndex < mTempList.Length Then
                sEd = String.Intern(tbxLoginName.Text.Trim) 'get edited
                sID = String.Intern(mTempList(miTempIndex).loginName.Trim) 'get ID-store original
                If Not String.Equals(sID, sEd) Then mTempList(miTempIndex).loginName = sEd
                ' At 100 characters, focus moves to the password box.
                If tbxLoginName.TextLength = 100 Then
                    With tbxLoginPass
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0 : .SelectionLength = .TextLength : .Focus()
                        End If
                    End With
                End If
            End If

            serverListBusy = False
        Catch eX As Exception
            Dim sErrRef As String = Nothing
            If errMsgOn Then MessageBox.Show _
                (Decrypt("[pRJpVs_<<DSlpTeQrGMcl_x;?z]HW?_EOG]OY^VHOi<gZGmeBLbUc`Q>e>aWaERFSYjpecCsShoKnJN?bGMDFO?mZK]t[", String.Empty, String.Empty, sErrRef) _
                & eX.Message)
            serverListBusy = False
        End Try

    End Sub

    ''' <summary>
    ''' Enter or Tab, and Right at the end, go on to the password box. Left at the start returns to
    ''' the server name with the caret placed at its end.
    ''' </summary>
    Private Sub tbxLoginName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxLoginName.KeyDown

        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxLoginPass
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0 : .SelectionLength = .TextLength : .Focus()
                        End If
                    End With
                Case Keys.Left
                    If tbxLoginName.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxServerName
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0 : .SelectionStart = .TextLength : .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If tbxLoginName.SelectionStart = tbxLoginName.TextLength Then
                        e.Handled = True
                        With tbxLoginPass
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0 : .SelectionStart = 0 : .Focus()
                            End If
                        End With
                    End If
            End Select
        Catch
        End Try

    End Sub

    Private Sub tbxLoginName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxLoginName.KeyPress

        Try : If labConnectionError.Text.Length > 0 Then labConnectionError.Text = String.Empty
        Catch eX As Exception : End Try

    End Sub

    ''' <summary>
    ''' Stores the trimmed password into the selected working entry under the same busy-flag guard,
    ''' so leading or trailing spaces are not kept.
    ''' </summary>
    Private Sub tbxLoginPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxLoginPass.TextChanged

        Try : If serverListBusy Then Exit Sub
            serverListBusy = True

            Dim sID As String, sEd As String

            If miTempIndex >= 0 AndAlso miTempIndex < mTempList.Length Then
                sEd = String.Intern(tbxLoginPass.Text.Trim) 'get edited
                sID = String.Intern(mTempList(miTempIndex).pass.Trim) 'get ID-store original
                If Not String.Equals(sID, sEd) Then mTempList(miTempIndex).pass = sEd
                ' At 100 characters, focus moves on to the first IP box.
                If tbxLoginPass.TextLength = 100 Then
                    With tbxIP1
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0 : .SelectionLength = .TextLength : .Focus()
                        End If
                    End With
                End If
            End If

            serverListBusy = False
        Catch eX As Exception
            Dim sErrRef As String = Nothing
            If errMsgOn Then MessageBox.Show _
                (Decrypt("mBUyMd>Hf;?LcuYlg<RU<UxBXQ]gNIvQx@yu^AwS]vLw<HM=SchBm]DhH_kMTBoLmE>LYJD@=Azl^spPW;vTrluQDNz]o[", String.Empty, String.Empty, sErrRef) _
                & eX.Message)
            serverListBusy = False
        End Try

    End Sub

    ''' <summary>
    ''' Steps back to the login name with Left at position 0, placing the caret at its end. Enter,
    ''' Tab, or Right at the end steps on to tbxIP1.
    ''' </summary>
    Private Sub tbxLoginPass_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxLoginPass.KeyDown

        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxIP1
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0 : .SelectionLength = .TextLength : .Focus()
                        End If
                    End With
                Case Keys.Left
                    If tbxLoginPass.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxLoginName
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0 : .SelectionStart = .TextLength : .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If tbxLoginPass.SelectionStart = tbxLoginPass.TextLength Then
                        e.Handled = True
                        With tbxIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0 : .SelectionStart = 0 : .Focus()
                            End If
                        End With
                    End If
            End Select
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' As in the other two boxes, a keypress clears labConnectionError.
    ''' </summary>
    Private Sub tbxLoginPass_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxLoginPass.KeyPress

        Try : If labConnectionError.Text.Length > 0 Then labConnectionError.Text = String.Empty
        Catch eX As Exception : End Try

    End Sub

#End Region

End Class
