' Handles leaving the access-list editor and adding refuse entries, working on the form's editable
' copy in accessPrefs against the stored prefs that serverMode selects (serverPrefs or
' clientPrefs). Cancel compares the two copies and asks before throwing edits away. OK runs
' SaveChangesAndCloseWindow, which warns about an accept entry that admits everyone and copies the
' working lists into the stored prefs. It then re-decides whether the owning window's Connect
' button is enabled. btnRefuseNew appends a blank refuse entry and rebuilds the list view under
' the accessListBusy guard, while the KeyDown handlers move focus between neighbouring buttons on
' Left and Right.
Option Strict On
Option Explicit On 

Imports System
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Net.IPAddress
Imports System.Net.Sockets

Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region "Internal Methods"

    ''' <summary>
    ''' Change detection runs in stages, cheapest first: the two enable flags, then the list
    ''' lengths, then each entry field by field. A later stage runs only while changeDetected is
    ''' still False, so the first difference found stops all further work.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Dim changeDetected As Boolean
            changeDetected = False
            ' serverMode decides which stored prefs are the reference; the working copy in
            ' accessPrefs is the same in both branches.
            If serverMode Then
                If serverPrefs.accessPrefs.acceptListEnable <> accessPrefs.acceptListEnable Then changeDetected = True
                If serverPrefs.accessPrefs.refuseListEnable <> accessPrefs.refuseListEnable Then changeDetected = True
            Else
                If clientPrefs.accessPrefs.acceptListEnable <> accessPrefs.acceptListEnable Then changeDetected = True
                If clientPrefs.accessPrefs.refuseListEnable <> accessPrefs.refuseListEnable Then changeDetected = True
            End If
            If changeDetected = False Then
                ' Lengths are counted with Nothing as zero, so a list that is Nothing on one side
                ' and an empty array on the other is not a change.
                Dim accessPrefsAcceptListCount As Integer = 0
                Dim accessPrefsRefuseListCount As Integer = 0
                If accessPrefs.acceptList IsNot Nothing Then accessPrefsAcceptListCount = accessPrefs.acceptList.Length
                If accessPrefs.refuseList IsNot Nothing Then accessPrefsRefuseListCount = accessPrefs.refuseList.Length
                Dim tmpPrefsAcceptListCount As Integer = 0
                Dim tmpPrefsRefuseListCount As Integer = 0
                If serverMode Then
                    With serverPrefs.accessPrefs
                        If .acceptList IsNot Nothing Then tmpPrefsAcceptListCount = .acceptList.Length
                        If .refuseList IsNot Nothing Then tmpPrefsRefuseListCount = .refuseList.Length
                    End With
                Else
                    With clientPrefs.accessPrefs
                        If .acceptList IsNot Nothing Then tmpPrefsAcceptListCount = .acceptList.Length
                        If .refuseList IsNot Nothing Then tmpPrefsRefuseListCount = .refuseList.Length
                    End With
                End If
                If accessPrefsAcceptListCount <> tmpPrefsAcceptListCount Then changeDetected = True
                If accessPrefsRefuseListCount <> tmpPrefsRefuseListCount Then changeDetected = True
                If changeDetected = False Then
                    Dim i As Integer
                    ' Both arrays are indexed by the same i, which is only in range because the
                    ' lengths were found equal above.
                    If accessPrefsAcceptListCount > 0 Then
                        If serverMode Then
                            For i = 0 To accessPrefsAcceptListCount - 1
                                With serverPrefs.accessPrefs.acceptList(i)
                                    If Not String.Equals(accessPrefs.acceptList(i).frIP.Trim, .frIP.Trim) Then
                                        changeDetected = True
                                        Exit For
                                    End If
                                    If Not String.Equals(accessPrefs.acceptList(i).toIP.Trim, .toIP.Trim) Then
                                        changeDetected = True
                                        Exit For
                                    End If
                                    If Not String.Equals(accessPrefs.acceptList(i).hostName.Trim, .hostName.Trim) Then
                                        changeDetected = True
                                        Exit For
                                    End If
                                    If accessPrefs.acceptList(i).entryOpt <> .entryOpt Then
                                        changeDetected = True
                                        Exit For
                                    End If
                                End With
                            Next
                        Else
                            ' Same field-by-field comparison as the server branch, against
                            ' clientPrefs instead.
                            For i = 0 To accessPrefsAcceptListCount - 1
                                With clientPrefs.accessPrefs.acceptList(i)
                                    If Not String.Equals(accessPrefs.acceptList(i).frIP.Trim, .frIP.Trim) Then
                                        changeDetected = True
                                        Exit For
                                    End If
                                    If Not String.Equals(accessPrefs.acceptList(i).toIP.Trim, .toIP.Trim) Then
                                        changeDetected = True
                                        Exit For
                                    End If
                                    If Not String.Equals(accessPrefs.acceptList(i).hostName.Trim, .hostName.Trim) Then
                                        changeDetected = True
                                        Exit For
                                    End If
                                    If accessPrefs.acceptList(i).entryOpt <> .entryOpt Then
                                        changeDetected = True
                                        Exit For
                                    End If
                                End With
                            Next
                        End If
                    End If
                    ' The refuse list is only compared when every accept entry matched.
                    If changeDetected = False Then
                        If accessPrefsRefuseListCount > 0 Then
                            If serverMode Then
                                ' Same trimmed comparison of frIP, toIP and hostName plus an exact
                                ' entryOpt match, now over the refuse entries.
                                For i = 0 To accessPrefsRefuseListCount - 1
                                    With serverPrefs.accessPrefs.refuseList(i)
                                        If Not String.Equals(accessPrefs.refuseList(i).frIP.Trim, .frIP.Trim) Then
                                            changeDetected = True
                                            Exit For
                                        End If
                                        If Not String.Equals(accessPrefs.refuseList(i).toIP.Trim, .toIP.Trim) Then
                                            changeDetected = True
                                            Exit For
                                        End If
                                        If Not String.Equals(accessPrefs.refuseList(i).hostName.Trim, .hostName.Trim) Then
                                            changeDetected = True
                                            Exit For
                                        End If
                                        If accessPrefs.refuseList(i).entryOpt <> .entryOpt Then
                                            changeDetected = True
                                            Exit For
                                        End If
                                    End With
                                Next
                            Else
                                For i = 0 To accessPrefsRefuseListCount - 1
                                    With clientPrefs.accessPrefs.refuseList(i)
                                        If Not String.Equals(accessPrefs.refuseList(i).frIP.Trim, .frIP.Trim) Then
                                            changeDetected = True
                                            Exit For
                                        End If
                                        If Not String.Equals(accessPrefs.refuseList(i).toIP.Trim, .toIP.Trim) Then
                                            changeDetected = True
                                            Exit For
                                        End If
                                        If Not String.Equals(accessPrefs.refuseList(i).hostName.Trim, .hostName.Trim) Then
                                            changeDetected = True
                                            Exit For
                                        End If
                                        If accessPrefs.refuseList(i).entryOpt <> .entryOpt Then
                                            changeDetected = True
                                            Exit For
                                        End If
                                    End With
                                Next
                            End If
                        End If
                    End If
                End If
            End If
            ' With no difference found, the form closes at once with no prompt.
            If changeDetected Then
                Dim defVal As String, captionLine As String
                ' Captions and prompt text are built from Decrypt results, and the prompt's two
                ' parts are joined with a line break.
                captionLine = Decrypt("zhTyn>OYu[Sb;l`gEoYSIk?gF<;fC^g>YVmRh>SF[JV=>Hi]d[", String.Empty, String.Empty, defVal)
                Dim promptLine As String
                promptLine = Decrypt("zfOfXPW=fNYL<^@CrAUl@VB@R>AOpCSHSvGEASCGU`N^flu`G=YahhC?yAI]^[", String.Empty, String.Empty, defVal) & vbNewLine
                promptLine &= Decrypt("B[votVOFgVkLwvcAMmKYZYQ;yPWuLhHXsK@WMBLWMzn^ano]t[", String.Empty, String.Empty, defVal)
                ' Only Yes closes the dialog and drops the edits. Any other answer
                ' exits and leaves the dialog open with the working lists as they are.
                If MsgWin(promptLine, captionLine, 4, 4) = DialogResult.Yes Then
                    Me.Close()
                Else
                    Exit Sub
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            If errMsgOn Then
                Dim captionLine As String = Decrypt("ZrBW=]Twfc`PATZBnRwS?Z_WZGaJqnKyEQo<hxgdNcSug^H]kVyY]uf\phLBkfx^BLqvoME]a[", String.Empty, String.Empty, Nothing)
                MessageBox.Show(captionLine & ex.Message)
            End If
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Left is consumed with no action, since Cancel has no neighbour on that side. Right is
    ''' consumed and moves focus to OK, but only when OK is enabled.
    ''' </summary>
    Private Sub btnCancel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnCancel.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                Case Keys.Right
                    e.Handled = True
                    If btnOK.Enabled Then btnOK.Focus()
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs in three steps: warn about a wide-open accept entry, copy the working copy into the
    ''' stored prefs, then refresh the Connect button of the owning window. Declining the warning
    ''' returns before any stored value changes and leaves the form open.
    ''' </summary>
    Private Sub SaveChangesAndCloseWindow()
        Try
            Dim i As Integer
            Dim foundWideOpen As Boolean
            foundWideOpen = False
            ' An accept entry counts as admitting everyone when its from address is empty after
            ' trimming or still holds the "..." placeholder, and its host name is empty after
            ' trimming. For example, a from address of "  " with an
            ' empty host name matches. Only the first such entry is needed to raise the
            ' warning.
            If accessPrefs.acceptList IsNot Nothing Then
                For i = 0 To accessPrefs.acceptList.Length - 1
                    If String.Equals(accessPrefs.acceptList(i).frIP.Trim, "") OrElse String.Equals(accessPrefs.acceptList(i).frIP, "...") Then
                        If String.Equals(accessPrefs.acceptList(i).hostName.Trim, "") Then
                            foundWideOpen = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If foundWideOpen Then
                Dim defVal As String, captionLine As String
                captionLine = Decrypt("hXb<fC[G`^HAWSB^<]PE;rT]JdIc?Uj[yDWVTp_BQ\Qzc><aU]A]I[", String.Empty, String.Empty, defVal)
                ' The warning text is three Decrypt results joined by line breaks in a
                ' StringBuilder.
                Dim sb As New System.Text.StringBuilder
                sb.Append(Decrypt("G_\bkTWjHaB\oK`;rz`gEL?PVo;omIbWJBFjI___X\q<<LhjH>QokthLaME\rET[]", String.Empty, String.Empty, defVal))
                sb.Append(vbNewLine)
                sb.Append(Decrypt("K>?ssjEogTPo@tub=YCptXfoS<sDYT;[S<WGuUvwwL[@>M<rjI[[pYYWFaHC<Td>;]q[", String.Empty, String.Empty, defVal))
                sb.Append(vbNewLine)
                sb.Append(Decrypt("mqFQWM`DUHjsGGycGaMAQv@atjQj\eSy\p`QQQmsuT?k_>^]C[", String.Empty, String.Empty, defVal))
                Dim returnVal As Integer = MsgWin(sb.ToString, captionLine, 4, 4) : sb = Nothing
                ' Only an answer of No aborts the save; any other result goes on to store the
                ' lists. This is the reverse of Cancel, where only Yes acts.
                If returnVal = DialogResult.No Then Exit Sub
            End If

            ' The stored lists are set to Nothing first and rebuilt only when the working list
            ' exists, so a Nothing working list leaves a Nothing stored list.
            If serverMode Then
                With accessPrefs
                    serverPrefs.accessPrefs.acceptListEnable = .acceptListEnable
                    serverPrefs.accessPrefs.refuseListEnable = .refuseListEnable
                    serverPrefs.accessPrefs.acceptList = Nothing
                    serverPrefs.accessPrefs.refuseList = Nothing
                    If .acceptList IsNot Nothing Then
                        Dim vectorLength As Integer = .acceptList.Length
                        ' The array is sized from the upper bound vectorLength - 1. For a working
                        ' list of 3 entries that gives indexes 0 to 2; for an empty working list
                        ' the bound is -1, which yields an empty array rather than Nothing.
                        Dim newList(vectorLength - 1) As clsAccessList
                        serverPrefs.accessPrefs.acceptList = newList
                        For i = 0 To vectorLength - 1
                            ' The "..." placeholder is replaced by an empty string in the working
                            ' entry itself, before the stored entry is built from it. This
                            ' comparison is exact, so a padded placeholder is stored as it is.
                            If String.Equals(.acceptList(i).frIP, "...") Then .acceptList(i).frIP = String.Empty
                            If String.Equals(.acceptList(i).toIP, "...") Then .acceptList(i).toIP = String.Empty
                            ' Each stored slot gets a new clsAccessList built from the working
                            ' entry, so the stored array holds different instances from the
                            ' working array.
                            serverPrefs.accessPrefs.acceptList(i) = New clsAccessList(.acceptList(i))
                        Next
                    End If
                    ' Refuse entries are stored the same way as accept entries, including the
                    ' placeholder replacement.
                    If .refuseList IsNot Nothing Then
                        Dim vectorLength As Integer = .refuseList.Length
                        Dim newList(vectorLength - 1) As clsAccessList
                        serverPrefs.accessPrefs.refuseList = newList
                        For i = 0 To vectorLength - 1
                            If String.Equals(.refuseList(i).frIP, "...") Then .refuseList(i).frIP = String.Empty
                            If String.Equals(.refuseList(i).toIP, "...") Then .refuseList(i).toIP = String.Empty
                            serverPrefs.accessPrefs.refuseList(i) = New clsAccessList(.refuseList(i))
                        Next
                    End If
                End With
                ' Connect is enabled only when OkToConnect passes, a remote server list exists,
                ' remoteServerIndex lies within 0 to Length - 1, and AccessListCheckOK accepts
                ' that server's host name and IP under the newly saved serverPrefs. For example,
                ' with 3 servers and an index of 3 the range test fails and the button is
                ' disabled. Every failing branch disables it, and each assignment is skipped when
                ' the button already has the target state.
                If winServer IsNot Nothing Then
                    If OkToConnect() Then
                        If remoteServerList IsNot Nothing Then
                            If remoteServerIndex >= 0 Then
                                If remoteServerIndex <= remoteServerList.Length - 1 Then
                                    ' The check runs after the copy above, so it judges the
                                    ' selected server against the lists just saved, not the old
                                    ' ones.
                                    If AccessListCheckOK(serverPrefs, remoteServerList(remoteServerIndex).hostName, remoteServerList(remoteServerIndex).IP.ToString) Then
                                        If Not winServer.btnConnect.Enabled Then winServer.btnConnect.Enabled = True
                                    Else
                                        If winServer.btnConnect.Enabled Then winServer.btnConnect.Enabled = False
                                    End If
                                Else
                                    If winServer.btnConnect.Enabled Then winServer.btnConnect.Enabled = False
                                End If
                            Else
                                If winServer.btnConnect.Enabled Then winServer.btnConnect.Enabled = False
                            End If
                        Else
                            If winServer.btnConnect.Enabled Then winServer.btnConnect.Enabled = False
                        End If
                    Else
                        If winServer.btnConnect.Enabled Then winServer.btnConnect.Enabled = False
                    End If
                End If
            Else
                ' The client branch mirrors the server branch, saving into clientPrefs and
                ' refreshing winClient's Connect button under the same conditions.
                With accessPrefs
                    clientPrefs.accessPrefs.acceptListEnable = .acceptListEnable
                    clientPrefs.accessPrefs.refuseListEnable = .refuseListEnable
                    clientPrefs.accessPrefs.acceptList = Nothing
                    clientPrefs.accessPrefs.refuseList = Nothing
                    If .acceptList IsNot Nothing Then
                        Dim vectorLength As Integer = .acceptList.Length
                        Dim newList(vectorLength - 1) As clsAccessList
                        clientPrefs.accessPrefs.acceptList = newList
                        For i = 0 To vectorLength - 1
                            If String.Equals(.acceptList(i).frIP, "...") Then .acceptList(i).frIP = String.Empty
                            If String.Equals(.acceptList(i).toIP, "...") Then .acceptList(i).toIP = String.Empty
                            clientPrefs.accessPrefs.acceptList(i) = New clsAccessList(.acceptList(i))
                        Next
                    End If
                    If .refuseList IsNot Nothing Then
                        Dim vectorLength As Integer = .refuseList.Length
                        Dim newList(vectorLength - 1) As clsAccessList
                        clientPrefs.accessPrefs.refuseList = newList
                        For i = 0 To vectorLength - 1
                            If String.Equals(.refuseList(i).frIP, "...") Then .refuseList(i).frIP = String.Empty
                            If String.Equals(.refuseList(i).toIP, "...") Then .refuseList(i).toIP = String.Empty
                            clientPrefs.accessPrefs.refuseList(i) = New clsAccessList(.refuseList(i))
                        Next
                    End If
                End With
                If winClient IsNot Nothing Then
                    ' Same enable rule as for winServer: every condition must hold, and any
                    ' failure disables Connect.
                    If OkToConnect() Then
                        If remoteServerList IsNot Nothing Then
                            If remoteServerIndex >= 0 Then
                                If remoteServerIndex <= remoteServerList.Length - 1 Then
                                    If AccessListCheckOK(clientPrefs, remoteServerList(remoteServerIndex).hostName, remoteServerList(remoteServerIndex).IP.ToString) Then
                                        If Not winClient.btnConnect.Enabled Then winClient.btnConnect.Enabled = True
                                    Else
                                        If winClient.btnConnect.Enabled Then winClient.btnConnect.Enabled = False
                                    End If
                                Else
                                    If winClient.btnConnect.Enabled Then winClient.btnConnect.Enabled = False
                                End If
                            Else
                                If winClient.btnConnect.Enabled Then winClient.btnConnect.Enabled = False
                            End If
                        Else
                            If winClient.btnConnect.Enabled Then winClient.btnConnect.Enabled = False
                        End If
                    Else
                        If winClient.btnConnect.Enabled Then winClient.btnConnect.Enabled = False
                    End If
                End If
            End If
            ' The form closes only after both the copy and the button refresh have finished
            ' without error.
            Me.Close()
        Catch ex As Exception
            ' On failure the form is still closed after the optional message. Any stored lists
            ' already cleared or rebuilt before the error keep whatever state they reached.
            If errMsgOn Then
                Dim captionLine As String = Decrypt("[TrUwykNxckaNOi=K^wVAdxNHmUmCxbE>UuTOF\faq\kRW[OU]h^vOG>dSAOParddO<nG\CgU_=yJb@b=F@N>]\[", String.Empty, String.Empty, Nothing)
                MessageBox.Show(captionLine & ex.Message)
            End If
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' All work is in SaveChangesAndCloseWindow, which catches its own exceptions, so this Catch
    ''' only sees what escapes that method.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            SaveChangesAndCloseWindow()
        Catch ex As Exception
            If errMsgOn Then
                Dim captionLine As String = Decrypt("gVcM<W^dzdg_L=@[QT_kW=F;elvZRHniSyj^_sXlR?\wPH[XUTs;`JvaTmwKZ?V[@Tq[]", String.Empty, String.Empty, Nothing)
                MessageBox.Show(captionLine & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the Cancel key handling: Left moves focus to Cancel when it is enabled, and Right
    ''' is consumed because OK has no neighbour on that side.
    ''' </summary>
    Private Sub btnOK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnOK.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    If btnCancel.Enabled Then btnCancel.Focus()
                Case Keys.Right
                    e.Handled = True
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' accessListBusy prevents re-entry while the list view is being rebuilt. It is cleared both on
    ''' normal completion and in the Catch, so one failure does not block every later click.
    ''' </summary>
    Private Sub btnRefuseNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefuseNew.Click
        Dim i, vectorLength As Integer
        Dim lvi As ListViewItem
        Dim tmpVector() As clsAccessList
        Dim entryModeClass As String
        Try
            If accessListBusy Then Exit Sub
            accessListBusy = True
            vectorLength = 0
            ' vectorLength is the old length and also the index of the new slot. ReDim Preserve to
            ' vectorLength grows the array by one, so 2 existing entries become 3 with the new one
            ' at index 2. The same step creates a one-element array when the list was Nothing.
            If accessPrefs.refuseList IsNot Nothing Then vectorLength = accessPrefs.refuseList.Length
            With accessPrefs
                tmpVector = .refuseList
                ReDim Preserve tmpVector(vectorLength)
                .refuseList = tmpVector
            End With
            ' The new entry starts with empty addresses and host name and entryOpt 0. Those empty
            ' fields are what the wide-open test in SaveChangesAndCloseWindow looks for.
            accessPrefs.refuseList(vectorLength) = New clsAccessList
            With accessPrefs.refuseList(vectorLength)
                .frIP = String.Empty
                .toIP = String.Empty
                .hostName = String.Empty
                .entryOpt = 0
            End With
            With lvwRefuseList
                .BeginUpdate()
                ' The whole list view is cleared and repopulated rather than having one row
                ' appended.
                .Items.Clear()
                .EndUpdate()
            End With
            If accessPrefs.refuseList IsNot Nothing Then
                For i = 0 To accessPrefs.refuseList.Length - 1
                    ' The new entry is added when the row count equals the old length, meaning
                    ' every earlier entry was already placed. Otherwise entry i is added if it is
                    ' not Nothing. With entries A, B and the new N: i=0 adds A, i=1 adds B, and at
                    ' i=2 the count is 2, so N is added. Skipped Nothing entries make later rows
                    ' stop lining up with array indexes.
                    If lvwRefuseList.Items.Count = vectorLength Then
                        With accessPrefs.refuseList(vectorLength)
                            lvi = New ListViewItem(.frIP)
                            lvi.SubItems.Add(.toIP)
                            lvi.SubItems.Add(.hostName)
                        End With
                        ' entryOpt is turned into the label for the fourth column; a value outside
                        ' the four EntryMode cases shows an empty label.
                        Select Case accessPrefs.refuseList(vectorLength).entryOpt
                            Case EntryMode.UseIPOnly
                                entryModeClass = "Use IP Only"
                            Case EntryMode.UseHostNameOnly
                                entryModeClass = "Use Host Name Only"
                            Case EntryMode.UseEitherIPOrHostName
                                entryModeClass = "Use Either IP Or Host Name"
                            Case EntryMode.UseBothIPAndhostName
                                entryModeClass = "Use Both IP And Host Name"
                            Case Else
                                entryModeClass = String.Empty
                        End Select
                        lvi.SubItems.Add(entryModeClass)
                        With lvwRefuseList
                            .BeginUpdate()
                            .Items.Add(lvi)
                            .EndUpdate()
                        End With
                    ElseIf accessPrefs.refuseList(i) IsNot Nothing Then
                        With accessPrefs.refuseList(i)
                            lvi = New ListViewItem(.frIP)
                            lvi.SubItems.Add(.toIP)
                            lvi.SubItems.Add(.hostName)
                        End With
                        ' The same entryOpt-to-label mapping is used for the existing entries.
                        Select Case accessPrefs.refuseList(i).entryOpt
                            Case EntryMode.UseIPOnly
                                entryModeClass = "Use IP Only"
                            Case EntryMode.UseHostNameOnly
                                entryModeClass = "Use Host Name Only"
                            Case EntryMode.UseEitherIPOrHostName
                                entryModeClass = "Use Either IP Or Host Name"
                            Case EntryMode.UseBothIPAndhostName
                                entryModeClass = "Use Both IP And Host Name"
                            Case Else
                                entryModeClass = String.Empty
                        End Select
                        lvi.SubItems.Add(entryModeClass)
                        With lvwRefuseList
                            .BeginUpdate()
                            .Items.Add(lvi)
                            .EndUpdate()
                        End With
                    End If
                Next
            Else
                With accessPrefs.refuseList(vectorLength)
                    lvi = New ListViewItem(.frIP)
                    lvi.SubItems.Add(.toIP)
                    lvi.SubItems.Add(.hostName)
                End With
                Select Case accessPrefs.refuseList(vectorLength).entryOpt
                    Case EntryMode.UseIPOnly
                        entryModeClass = "Use IP Only"
                    Case EntryMode.UseHostNameOnly
                        entryModeClass = "Use Host Name Only"
                    Case EntryMode.UseEitherIPOrHostName
                        entryModeClass = "Use Either IP Or Host Name"
                    Case EntryMode.UseBothIPAndhostName
                        entryModeClass = "Use Both IP And Host Name"
                    Case Else
                        entryModeClass = String.Empty
                End Select
                lvi.SubItems.Add(entryModeClass)
                With lvwRefuseList
                    .BeginUpdate()
                    .Items.Add(lvi)
                    .EndUpdate()
                End With
            End If
            ' The new entry is always added as the last row, so selecting the final row selects
            ' it. Focus then goes to the first from-address box so the user can start typing the
            ' range.
            lvwRefuseList.Items(lvwRefuseList.Items.Count - 1).Selected = True
            tbxRefuseFrIP1.Focus()
            accessListBusy = False
        Catch ex As Exception
            If errMsgOn Then
                ' The caption for the error message is a Decrypt result, and the exception message
                ' is appended to it.
                Dim captionLine As String = Decrypt("MebJ@DOwMPyATy;OnZrH[EJGGifL^QJHxCGSCp[IY;fJq[IVYC`fJPIJzyyeEoOX[^yR[pjBzzw]j[", String.Empty, String.Empty, Nothing)
                MessageBox.Show(captionLine & ex.Message)
            End If
            accessListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Left moves focus to btnRefuseClear and Right to btnRefuseDel, each only when that button is
    ''' enabled. The key is consumed in both cases so the default arrow handling does not also run.
    ''' </summary>
    Private Sub btnRefuseNew_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnRefuseNew.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    If btnRefuseClear.Enabled Then btnRefuseClear.Focus()
                Case Keys.Right
                    e.Handled = True
                    If btnRefuseDel.Enabled Then btnRefuseDel.Focus()
            End Select
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
