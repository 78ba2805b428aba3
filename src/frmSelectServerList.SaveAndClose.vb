Option Strict On
Option Explicit On

Partial Friend Class frmSelectServerList
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------------------------------------------
    'PURPOSE   : Holds screen info together with other contextual info in a temporary state until committed or discarded (user).
    '---------------------------------------------------------------------------------------------------------------------------
    '1) In regards to Add/Modify:
    '   verify that none of the extreme cases where invalid strings are sent in, or only portions of values
    '   are sent where parts are missing. Even in clean cases, the user can still delete parts of the data beyond repair.
    '   So, the simple approach is to refuse to keep ANY entry unless ALL fields are filled
    '   to their max and valid limits.

    '2) CATCH: Although each control takes into account many possibilities, still a catch at least one extra time to finally set
    '          values to a known state!
    '---------------------------------------------------------------------------------------------------------------------------

#Region " DATA AND OBJECTS "

    '**************************************************************************************************************************
    'Purpose: Working copy of the server list, held until committed or discarded.

#End Region

#Region " CONTROL EVENTS and Handlers "

    ''' <summary>
    ''' Closes without saving. It asks first only if the working copy differs from remoteServerList.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'Handle exit attempt here by asking before actually leaving screen with unsaved changes !
        'This Event is fired only if the mouse or keyboard activates this button ! Also used for ESC cancel 

        '(A) Answer message
        Dim sMsg As String
        Dim sBut As String
        Dim sDecryptOut As String
        Dim sDecryptOutEx As String

        Dim isChanged As Boolean
        Dim iListOuter As Integer
        Dim iListInner As Integer
        Dim iListTemp As Integer
        Dim sLstName1 As String
        Dim sLstID1 As String
        Dim sLstSub1 As String
        Dim sLstIP1 As String
        Dim sLstHost1 As String
        Dim sLstPort1 As String
        Dim sLstName2 As String
        Dim sLstID2 As String
        Dim sLstSub2 As String
        Dim sLstIP2 As String
        Dim sLstHost2 As String
        Dim sLstPort2 As String

        Try

            ''''Determine if the data was changed by the user and then if just a simple exit with warning
            isChanged = False    'assume no change

            If remoteServerList Is Nothing Then
                iListOuter = 0
            Else
                iListOuter = remoteServerList.Length
            End If
            If mTempList Is Nothing Then
                iListInner = 0
            Else
                iListInner = mTempList.Length
            End If

            ' A different entry count alone counts as a change. The field loop below runs only
            ' when both lists have the same length, so indexing mTempList by the outer index stays
            ' in range.
            If iListOuter <> iListInner Then
                isChanged = True
            ElseIf iListOuter > 0 Then
                For iListTemp = 0 To remoteServerList.Length - 1
                    ' Name, login and password are compared after Trim, so whitespace-only edits
                    ' do not count as a change. The first differing field stops the loop. A
                    ' Nothing entry in either list throws here, and the Catch then closes the
                    ' dialog as Cancel.
                    sLstName1 = String.Intern(remoteServerList(iListTemp).name.Trim)
                    sLstName2 = String.Intern(mTempList(iListTemp).name.Trim)
                    If Not String.Equals(sLstName1, sLstName2) Then
                        isChanged = True
                        Exit For
                    End If

                    sLstID1 = String.Intern(remoteServerList(iListTemp).loginName.Trim)
                    sLstID2 = String.Intern(mTempList(iListTemp).loginName.Trim)
                    If Not String.Equals(sLstID1, sLstID2) Then
                        isChanged = True
                        Exit For
                    End If

                    sLstSub1 = String.Intern(remoteServerList(iListTemp).pass.Trim)
                    sLstSub2 = String.Intern(mTempList(iListTemp).pass.Trim)
                    If Not String.Equals(sLstSub1, sLstSub2) Then
                        isChanged = True
                        Exit For
                    End If

                    ' IP and port are compared through their string forms.
                    sLstIP1 = String.Intern(remoteServerList(iListTemp).IP.ToString)
                    sLstIP2 = String.Intern(mTempList(iListTemp).IP.ToString)
                    If Not String.Equals(sLstIP1, sLstIP2) Then
                        isChanged = True
                        Exit For
                    End If

                    sLstHost1 = String.Intern(remoteServerList(iListTemp).hostName.Trim)
                    sLstHost2 = String.Intern(mTempList(iListTemp).hostName.Trim)
                    If Not String.Equals(sLstHost1, sLstHost2) Then
                        isChanged = True
                        Exit For
                    End If

                    sLstPort1 = String.Intern(remoteServerList(iListTemp).port.ToString)
                    sLstPort2 = String.Intern(mTempList(iListTemp).port.ToString)
                    If Not String.Equals(sLstPort1, sLstPort2) Then
                        isChanged = True
                        Exit For
                    End If
                Next
            End If

            ' The button text and the two message lines are decrypted at run time. sDecryptOut
            ' receives a by-product of each call that is not read here.
            If isChanged Then
                '<TELL USER ABOUT DATA LOSS AND THEN CLOSE IF OK>
                '----------------------------------------------------------------------------
                sBut = modRegOps.Decrypt("kfPNH^yhqTU>fa`D;gFevFHiAyYgXwVDiHP<Kfl\o`xNRakCTOR]hY]Kt]l[", String.Empty, String.Empty, sDecryptOut)

                'line 1 break line 2
                sMsg = modRegOps.Decrypt("zfOfXPW=fNYL<^@CrAUl@VB@R>AOpCSHSvGEASCGU`N^flu`G=YahhC?yAI]^[", String.Empty, String.Empty, sDecryptOut) & vbCrLf
                'line2
                sMsg += modRegOps.Decrypt("B[votVOFgVkLwvcAMmKYZYQ;yPWuLhHXsK@WMBLWMzn^ano]t[", String.Empty, String.Empty, sDecryptOut)
                ' Only a Yes answer abandons the changes. Any other answer leaves DialogResult
                ' unset here and keeps the dialog open.
                If MsgWin(sMsg, sBut, 4, 4) = CShort(DialogResult.Yes) Then
                    'exit with changes ABANDONED
                    Me.DialogResult = DialogResult.Cancel
                    Exit Sub
                End If

            Else
                ' With nothing changed, the dialog closes without asking.
                Me.DialogResult = DialogResult.Cancel
                Exit Sub
            End If

        Catch ex As Exception

            If errMsgOn Then
                MessageBox.Show(modRegOps.Decrypt("]hOlgdNJhclvs^Q?Ng=OFU^T=Tdv@yy>TrOfnmcwmbTd[P?yakcbvll_Um?HtLa>gma\jWlwl\[fEO`]x[", String.Empty, String.Empty, sDecryptOutEx) & ex.Message)
            End If

            'error msgbox and then exit with negative
            Me.DialogResult = DialogResult.Cancel
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Left and Right are consumed so the arrow keys move focus only between the two buttons.
    ''' Cancel is on the left, so Left does nothing here.
    ''' </summary>
    Private Sub btnCancel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnCancel.KeyDown

        Try
            'Handles Navigation
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                Case Keys.Right
                    e.Handled = True
                    ' Focus is moved only to a button that is visible and enabled.
                    If btnOK.Visible AndAlso btnOK.Enabled Then
                        btnOK.Focus()
                    End If
            End Select
        Catch ex As Exception
        End Try
        ''Here, an Exception trap is not really useful for addressing very specific exceptions

    End Sub

    ''' <summary>
    ''' Commits the working copy into remoteServerList, dropping every entry that fails validation.
    ''' If any entry is rejected, the user must agree before anything is written.
    ''' </summary>
    Private Sub SaveChangesAndCloseWindow()
        'local variables only initialized from true initialization of code (not control declaration), and not within loops
        Dim blnDeleted As Boolean
        Dim iList As Integer
        Dim iListTemp As Integer
        Dim iListLen As Integer
        Dim iTempList As Integer
        Dim isError As Boolean
        Dim tempTestStr As String
        Dim tempList1() As Boolean
        Dim ServerTempName1 As String
        Dim ServerTempLgnID1 As String
        Dim ServerTempIP1 As String
        Dim ServerTempIP1Sub1 As String
        Dim ServerTempIP1Sub2 As String
        Dim ServerTempIP1Sub3 As String
        Dim ServerTempIP1Sub4 As String
        Dim ServerTempPort1 As String

        Dim theParam As String
        Dim theMessage As String
        Dim sDecryptOut As String
        Dim sDecryptOutEx As String

        Try
            'ATOMIC commit operation using temporary holding place (mTempList) until successful commit by this function ONLY
            If mTempList Is Nothing Then
                ' A missing working list clears the committed list without any prompt.
                remoteServerList = Nothing
            Else
                'only fix deleted values
                blnDeleted = False
                iListLen = 0
                ' One keep flag per working entry. An empty working array gives an empty flag
                ' array, and the loop below does not run.
                ReDim tempList1(mTempList.Length - 1)

                For iList = 0 To mTempList.Length - 1
                    'have to test some invalid parameters here
                    '** caught at input control level, but simply protect storing in file improper data
                    'test for a null or user EMPTIED value (could not occur in normal operation)
                    isError = False
                    If Not mTempList(iList) Is Nothing Then
                        With mTempList(iList)
                            ServerTempName1 = .name.Trim
                            ServerTempLgnID1 = .loginName.Trim
                            ServerTempIP1 = .IP.ToString
                            ServerTempPort1 = .port.ToString
                        End With

                        ' An empty or blank login name rejects the entry before the IP is split or
                        ' checked.
                        If ServerTempLgnID1.Length = 0 Then
                            isError = True
                        End If

                        If Not isError Then
                            ' The IP string is split into four parts so ValidServerEntry can check
                            ' name, each octet and the port together. tempTestStr is filled by
                            ' that call but not used here.
                            Call ParseSubIP(ServerTempIP1, ServerTempIP1Sub1, ServerTempIP1Sub2, ServerTempIP1Sub3, ServerTempIP1Sub4)
                            'If 4 numbers are valid, together constitute a complete valid fullAddress?
                            If Not ValidServerEntry(ServerTempName1, ServerTempIP1Sub1, ServerTempIP1Sub2, ServerTempIP1Sub3, ServerTempIP1Sub4, ServerTempPort1, tempTestStr) Then
                                isError = True
                            End If
                        End If
                    End If

                    If isError Then
                        tempList1(iList) = False
                        ' Despite its name, iListLen counts the rejected entries. Example: 5
                        ' entries where entries 1 and 3 fail gives a count of 2, so the plural
                        ' message is used, and 3 entries are kept.
                        iListLen += 1

                        If Not blnDeleted Then
                            blnDeleted = True
                        End If
                    Else
                        tempList1(iList) = True
                    End If
                Next

                If blnDeleted Then
                    If iListLen > 1 Then
                        theMessage = modRegOps.Decrypt("oap[PvSPRCnWNzgYBiYHzFFS]^]cCd]jHHKK\smJdibpZtYJLdRZgy>g;xhcVrgc=s@EhapgAmAStxrlLYVTzqRBegGIVGo[]", String.Empty, String.Empty, sDecryptOut)
                        theParam = modRegOps.Decrypt("GKFJa`MxhTBZ?\mIB^ZvTia^MiDYgOWpeYM>X<KVNkjVgZbJGSrzGfJgMwF[]", String.Empty, String.Empty, sDecryptOut)
                    Else
                        theMessage = modRegOps.Decrypt("nID\GW=xHF]jW`kuGtEZEeDAdG>ziTp>hXYktW?vqR``OAwiI^U<vBSo_fIJRQR;qS\[[WjZ\;yjkpeGSp>RU^QHd[y]c[", String.Empty, String.Empty, sDecryptOut)
                        theParam = modRegOps.Decrypt("twvwb^msnh`[sGybpQOisvrHILUmdjfO\pmobc>;r^O?W@YaUcsBrRj]O[", String.Empty, String.Empty, sDecryptOut)
                    End If

                    ' On No, returning here writes nothing to remoteServerList and sets no
                    ' DialogResult, so the user can go on editing.
                    If MsgWin(theMessage, theParam, 4, 4) = DialogResult.No Then
                        Exit Sub
                    End If
                End If

                'really only throwing away unwanted values, if they exist
                iTempList = mTempList.Length
                iList = 0
                ' Only entries flagged True in tempList1 are copied, in their original order. Each
                ' one goes into a new ServerID built from the working entry.
                For iListTemp = 0 To iTempList - 1
                    'only add another server if ALL fields are validated and committed
                    If tempList1(iListTemp) Then
                        ' The upper bound is set to the index about to be written. After the loop,
                        ' the array length therefore equals the number of kept entries, and any
                        ' longer old contents are cut off.
                        ReDim Preserve remoteServerList(iList)
                        remoteServerList(iList) = New ServerID(mTempList(iListTemp))
                        iList += 1
                    End If
                Next
                If iList = 0 Then
                    remoteServerList = Nothing
                End If
            End If

            Me.DialogResult = DialogResult.OK
            '-------------------------------------------------------------------------------------
        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show(modRegOps.Decrypt("[Gu_U\B^wQfvVcdK\WC<@SZAyYhH]fkDZl]oEQ^?WfoqCg_pusryf@dAoN?GFBuWVWmgbQPtJPtozk>?pbn@XncBy`?NV]J[", String.Empty, String.Empty, sDecryptOutEx) + ex.Message)
            End If

            'error msgbox and then exit with negative
            Me.DialogResult = DialogResult.Cancel
            Exit Sub
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'OK pressed when changes are not to be discarded (committed)
        'This Event is fired only if the mouse or keyboard activates this button ! Also used for CHANGES !
        Dim sDecryptOut As String

        ' SaveChangesAndCloseWindow traps its own errors and sets DialogResult itself. This Catch
        ' covers only what escapes from it.
        Try
            'if ALL fields validated in a passed structure, commit
            'can always assume that the CALLER knows about the server List object, and does not need to save it.
            SaveChangesAndCloseWindow()

        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show(modRegOps.Decrypt(";jBmEs[d`V[beV;ipnXRbywc=jSQXERf\OwYGrK;XfVY[<E`SaxrgX\h_bpxhGtxIJMKZEOPXxA[]", String.Empty, String.Empty, sDecryptOut) + ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the Cancel key handling. OK is on the right, so Right is consumed without moving
    ''' focus.
    ''' </summary>
    Private Sub btnOK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnOK.KeyDown
        Dim sDecryptOut As String

        Try
            'Handles Navigation
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    If btnCancel.Visible AndAlso btnCancel.Enabled Then
                        btnCancel.Focus()
                    End If
                Case Keys.Right
                    e.Handled = True
            End Select
        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show(modRegOps.Decrypt("KT?QRwMsaAcCJQ>m`I\aU=UjQtwNFlqLv[;c]sLWEtkEuB[u[gv[pQtDQMAHNwtm[TuhUmt?kVZsZ]S[", String.Empty, String.Empty, sDecryptOut) + ex.Message)
            End If
        End Try
    End Sub


    'Fired when the server list control is invalidated.
    Private Sub lbxServerList_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles lbxServerList.Invalidated
        'Keeps the Delete, Check and Copy buttons in step with a single selection in the server list control
        Dim sDecryptOut As String

        Try
            ' The three buttons are enabled whenever exactly one item is selected, whatever the
            ' fields of that entry hold. This can re-enable buttons that the numeric check in
            ' SelectedIndexChanged turned off.
            If lbxServerList.SelectedItems.Count = 1 Then

                If Not btnDelete.Enabled Then
                    btnDelete.Enabled = True
                End If
                If Not btnCheck.Enabled Then
                    btnCheck.Enabled = True
                End If
                If Not btnCopy.Enabled Then
                    btnCopy.Enabled = True
                End If
            Else
                If btnDelete.Enabled Then
                    btnDelete.Enabled = False
                End If
                If btnCheck.Enabled Then
                    btnCheck.Enabled = False
                End If
                If btnCopy.Enabled Then
                    btnCopy.Enabled = False
                End If
            End If
        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show(modRegOps.Decrypt("[HtCD<gpiG=Lw[Gk>k=LbfexcjjAjkyzyreW`mlWUMOXYYP>SfU<lEmwG<j=DiyX?ICQF>X@yitPwksyNdMPkQzvH\PmU]>[", String.Empty, String.Empty, sDecryptOut) + ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected working entry into the input fields. It also enables or disables the
    ''' fields and buttons, and refreshes the count label.
    ''' </summary>
    Private Sub lbxServerList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxServerList.SelectedIndexChanged
        'Made to fire some synchronous update actions, synchronized to the server list control value
        'updates the input fields of the selected server

        Dim strip1 As String
        Dim istart1 As Integer
        Dim iawp1 As Integer
        Dim iawp2 As Integer
        Dim iawp3 As Integer

        Dim sDecryptOut As String

        Try
            ' serverListBusy blocks a nested run while the fields are rewritten. It is cleared on
            ' both the normal and the error path, so the list handler never stays locked.
            If serverListBusy Then Exit Sub
            serverListBusy = True

            ' A stale connection error from an earlier check is cleared on every selection change.
            If labConnectionError.Text.Length > 0 Then labConnectionError.Text = String.Empty

            ' With no working list, miTempIndex is set to -1 and every field and button is cleared
            ' and disabled.
            If mTempList Is Nothing Then
                miTempIndex = -1  'better than not descriptive

                tbxServerName.Text = String.Empty
                tbxLoginName.Text = String.Empty
                tbxLoginPass.Text = String.Empty
                tbxIP1.Text = String.Empty
                tbxIP2.Text = String.Empty
                tbxIP3.Text = String.Empty
                tbxIP4.Text = String.Empty
                tbxServerPort.Text = String.Empty

                'and also, disable all input fields as things cant be done !
                If tbxServerName.Enabled Then
                    tbxServerName.Enabled = False
                End If
                If tbxLoginName.Enabled Then
                    tbxLoginName.Enabled = False
                End If
                If tbxLoginPass.Enabled Then
                    tbxLoginPass.Enabled = False
                End If
                If tbxIP1.Enabled Then
                    tbxIP1.Enabled = False
                End If
                If tbxIP2.Enabled Then
                    tbxIP2.Enabled = False
                End If
                If tbxIP3.Enabled Then
                    tbxIP3.Enabled = False
                End If
                If tbxIP4.Enabled Then
                    tbxIP4.Enabled = False
                End If
                If tbxServerPort.Enabled Then
                    tbxServerPort.Enabled = False
                End If
                'and disable delete button
                If btnDelete.Enabled Then
                    btnDelete.Enabled = False
                End If
                'and disable Check and Copy buttons
                If btnCheck.Enabled Then
                    btnCheck.Enabled = False
                End If
                If btnCopy.Enabled Then
                    btnCopy.Enabled = False
                End If
                labListCount.Text = "0"

            Else
                '********************************************************************************************************
                miTempIndex = lbxServerList.SelectedIndex

                ' A selection of -1 (nothing selected), or an index past the working list, clears
                ' and disables the same way as an empty list.
                If miTempIndex >= 0 AndAlso miTempIndex < mTempList.Length Then
                    '(A) Initialize
                    tbxServerName.Text = mTempList(miTempIndex).name
                    tbxLoginName.Text = mTempList(miTempIndex).loginName
                    tbxLoginPass.Text = mTempList(miTempIndex).pass

                    '---------------------------------------------------------
                    'SERVER IP
                    strip1 = mTempList(miTempIndex).IP.ToString
                    'Get IP A
                    istart1 = 0
                    iawp1 = strip1.IndexOf(".", istart1)
                    If iawp1 > istart1 AndAlso iawp1 < strip1.Length - 1 Then
                        tbxIP1.Text = strip1.Substring(istart1, iawp1 - istart1)
                        'Get IP B
                        istart1 = iawp1 + 1
                        iawp2 = strip1.IndexOf(".", istart1)
                        If iawp2 > istart1 AndAlso iawp2 < strip1.Length - 1 Then
                            tbxIP2.Text = strip1.Substring(istart1, iawp2 - istart1)
                            'Get IP C
                            istart1 = iawp2 + 1
                            iawp3 = strip1.IndexOf(".", istart1)
                            If iawp3 > istart1 AndAlso iawp3 < strip1.Length - 1 Then
                                tbxIP3.Text = strip1.Substring(istart1, iawp3 - istart1)
                                'Get IP D
                                tbxIP4.Text = strip1.Substring(iawp3 + 1, strip1.Length - iawp3 - 1)
                            Else
                                tbxIP1.Text = String.Empty
                                tbxIP2.Text = String.Empty
                            End If
                        Else
                            tbxIP1.Text = String.Empty
                        End If
                    Else
                        tbxIP1.Text = String.Empty
                        tbxIP2.Text = String.Empty
                        tbxIP3.Text = String.Empty
                        tbxIP4.Text = String.Empty
                    End If

                    ' CStr gives the decimal form of the port, so the box shows a plain number.
                    tbxServerPort.Text = CStr(mTempList(miTempIndex).port)

                    'and also, enable all input fields as things can be done !
                    If Not tbxServerName.Enabled Then
                        tbxServerName.Enabled = True
                    End If
                    If Not tbxLoginName.Enabled Then
                        tbxLoginName.Enabled = True
                    End If
                    If Not tbxLoginPass.Enabled Then
                        tbxLoginPass.Enabled = True
                    End If
                    If Not tbxIP1.Enabled Then
                        tbxIP1.Enabled = True
                    End If
                    If Not tbxIP2.Enabled Then
                        tbxIP2.Enabled = True
                    End If
                    If Not tbxIP3.Enabled Then
                        tbxIP3.Enabled = True
                    End If
                    If Not tbxIP4.Enabled Then
                        tbxIP4.Enabled = True
                    End If
                    If Not tbxServerPort.Enabled Then
                        tbxServerPort.Enabled = True
                    End If
                    'and enable delete button
                    If Not btnDelete.Enabled Then
                        btnDelete.Enabled = True
                    End If
                    'and enable Copy button
                    If Not btnCopy.Enabled Then
                        btnCopy.Enabled = True
                    End If

                    ' Delete, Check and Copy stay enabled only when all four octets and the port
                    ' are numeric. Check is turned on only here, never by the unconditional
                    ' enabling above.
                    If IsNumeric(tbxIP1.Text) AndAlso IsNumeric(tbxIP2.Text) AndAlso IsNumeric(tbxIP3.Text) AndAlso IsNumeric(tbxIP4.Text) AndAlso IsNumeric(tbxServerPort.Text) Then
                        'and also, enable the buttons as things can be done !
                        If Not btnDelete.Enabled Then
                            btnDelete.Enabled = True
                        End If
                        If Not btnCheck.Enabled Then
                            btnCheck.Enabled = True
                        End If
                        If Not btnCopy.Enabled Then
                            btnCopy.Enabled = True
                        End If
                    Else
                        'and also, disable the buttons as things cant be done !
                        If btnDelete.Enabled Then
                            btnDelete.Enabled = False
                        End If
                        If btnCheck.Enabled Then
                            btnCheck.Enabled = False
                        End If
                        If btnCopy.Enabled Then
                            btnCopy.Enabled = False
                        End If
                    End If
                Else
                    '(A) Initialize
                    tbxServerName.Text = String.Empty
                    tbxLoginName.Text = String.Empty
                    tbxLoginPass.Text = String.Empty
                    tbxIP1.Text = String.Empty
                    tbxIP2.Text = String.Empty
                    tbxIP3.Text = String.Empty
                    tbxIP4.Text = String.Empty
                    tbxServerPort.Text = String.Empty

                    'and also, disable all input fields as things cant be done !
                    If tbxServerName.Enabled Then
                        tbxServerName.Enabled = False
                    End If
                    If tbxLoginName.Enabled Then
                        tbxLoginName.Enabled = False
                    End If
                    If tbxLoginPass.Enabled Then
                        tbxLoginPass.Enabled = False
                    End If
                    If tbxIP1.Enabled Then
                        tbxIP1.Enabled = False
                    End If
                    If tbxIP2.Enabled Then
                        tbxIP2.Enabled = False
                    End If
                    If tbxIP3.Enabled Then
                        tbxIP3.Enabled = False
                    End If
                    If tbxIP4.Enabled Then
                        tbxIP4.Enabled = False
                    End If
                    If tbxServerPort.Enabled Then
                        tbxServerPort.Enabled = False
                    End If
                    'and disable delete button
                    If btnDelete.Enabled Then
                        btnDelete.Enabled = False
                    End If
                    'and disable Check and Copy buttons
                    If btnCheck.Enabled Then
                        btnCheck.Enabled = False
                    End If
                    If btnCopy.Enabled Then
                        btnCopy.Enabled = False
                    End If
                End If

                ' The label shows the item count of the list box, not the length of the working
                ' list.
                labListCount.Text = lbxServerList.Items.Count.ToString
                '********************************************************************************************************
            End If

            'Cleanup
            serverListBusy = False
        Catch ex As Exception
            If errMsgOn Then
                MessageBox.Show(modRegOps.Decrypt("kb\u>lJfX]Ln`_XIkohHeZ]PqwIATxCcDKHmgKqljbZE<Bs>WMqDn?meHeOL>UVRCJq>asWs`nk<TYUtY]fEQWsCqhQBreiPg<V=TMmKr]O[", String.Empty, String.Empty, sDecryptOut) + ex.Message)
            End If

            serverListBusy = False
        End Try
    End Sub

#End Region

End Class
