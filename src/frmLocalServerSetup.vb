' Runs a modal dialog that collects a server name, login pass, four IPv4 octets, a port and a
' numeric limit, and returns DialogResult.OK only after ValidServerEntry and then ValidIPAddress
' accept the entries. Each text box's KeyPress filters keystrokes. Its TextChanged normalises the
' value (strips leading zeros, clamps, replaces non-numeric text) and recomputes whether OK may be
' enabled. KeyDown and the length checks in TextChanged move focus along the chain name, pass, IP1
' to IP4, port, limit, OK. The shared serverListBusy flag keeps a handler's own Text or Focus
' changes from re-running another handler's OK check, and gettingIP makes the octet handlers stand
' aside while btnGetIP_Click writes a looked-up address. Whether Get IP stays enabled depends on
' how many addresses Dns.Resolve returns for hostName.
Imports System.Net
Imports System.Text

Friend Class frmLocalServerSetup
Inherits Form

    ''' <summary>
    ''' Strip of 15x6 LED frames: frame 0 is the idle image shown at load and after Get IP finishes,
    ''' and frames 1 to Count-1 are the ones tmrStatusLED_Tick cycles through.
    ''' </summary>
    Private imgLED As New ImageList
    ''' <summary>
    ''' Button skins of 52x20, used by index: 0 is set on MouseDown, 1 at load and on MouseLeave, 2
    ''' on MouseEnter (and on btnGetIP MouseUp).
    ''' </summary>
    Private btn52x20 As New ImageList
    ''' <summary>
    ''' True only while btnGetIP_Click is between its guard and its reset. It blocks a second click
    ''' from re-entering, and it makes the four octet TextChanged handlers return at once so each
    ''' octet written from the lookup is not clamped, re-focused or validated half way through.
    ''' </summary>
    Private gettingIP As Boolean
#Region " Windows Form Code "
    ''' <summary>
    ''' InitializeComponent creates the designer controls that every handler below touches, so it
    ''' has to run before Load or any event can fire.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'this call is required by the windows form designer.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Builds the form while it is hidden. It loads both image lists, skins the buttons, parks the
    ''' LED on its idle frame, fills every caption through Decrypt and decides from the prefilled
    ''' octets whether Get IP is enabled. Then it hides winFlash and shows the form. Errors reach a
    ''' message box only when errMsgOn is True. Finally hides winFlash on both the normal and the
    ''' error path.
    ''' </summary>
    Private Sub frmLocalServerSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim errMsg As String
        Dim errText As String
        Dim errDec As String
        Try
            ' Keeps the form from being drawn before its captions and skins are set. If an
            ' exception escapes before the form is made visible further down, Visible stays False.
            Me.Visible = False
            ' The ResourceManager is keyed on frmFlash, so both ImageStream resources named below
            ' come from that form's resource set, not from this form's.
            Dim rm As New Resources.ResourceManager(GetType(frmFlash))
            With imgLED
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(15, 6)
                .ImageStream = CType(rm.GetObject("imgLED.ImageStream"), ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With

            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(52, 20)
                .ImageStream = CType(rm.GetObject("btn52x20.ImageStream"), ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With

            ' Index 1 is the resting skin that MouseLeave also restores. btn52x20 must hold at
            ' least two images, or this line throws into the outer Catch and none of the captions
            ' below get set.
            btnOK.BackgroundImage = btn52x20.Images(1)
            btnCancel.BackgroundImage = btn52x20.Images(1)
            btnGetIP.BackgroundImage = btn52x20.Images(1)

            ' The LED timer stays off until btnGetIP_MouseDown starts it. btnGetIP_Click's Finally
            ' stops it again.
            tmrStatusLED.Enabled = False

            ' The Count guard leaves picStatusLED without an image when the list is empty, instead
            ' of throwing on index 0.
            If imgLED.Images.Count > 0 Then
                picStatusLED.Image = imgLED.Images(0)
            End If

            picStatusLED.Refresh()

            Dim tmp As String

            'Decrypt form text, static texts, button texts:
            tmp = "[GAYDNM]@TiZREMQyVMrKbaQ[V`>dk]HSy;hD__VG]E["
            ' Every caption is the direct result of Decrypt called with two empty strings. errText
            ' is passed along but never inspected, so nothing here reacts to a decryption problem.
            Me.Text = Decrypt(tmp, String.Empty, String.Empty, errText)
            tmp = "i>sbRFNEah?MU<LyQKQXmq@qJO`QwVgu]^uBwG@JuSUlo;X]a["
            labSim.Text = Decrypt(tmp, String.Empty, String.Empty, errText)
            ' The instruction text is ten decrypted pieces joined with CRLF. A line break follows
            ' each of the first nine pieces and none follows the last, so the rich text box does
            ' not end with an empty line.
            Dim sb As New StringBuilder
            With sb
                tmp = "GpwtL?L]oB^g_<@BTNCGw_knZIVM\gC>ApCxpMx\Ex;JlJmJLVOZcU>k;[XglnzEjJfcKsH" & _
                      "eJ;qvieqEFGE@w<j]V["
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
                .Append(vbCrLf)
                tmp = "_S=yxRGv>iFuoSc=TbOP;ONcyXlSLl=^OqotZxBHNbG>PvHiln?[]"
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
                .Append(vbCrLf)
                tmp = "qsCXM>;V?U<Ls`RaViiLNr`nzHaP?kCymPoZENQS[Lcj?OLLKivZ\hbeKKBNHO??v\DOLPTH" & _
                      "B\ULPGV^Fa]>mpDtFR_]A["
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
                .Append(vbCrLf)
                tmp = "g;<MTHT`IKZRY[QGLuTFTDOOa_fxlU\uTPywFQaeHvJIsHoLa_o]PaigDdXJbe@lFnu\Qn\q" & _
                      "\wWEVDc<M;;mHCF]\["
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
                .Append(vbCrLf)
                tmp = "w@[I`gv<?=^hwAp?[KeUunrkzjwi^ew[sQc[]"
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
                .Append(vbCrLf)
                tmp = ";n;@rZq__p=MKBqtOG?MeJoAQkWfwqY@g[srp<DjExQawzk@k^@axRZCxunwpq[sRKui;wuu`" & _
                      "pfwl_uAoZaoi]t["
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
                .Append(vbCrLf)
                tmp = "VeNwGY<Fmwinn>zT`@_\OguhlIXJkeIApB;IwzoSzIhsbk;bX@YV;rRy>Vz[O]J]X["
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
                .Append(vbCrLf)
                tmp = "jARAwqxsFBqWRrZ_hNluOcpzoGe^Vywa@S[wkEP]tGXHP[Im^dPElpGaoBOauukQoBDuN\KB" & _
                      "^AWXONY]w["
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
                .Append(vbCrLf)
                tmp = "K?x<MUV_@F^l`O]coYGD>k[zZDGW^RZoH@IbZzOiiV[gEp[rF@WwAKH^[PJT[eZK>bdGJny" & _
                      "Q<k]v^>[DLt@]u["
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
                .Append(vbCrLf)
                tmp = "BRsXEyTUgkfki?rWvlajNVQHLLO[E^bFjiHSZvtx;Cj@Eq[[t=D\DjMGmsmZeTu==]GG\pV" & _
                      "A`YLhX@[q=Ey]S["
                .Append(Decrypt(tmp, String.Empty, String.Empty, errText))
            End With
            rtbInstruction.Text = sb.ToString
            sb = Nothing

            tmp = "O^fOM@etZEpPC<sE\b`uR`BJVjlc<AG[]"
            labServerName.Text = Decrypt(tmp, String.Empty, String.Empty, errText)
            tmp = "bSx>takXSMwidFgOBRfPbLqodgkAnrKlJuc]x["
            labLoginPass.Text = Decrypt(tmp, String.Empty, String.Empty, errText)
            tmp = "G;G]CJMk]ZWi<kH`X@qBFvsVYCSuLTQ@O^gwhFu[]"
            labServerIP.Text = Decrypt(tmp, String.Empty, String.Empty, errText)
            tmp = "wt_hWvyns><tmn@>^QnwkeGs]?[]bqQ[]"
            labServerPort.Text = Decrypt(tmp, String.Empty, String.Empty, errText)
            tmp = "kuYOlev;n;ZfQeVjcb>Ft>qlr?jX=YxhqOsdd]x["
            labMaxLimit.Text = Decrypt(tmp, String.Empty, String.Empty, errText)
            tmp = "kYqVmQGSDAEcHD`FXGm[]"
            btnOK.Text = Decrypt(tmp, String.Empty, String.Empty, errText)
            tmp = "CII=i`TL>onS<==Zbk@wWgP]a["
            btnCancel.Text = Decrypt(tmp, String.Empty, String.Empty, errText)
            tmp = "`hq^c=ZnG]YsmFaYozA`>f]]c["
            btnGetIP.Text = Decrypt(tmp, String.Empty, String.Empty, errText)

            ' The octets are read from whatever text the boxes hold when Load runs. They decide
            ' the starting state of Get IP, which the TextChanged handlers recompute later on
            ' every edit.
            Dim ip1 As String
            Dim ip2 As String
            Dim ip3 As String
            Dim ip4 As String
            ' This inner Try lets a DNS or parse failure during the check be swallowed, so Load
            ' still goes on to hide winFlash and show the form.
            Try
                ip1 = tbxIP1.Text.Trim
                ip2 = tbxIP2.Text.Trim
                ip3 = tbxIP3.Text.Trim
                ip4 = tbxIP4.Text.Trim
                ' True is passed as the fifth argument here, in the TextChanged handlers and in
                ' btnOK_Click. btnGetIP_Click passes False when it only seeds the lookup.
                If ValidIPAddress(ip1, ip2, ip3, ip4, True, errText) = True Then
                    'Check if host has any other active IPs:
                    Dim sKnownOrIP As String = ip1 & "." & ip2 & "." & ip3 & "." & ip4
                    Dim check As IPAddress = IPAddress.Parse(sKnownOrIP)
                    Dim hostIPs As Integer = 0
                    ' With exactly one address for hostName, Get IP is disabled. With two or more
                    ' it is enabled. With none, or with an empty hostName, the button keeps the
                    ' state it already had. For example, an AddressList of 3 entries leaves Get IP
                    ' clickable.
                    If hostName.Length > 0 Then
                        hostIPs = Dns.Resolve(hostName).AddressList.Length
                    End If
                    If hostIPs = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf hostIPs > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    ' Incomplete or invalid octets always leave Get IP enabled, so the user can
                    ' fill the address from a lookup instead of typing it.
                    btnGetIP.Enabled = True
                End If
            Catch exc As Exception
            End Try
            ' winFlash is hidden before this form appears. The Finally block repeats the step, so
            ' it is also hidden when the outer Catch runs.
            If Not winFlash Is Nothing Then
                If winFlash.Visible Then
                    winFlash.Visible = False
                End If
            End If
            Me.Visible = True
            Me.Refresh()
        Catch exc As Exception
            ' When errMsgOn is False, a failure in Load is silent and the form keeps the Visible =
            ' False set at the top.
            If errMsgOn = True Then
                errMsg = Decrypt(";hLVwCD`Uepp[aSn=qPYZr`<>?EVNTrtfT?SH]RLIi]emQKyZSyTeXvcLSH@taitA]W[", String.Empty, String.Empty, errDec)
                MessageBox.Show(errMsg & exc.Message)
            End If
        Finally
            If Not winFlash Is Nothing Then
                If winFlash.Visible Then
                    winFlash.Visible = False
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs each time the form becomes active, not only the first time. It checks only that the six
    ''' required boxes are non-empty, not their ranges. So a full but out-of-range entry enables OK
    ''' here until the next TextChanged recomputes it; focus goes to OK when it is enabled and to
    ''' the name box otherwise.
    ''' </summary>
    Private Sub frmLocalServerSetup_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            If tbxServerName.TextLength = 0 OrElse _
               tbxServerPort.TextLength = 0 OrElse _
               tbxIP1.TextLength = 0 OrElse _
               tbxIP2.TextLength = 0 OrElse _
               tbxIP3.TextLength = 0 OrElse _
               tbxIP4.TextLength = 0 Then
                btnOK.Enabled = False
                tbxServerName.Focus()
            Else
                btnOK.Enabled = True
                btnOK.Focus()
            End If
        Catch exc As Exception
        End Try
    End Sub

    Private Sub frmLocalServerSetup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
        Catch exc As Exception
            If errMsgOn = True Then
                Dim errDec As String
                Dim errMsg As String = Decrypt(";HPPOR=GrZO<nTqBxp_Oe]ms<QckhgtsdIqq^VqwqbBG=MEH^KEl>tb^nBmPhwL]ZWzv^]y[", String.Empty, String.Empty, errDec)
                MessageBox.Show(errMsg & exc.Message)
            End If
        End Try
    End Sub

#Region " Server Name, Login Pass and IP Address Set Up "
    ''' <summary>
    ''' Recomputes OK's enabled state from all six required fields whenever the name changes, and
    ''' moves to the pass box once the name reaches 100 characters.
    ''' </summary>
    Private Sub tbxServerName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxServerName.TextChanged
        'PREEMPTIVE: Max name and login are 100 characters.
        '            Server port number is range 1024 - 65535
        '            IP addresses are in range 0 - 255.

        Dim sName As String = tbxServerName.Text.Trim
        Dim sPort As String = tbxServerPort.Text.Trim
        Dim sIP1 As String = tbxIP1.Text.Trim
        Dim sIP2 As String = tbxIP2.Text.Trim
        Dim sIP3 As String = tbxIP3.Text.Trim
        Dim sIP4 As String = tbxIP4.Text.Trim

        Dim bOK As Boolean
        Try
            ' When another handler already holds serverListBusy (for example, it is mid-way
            ' through setting Text or Focus), this returns without touching OK. The flag is
            ' cleared on the normal path and in Catch, so an exception cannot leave it stuck True.
            If serverListBusy Then Exit Sub
            serverListBusy = True
            bOK = True
            If sName.Length = 0 _
            OrElse sPort.Length = 0 _
            OrElse sIP1.Length = 0 _
            OrElse sIP2.Length = 0 _
            OrElse sIP3.Length = 0 _
            OrElse sIP4.Length = 0 Then
                bOK = False
            ElseIf IsNumeric(sIP1) AndAlso _
                   IsNumeric(sIP2) AndAlso _
                   IsNumeric(sIP3) AndAlso _
                   IsNumeric(sIP4) AndAlso _
                   IsNumeric(sPort) Then
                ' CType on a numeric string outside the Integer range throws OverflowException.
                ' Catch swallows it, so OK keeps its previous state.
                Dim first As Integer = CType(sIP1, Integer)
                Dim second As Integer = CType(sIP2, Integer)
                Dim third As Integer = CType(sIP3, Integer)
                Dim last As Integer = CType(sIP4, Integer)
                Dim serverPortNumber As Integer = CType(sPort, Integer)
                If first < 0 OrElse first > 255 _
                OrElse second < 0 OrElse second > 255 _
                OrElse third < 0 OrElse third > 255 _
                OrElse last < 0 OrElse last > 255 _
                OrElse serverPortNumber < 1024 OrElse serverPortNumber > 65535 Then
                    bOK = False
                ElseIf first = 0 OrElse last = 0 _
                OrElse serverPortNumber = extraPort Then
                    bOK = False
                End If
            Else
                bOK = False
            End If

            If bOK = True Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If

            ' Auto-advances only when the trimmed name is exactly 100 characters long. The pass
            ' box text is selected so that typing replaces it.
            If sName.Length = 100 Then
                With tbxLoginPass
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        If .Visible AndAlso .Enabled Then
                            .Focus()
                        End If
                    End If
                End With
            End If

            serverListBusy = False

        Catch exc As Exception
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Navigation for the name box. Enter and Tab jump to the pass box with its text selected. Left
    ''' at caret 0 goes back to Cancel, and Right at the end of the text goes to the pass box with
    ''' the caret at its start. Setting e.Handled stops the text box from also acting on the key,
    ''' which lets the arrows walk across the fields as if they were one line.
    ''' </summary>
    Private Sub tbxServerName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxServerName.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxLoginPass
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                Case Keys.Left
                    If tbxServerName.SelectionStart = 0 Then
                        e.Handled = True
                        If btnCancel.Visible AndAlso btnCancel.Enabled Then
                            btnCancel.Focus()
                        End If
                        Exit Sub
                    End If
                Case Keys.Right
                    If tbxServerName.SelectionStart = tbxServerName.TextLength Then
                        e.Handled = True
                        With tbxLoginPass
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
            End Select
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any keystroke in the name clears the error text that a failed OK click left in
    ''' labServerSetupError.
    ''' </summary>
    Private Sub tbxServerName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxServerName.KeyPress
        Try
            If labServerSetupError.Text.Length > 0 Then
                labServerSetupError.Text = String.Empty
            End If
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The pass box is not part of the OK rule, so this only advances to the first octet (text
    ''' selected) once the pass reaches 100 characters. The busy flag keeps the Focus call from
    ''' feeding into another handler's check.
    ''' </summary>
    Private Sub tbxLoginPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxLoginPass.TextChanged
        Try
            If serverListBusy Then Exit Sub
            serverListBusy = True
            If tbxLoginPass.TextLength = 100 Then
                With tbxIP1
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        If .Visible AndAlso .Enabled Then
                            .Focus()
                        End If
                    End If
                End With
            End If
            serverListBusy = False
        Catch exc As Exception
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Enter and Tab select and focus the first octet. Left at caret 0 returns to the name box with
    ''' the caret at its end, and Right at the end goes to the first octet with the caret at its
    ''' start.
    ''' </summary>
    Private Sub tbxLoginPass_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxLoginPass.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxIP1
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                Case Keys.Left
                    If tbxLoginPass.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxServerName
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                Case Keys.Right
                    If tbxLoginPass.SelectionStart = tbxLoginPass.TextLength Then
                        e.Handled = True
                        With tbxIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
            End Select
        Catch exc As Exception
        End Try
    End Sub

    Private Sub tbxLoginPass_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxLoginPass.KeyPress
        Try
        Catch exc As Exception
        End Try
    End Sub

    'IP ADDRESS MASK ACTION
    Private Sub tbxIP1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxIP1.TextChanged
        'PREEMPTIVE: Ensure value is numeric between 0 and 255.  If outside
        '            range, automatically set value to 0 or 255.  Automatically
        '            tab to next IP textbox if 3rd digit is entered.
        Try
            ' Returns at once while btnGetIP_Click is writing octets. Otherwise the steps run in
            ' this order: normalise the octet, update Get IP from DNS, then (only when the busy
            ' flag is free) recompute OK and auto-advance. Writing .Text during normalisation
            ' raises TextChanged again synchronously. Because serverListBusy is not yet held at
            ' that point, the nested call runs the whole sequence on the corrected text before
            ' this call resumes.
            If gettingIP Then Exit Sub
            Dim errorText As String
            Dim sName As String = tbxServerName.Text.Trim
            Dim sPort As String = tbxServerPort.Text.Trim
            Dim sIP1 As String = tbxIP1.Text.Trim
            Dim sIP2 As String = tbxIP2.Text.Trim
            Dim sIP3 As String = tbxIP3.Text.Trim
            Dim sIP4 As String = tbxIP4.Text.Trim
            If IsNumeric(sIP1) = True Then
                Dim val As Integer
                If CType(sIP1, Integer) > 0 Then
                    val = CType(sIP1, Integer)
                    ' Handles a positive value with a leading zero or above 255. For example,
                    ' "007" becomes "7" and "300" becomes "255". The caret is put at the end so
                    ' typing continues after the rewritten text.
                    If sIP1.Substring(0, 1) = "0" _
                    OrElse val < 0 _
                    OrElse val > 255 Then
                        'Value begins with 0 even though number quantifiably greater
                        '... or number is < 0 or > 255
                        If val < 0 Then val = 0
                        If val > 255 Then val = 255
                        sIP1 = val.ToString
                        With tbxIP1
                            .Text = sIP1
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else ' Value is zero
                    ' Handles a zero value. A single "0" is kept, while "00" or "000" collapses to
                    ' "0". A lone "0" needs no rewrite, so it does not raise TextChanged again.
                    If sIP1.Length > 1 Then
                        val = CType(sIP1, Integer)
                        sIP1 = val.ToString
                        tbxIP1.Text = sIP1
                    End If
                End If
            ElseIf sIP1.Length > 0 Then
                'Value is not numeric
                sIP1 = "0"
                ' Handles non-numeric text, which can only arrive by paste because KeyPress
                ' rejects non-digits. The text is replaced with "0".
                tbxIP1.Text = sIP1
            End If
            ' Repeats Load's Get IP rule on every edit. Any DNS or validation failure is
            ' swallowed, so the OK check below still runs.
            Try
                If ValidIPAddress(sIP1, sIP2, sIP3, sIP4, True, errorText) = True Then
                    Dim myHostInstances As Integer = 0
                    'Check if host has any other active IPs:
                    If hostName.Length > 0 Then
                        myHostInstances = Dns.Resolve(hostName).AddressList.Length
                    End If
                    If myHostInstances = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf myHostInstances > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    btnGetIP.Enabled = True
                End If
            Catch exc As Exception
            End Try
            ' The normalisation and the Get IP update above run even when another handler holds
            ' the flag. Only the OK recomputation and the auto-advance are skipped, which is why
            ' LostFocus can set "0" without moving focus.
            If serverListBusy Then Exit Sub
            serverListBusy = True
            Dim ok As Boolean = True
            If sName.Length = 0 _
            OrElse sPort.Length = 0 _
            OrElse sIP1.Length = 0 _
            OrElse sIP2.Length = 0 _
            OrElse sIP3.Length = 0 _
            OrElse sIP4.Length = 0 Then
                ok = False
            ElseIf IsNumeric(sIP1) AndAlso _
                   IsNumeric(sIP2) AndAlso _
                   IsNumeric(sIP3) AndAlso _
                   IsNumeric(sIP4) AndAlso _
                   IsNumeric(sPort) Then
                Dim first As Integer = CType(sIP1, Integer)
                Dim second As Integer = CType(sIP2, Integer)
                Dim third As Integer = CType(sIP3, Integer)
                Dim last As Integer = CType(sIP4, Integer)
                Dim serverPortNumber As Integer = CType(sPort, Integer)
                If first < 0 OrElse first > 255 _
                OrElse second < 0 OrElse second > 255 _
                OrElse third < 0 OrElse third > 255 _
                OrElse last < 0 OrElse last > 255 _
                OrElse serverPortNumber < 1024 OrElse serverPortNumber > 65535 Then
                    ok = False
                ElseIf first = 0 OrElse last = 0 _
                OrElse serverPortNumber = extraPort Then
                    ok = False
                End If
            Else
                ok = False
            End If
            If ok = True Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
            ' A three-digit first octet moves to IP2 with its text selected. Unlike IP2 and IP3, a
            ' lone "0" here does not auto-advance.
            If sIP1.Length = 3 Then
                With tbxIP2
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If
            serverListBusy = False
        Catch exc As Exception
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Tab, Space, the main-keyboard period and the keypad decimal all jump to IP2, so a
    ''' dotted address can be typed straight through. The arrow keys follow the same caret-edge rule
    ''' as the other boxes.
    ''' </summary>
    Private Sub tbxIP1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxIP1.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxIP2
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                Case Keys.Left
                    If tbxIP1.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxLoginPass
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                Case Keys.Right
                    If tbxIP1.SelectionStart = tbxIP1.TextLength Then
                        e.Handled = True
                        With tbxIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
            End Select
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only digits and control characters such as Backspace get through. Typing '0' into a
    ''' non-empty box is refused in two cases. The first is when the value is positive, not all text
    ''' is selected and the caret is at 0: for example, "5" with the caret before it would become
    ''' "05". The second is when the value is already 0, so "0" cannot become "00". With all of a
    ''' positive value selected, the '0' replaces it.
    ''' </summary>
    Private Sub tbxIP1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIP1.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) = False AndAlso _
               Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
                Exit Sub
            ElseIf labServerSetupError.Text.Length > 0 Then
                labServerSetupError.Text = String.Empty
            End If

            'Don't allow zero in IP chunk if preceded by a zero or number > 255
            With tbxIP1
                If .TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") Then
                    If CType(.Text, Integer) > 0 Then
                        If .SelectionLength < .TextLength Then
                            If .SelectionStart = 0 Then
                                e.Handled = True
                                Exit Sub
                            End If
                        End If
                    Else
                        e.Handled = True
                        Exit Sub
                    End If
                End If
            End With

        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty first octet becomes "0" when the box loses focus. The busy flag makes the resulting
    ''' TextChanged skip the OK check and the auto-advance, so focus is not pulled away from where
    ''' the user went.
    ''' </summary>
    Private Sub tbxIP1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP1.LostFocus
        If tbxIP1.TextLength = 0 Then
            serverListBusy = True
            tbxIP1.Text = "0"
            serverListBusy = False
        End If
    End Sub

    'IP ADDRESS MASK 2
    Private Sub tbxIP2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxIP2.TextChanged
        'PREEMPTIVE: Ensure value is numeric between 0 and 255.  automatically
        '            set value to 0 or 255 if outside valiid range.
        '            Automatically tab to next IP ADDRESS MASK if 3rd digit entered.
        Try
            ' Same steps as the first octet's handler, applied to IP2. The difference is in the
            ' final step, which also advances when the octet is exactly "0".
            If gettingIP Then Exit Sub
            Dim errorText As String
            Dim sName As String = tbxServerName.Text.Trim
            Dim sPort As String = tbxServerPort.Text.Trim
            Dim sIP1 As String = tbxIP1.Text.Trim
            Dim sIP2 As String = tbxIP2.Text.Trim
            Dim sIP3 As String = tbxIP3.Text.Trim
            Dim sIP4 As String = tbxIP4.Text.Trim
            If IsNumeric(sIP2) = True Then
                Dim val As Integer
                If CType(sIP2, Integer) > 0 Then
                    val = CType(sIP2, Integer)
                    If sIP2.Substring(0, 1) = "0" _
                    OrElse val < 0 _
                    OrElse val > 255 Then
                        'Value begins with 0 even though number quantifiably greater
                        '... or number is < 0 or > 255
                        If val < 0 Then val = 0
                        If val > 255 Then val = 255
                        sIP2 = val.ToString
                        With tbxIP2
                            .Text = sIP2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else ' Value is zero
                    If sIP2.Length > 1 Then
                        val = CType(sIP2, Integer)
                        sIP2 = val.ToString
                        tbxIP2.Text = sIP2
                    End If
                End If
            ElseIf sIP2.Length > 0 Then
                'Value is not numeric
                sIP2 = "0"
                tbxIP2.Text = sIP2
            End If
            Try
                If ValidIPAddress(sIP1, sIP2, sIP3, sIP4, True, errorText) = True Then
                    Dim myHostInstances As Integer = 0
                    'Check if host has any other active IPs:
                    If hostName.Length > 0 Then
                        myHostInstances = Dns.Resolve(hostName).AddressList.Length
                    End If
                    If myHostInstances = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf myHostInstances > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    btnGetIP.Enabled = True
                End If
            Catch exc As Exception
            End Try
            If serverListBusy Then Exit Sub
            serverListBusy = True
            Dim ok As Boolean = True
            If sName.Length = 0 _
            OrElse sPort.Length = 0 _
            OrElse sIP1.Length = 0 _
            OrElse sIP2.Length = 0 _
            OrElse sIP3.Length = 0 _
            OrElse sIP4.Length = 0 Then
                ok = False
            ElseIf IsNumeric(sIP1) AndAlso _
                   IsNumeric(sIP2) AndAlso _
                   IsNumeric(sIP3) AndAlso _
                   IsNumeric(sIP4) AndAlso _
                   IsNumeric(sPort) Then
                Dim first As Integer = CType(sIP1, Integer)
                Dim second As Integer = CType(sIP2, Integer)
                Dim third As Integer = CType(sIP3, Integer)
                Dim last As Integer = CType(sIP4, Integer)
                Dim serverPortNumber As Integer = CType(sPort, Integer)
                If first < 0 OrElse first > 255 _
                OrElse second < 0 OrElse second > 255 _
                OrElse third < 0 OrElse third > 255 _
                OrElse last < 0 OrElse last > 255 _
                OrElse serverPortNumber < 1024 OrElse serverPortNumber > 65535 Then
                    ok = False
                ElseIf first = 0 OrElse last = 0 _
                OrElse serverPortNumber = extraPort Then
                    ok = False
                End If
            Else
                ok = False
            End If
            If ok = True Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
            ' Advances to IP3 on three digits or on a lone "0". For example, typing 192 then 0
            ' lands in IP3 without a separator key. LostFocus writes "0" under the busy flag, so
            ' that write never triggers this jump.
            If sIP2.Length = 3 OrElse String.Equals(sIP2, "0") Then
                With tbxIP3
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If
            serverListBusy = False
        Catch exc As Exception
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Tab, Space and either period key move to IP3. Left at caret 0 returns to IP1 with the
    ''' caret at its end.
    ''' </summary>
    Private Sub tbxIP2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxIP2.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxIP3
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                Case Keys.Left
                    If tbxIP2.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                Case Keys.Right
                    If tbxIP2.SelectionStart = tbxIP2.TextLength Then
                        e.Handled = True
                        With tbxIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
            End Select
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same digit filter as IP1, plus Backspace handling. When IP2 is empty or all its text is
    ''' selected, Backspace moves focus back to IP1 with the caret at its end.
    ''' </summary>
    Private Sub tbxIP2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIP2.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) = False AndAlso _
               Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
                Exit Sub
            ElseIf labServerSetupError.Text.Length > 0 Then
                labServerSetupError.Text = String.Empty
            End If

            'Allow backspace if default zero value present or if
            '... all text is selected.
            If Asc(e.KeyChar) = Keys.Back Then
                With tbxIP2
                    If .TextLength = 0 OrElse _
                       .SelectionLength = .TextLength Then
                        With tbxIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                End With
            End If

            'Don"t allow zero in IP chunk if preceded by a zero or number > 255
            With tbxIP2
                ' Zero rule for IP2. With a positive value and all text selected, the '0' is
                ' allowed through and focus is sent on to IP3. With the value already 0, the extra
                ' '0' is refused and focus still moves to IP3. For example, pressing 0 twice in an
                ' empty IP2 leaves "0" there and the caret in IP3.
                If .TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") Then
                    If CType(.Text, Integer) > 0 Then
                        If .SelectionLength < .TextLength Then
                            If .SelectionStart = 0 Then
                                e.Handled = True
                                Exit Sub
                            End If
                        Else
                            With tbxIP3
                                If .Visible AndAlso .Enabled Then
                                    .SelectionStart = 0
                                    .SelectionLength = .TextLength
                                    .Focus()
                                End If
                            End With
                        End If
                    Else
                        e.Handled = True
                        With tbxIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                End If
            End With

        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty IP2 becomes "0" on leaving. The busy flag stops the lone-"0" auto-advance that
    ''' would otherwise throw focus into IP3.
    ''' </summary>
    Private Sub tbxIP2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP2.LostFocus
        If tbxIP2.TextLength = 0 Then
            serverListBusy = True
            tbxIP2.Text = "0"
            serverListBusy = False
        End If
    End Sub

    'IP ADDRESS MASK 3
    Private Sub tbxIP3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxIP3.TextChanged
        'PREEMPTIVE: Ensure value is numeric between 0 and 255.  automatically set 
        '            value to 0 or 255 if outside valiid range.  Automatically tab
        '            to next IP ADDRESS MASK if 3rd digit entered.
        Try
            ' Same steps as IP2, for the third octet. Three digits or a lone "0" move focus on to
            ' IP4.
            If gettingIP Then Exit Sub
            Dim errorText As String
            Dim sName As String = tbxServerName.Text.Trim
            Dim sPort As String = tbxServerPort.Text.Trim
            Dim sIP1 As String = tbxIP1.Text.Trim
            Dim sIP2 As String = tbxIP2.Text.Trim
            Dim sIP3 As String = tbxIP3.Text.Trim
            Dim sIP4 As String = tbxIP4.Text.Trim
            If IsNumeric(sIP3) = True Then
                Dim val As Integer
                If CType(sIP3, Integer) > 0 Then
                    val = CType(sIP3, Integer)
                    If sIP3.Substring(0, 1) = "0" _
                    OrElse val < 0 _
                    OrElse val > 255 Then
                        'Value begins with 0 even though number quantifiably greater
                        '... or number is < 0 or > 255
                        If val < 0 Then val = 0
                        If val > 255 Then val = 255
                        sIP3 = val.ToString
                        With tbxIP3
                            .Text = sIP3
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else ' Value is zero
                    If sIP3.Length > 1 Then
                        val = CType(sIP3, Integer)
                        sIP3 = val.ToString
                        tbxIP3.Text = sIP3
                    End If
                End If
            ElseIf sIP3.Length > 0 Then
                'Value is not numeric
                sIP3 = "0"
                tbxIP3.Text = sIP3
            End If
            Try
                If ValidIPAddress(sIP1, sIP2, sIP3, sIP4, True, errorText) = True Then
                    Dim myHostInstances As Integer = 0
                    'Check if host has any other active IPs:
                    If hostName.Length > 0 Then
                        myHostInstances = Dns.Resolve(hostName).AddressList.Length
                    End If
                    If myHostInstances = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf myHostInstances > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    btnGetIP.Enabled = True
                End If
            Catch exc As Exception
            End Try
            If serverListBusy Then Exit Sub
            serverListBusy = True
            Dim ok As Boolean = True
            If sName.Length = 0 _
            OrElse sPort.Length = 0 _
            OrElse sIP1.Length = 0 _
            OrElse sIP2.Length = 0 _
            OrElse sIP3.Length = 0 _
            OrElse sIP4.Length = 0 Then
                ok = False
            ElseIf IsNumeric(sIP1) AndAlso _
                   IsNumeric(sIP2) AndAlso _
                   IsNumeric(sIP3) AndAlso _
                   IsNumeric(sIP4) AndAlso _
                   IsNumeric(sPort) Then
                Dim first As Integer = CType(sIP1, Integer)
                Dim second As Integer = CType(sIP2, Integer)
                Dim third As Integer = CType(sIP3, Integer)
                Dim last As Integer = CType(sIP4, Integer)
                Dim serverPortNumber As Integer = CType(sPort, Integer)
                If first < 0 OrElse first > 255 _
                OrElse second < 0 OrElse second > 255 _
                OrElse third < 0 OrElse third > 255 _
                OrElse last < 0 OrElse last > 255 _
                OrElse serverPortNumber < 1024 OrElse serverPortNumber > 65535 Then
                    ok = False
                ElseIf first = 0 OrElse last = 0 _
                OrElse serverPortNumber = extraPort Then
                    ok = False
                End If
            Else
                ok = False
            End If
            If ok = True Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
            If sIP3.Length = 3 OrElse String.Equals(sIP3, "0") Then
                With tbxIP4
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If
            serverListBusy = False
        Catch exc As Exception
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Tab, Space and either period key move to IP4. Left at caret 0 returns to IP2 with the
    ''' caret at its end.
    ''' </summary>
    Private Sub tbxIP3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxIP3.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxIP4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                Case Keys.Left
                    If tbxIP3.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                Case Keys.Right
                    If tbxIP3.SelectionStart = tbxIP3.TextLength Then
                        e.Handled = True
                        With tbxIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
            End Select
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Backspace in an empty or fully selected IP3 returns to IP2. The zero rule mirrors IP2's but
    ''' sends focus on to IP4.
    ''' </summary>
    Private Sub tbxIP3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIP3.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) = False AndAlso _
               Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
                Exit Sub
            ElseIf labServerSetupError.Text.Length > 0 Then
                labServerSetupError.Text = String.Empty
            End If

            'Allow backspace if default zero value present or if
            '... all text is selected.
            If Asc(e.KeyChar) = Keys.Back Then
                With tbxIP3
                    If .TextLength = 0 OrElse _
                       .SelectionLength = .TextLength Then
                        With tbxIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                End With
            End If

            'Don"t allow zero in IP chunk if preceded by a zero or number > 255
            With tbxIP3
                If .TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") Then
                    If CType(.Text, Integer) > 0 Then
                        If .SelectionLength < .TextLength Then
                            If .SelectionStart = 0 Then
                                e.Handled = True
                                Exit Sub
                            End If
                        Else
                            With tbxIP4
                                If .Visible AndAlso .Enabled Then
                                    .SelectionStart = 0
                                    .SelectionLength = .TextLength
                                    .Focus()
                                End If
                            End With
                        End If
                    Else
                        e.Handled = True
                        With tbxIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionStart = 0
                                .SelectionLength = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                End If
            End With

        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty IP3 becomes "0" on leaving. The busy flag keeps its TextChanged from advancing
    ''' focus into IP4.
    ''' </summary>
    Private Sub tbxIP3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP3.LostFocus
        If tbxIP3.TextLength = 0 Then
            serverListBusy = True
            tbxIP3.Text = "0"
            serverListBusy = False
        End If
    End Sub

    'IP ADDRESS MASK 4
    Private Sub tbxIP4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxIP4.TextChanged
        'PREEMPTIVE: Ensure value is numeric between 0 and 255.  automatically set 
        '            value to 0 or 255 if outside valiid range.  Automatically tab
        '            to next IP ADDRESS MASK if 3rd digit entered.
        Try
            ' Same steps as the first octet, for IP4. Only a three-digit value advances, and focus
            ' moves on to the port box rather than to another octet.
            If gettingIP Then Exit Sub
            Dim errorText As String
            Dim sName As String = tbxServerName.Text.Trim
            Dim sPort As String = tbxServerPort.Text.Trim
            Dim sIP1 As String = tbxIP1.Text.Trim
            Dim sIP2 As String = tbxIP2.Text.Trim
            Dim sIP3 As String = tbxIP3.Text.Trim
            Dim sIP4 As String = tbxIP4.Text.Trim
            If IsNumeric(sIP4) = True Then
                Dim val As Integer
                If CType(sIP4, Integer) > 0 Then
                    val = CType(sIP4, Integer)
                    If sIP4.Substring(0, 1) = "0" _
                    OrElse val < 0 _
                    OrElse val > 255 Then
                        'Value begins with 0 even though number quantifiably greater
                        '... or number is < 0 or > 255
                        If val < 0 Then val = 0
                        If val > 255 Then val = 255
                        sIP4 = val.ToString
                        With tbxIP4
                            .Text = sIP4
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else ' Value is zero
                    If sIP4.Length > 1 Then
                        val = CType(sIP4, Integer)
                        sIP4 = val.ToString
                        tbxIP4.Text = sIP4
                    End If
                End If
            ElseIf sIP4.Length > 0 Then
                'Value is not numeric
                sIP4 = "0"
                tbxIP4.Text = sIP4
            End If
            Try
                If ValidIPAddress(sIP1, sIP2, sIP3, sIP4, True, errorText) = True Then
                    Dim myHostInstances As Integer = 0
                    'Check if host has any other active IPs:
                    If hostName.Length > 0 Then
                        myHostInstances = Dns.Resolve(hostName).AddressList.Length
                    End If
                    If myHostInstances = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf myHostInstances > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    btnGetIP.Enabled = True
                End If
            Catch exc As Exception
            End Try
            If serverListBusy Then Exit Sub
            serverListBusy = True
            Dim ok As Boolean = True
            If sName.Length = 0 _
            OrElse sPort.Length = 0 _
            OrElse sIP1.Length = 0 _
            OrElse sIP2.Length = 0 _
            OrElse sIP3.Length = 0 _
            OrElse sIP4.Length = 0 Then
                ok = False
            ElseIf IsNumeric(sIP1) AndAlso _
                   IsNumeric(sIP2) AndAlso _
                   IsNumeric(sIP3) AndAlso _
                   IsNumeric(sIP4) AndAlso _
                   IsNumeric(sPort) Then
                Dim first As Integer = CType(sIP1, Integer)
                Dim second As Integer = CType(sIP2, Integer)
                Dim third As Integer = CType(sIP3, Integer)
                Dim last As Integer = CType(sIP4, Integer)
                Dim serverPortNumber As Integer = CType(sPort, Integer)
                If first < 0 OrElse first > 255 _
                OrElse second < 0 OrElse second > 255 _
                OrElse third < 0 OrElse third > 255 _
                OrElse last < 0 OrElse last > 255 _
                OrElse serverPortNumber < 1024 OrElse serverPortNumber > 65535 Then
                    ok = False
                ElseIf first = 0 OrElse last = 0 _
                OrElse serverPortNumber = extraPort Then
                    ok = False
                End If
            Else
                ok = False
            End If
            If ok = True Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
            If sIP4.Length = 3 Then
                With tbxServerPort
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If
            serverListBusy = False
        Catch exc As Exception
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Tab, Space and either period key move to the port box with its text selected. Left at
    ''' caret 0 returns to IP3.
    ''' </summary>
    Private Sub tbxIP4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxIP4.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With tbxServerPort
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                    Exit Sub
                Case Keys.Left
                    If tbxIP4.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                Case Keys.Right
                    If tbxIP4.SelectionStart = tbxIP4.TextLength Then
                        e.Handled = True
                        With tbxServerPort
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
            End Select
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Backspace in an empty or fully selected IP4 returns to IP3. The zero rule is the same as
    ''' IP1's and never moves focus.
    ''' </summary>
    Private Sub tbxIP4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIP4.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) = False AndAlso _
               Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
                Exit Sub
            ElseIf labServerSetupError.Text.Length > 0 Then
                labServerSetupError.Text = String.Empty
            End If

            'Allow backspace if default zero value present or if
            '... all text is selected.
            If Asc(e.KeyChar) = Keys.Back Then
                With tbxIP4
                    If .TextLength = 0 OrElse _
                       .SelectionLength = .TextLength Then
                        With tbxIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                End With
            End If

            'Don't allow zero in IP chunk if preceded by a zero or number > 255
            With tbxIP4
                If .TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") Then
                    If CType(.Text, Integer) > 0 Then
                        If .SelectionLength < .TextLength _
                        AndAlso .SelectionStart = 0 Then
                            e.Handled = True
                        End If
                    Else
                        e.Handled = True
                        Exit Sub
                    End If
                End If
            End With

        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty IP4 becomes "0" on leaving. The busy flag keeps its TextChanged from advancing to
    ''' the port box.
    ''' </summary>
    Private Sub tbxIP4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP4.LostFocus
        If tbxIP4.TextLength = 0 Then
            serverListBusy = True
            tbxIP4.Text = "0"
            serverListBusy = False
        End If
    End Sub

    ''' <summary>
    ''' Unlike the octet handlers, this does not look at gettingIP or DNS. Normalisation only
    ''' enforces the upper bound: "70000" becomes "65535", "08080" becomes "8080" and pasted text
    ''' becomes "1024". A value such as "80" is left as typed, and the range check below keeps OK
    ''' disabled for it.
    ''' </summary>
    Private Sub tbxServerPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxServerPort.TextChanged
        'PREEMPTIVE: Port values may range from > 1023 to < 65536
        '            Ensure value is numeric and change invalid values
        '            to closest valid value.
        Try
            Dim sName As String = tbxServerName.Text.Trim
            Dim sPort As String = tbxServerPort.Text.Trim
            Dim sIP1 As String = tbxIP1.Text.Trim
            Dim sIP2 As String = tbxIP2.Text.Trim
            Dim sIP3 As String = tbxIP3.Text.Trim
            Dim sIP4 As String = tbxIP4.Text.Trim
            If IsNumeric(sPort) = True Then
                Dim val As Integer
                If CType(sPort, Integer) > 0 Then
                    val = CType(sPort, Integer)
                    If sPort.Substring(0, 1) = "0" _
                    OrElse val < 0 _
                    OrElse val > 65535 Then
                        'Value begins with 0 even though number quantifiably greater
                        '... or number is < 0 or > 65535
                        If val < 0 Then val = 1024
                        If val > 65535 Then val = 65535
                        sPort = val.ToString
                        With tbxServerPort
                            .Text = sPort
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else ' Value is zero
                    ' A zero port ("0" or "00000") is collapsed to "0", not raised to 1024, so OK
                    ' stays disabled until a real port is typed.
                    If sPort.Length > 1 Then
                        val = CType(sPort, Integer)
                        sPort = val.ToString
                        tbxServerPort.Text = sPort
                    End If
                End If
            ElseIf sPort.Length > 0 Then
                'Value is not numeric
                sPort = "1024"
                tbxServerPort.Text = sPort
            End If
            If serverListBusy Then Exit Sub
            serverListBusy = True
            Dim ok As Boolean = True
            If sName.Length = 0 _
            OrElse sPort.Length = 0 _
            OrElse sIP1.Length = 0 _
            OrElse sIP2.Length = 0 _
            OrElse sIP3.Length = 0 _
            OrElse sIP4.Length = 0 Then
                ok = False
            ElseIf IsNumeric(sIP1) AndAlso _
                   IsNumeric(sIP2) AndAlso _
                   IsNumeric(sIP3) AndAlso _
                   IsNumeric(sIP4) AndAlso _
                   IsNumeric(sPort) Then
                Dim first As Integer = CType(sIP1, Integer)
                Dim second As Integer = CType(sIP2, Integer)
                Dim third As Integer = CType(sIP3, Integer)
                Dim last As Integer = CType(sIP4, Integer)
                Dim serverPortNumber As Integer = CType(sPort, Integer)
                If first < 0 OrElse first > 255 _
                OrElse second < 0 OrElse second > 255 _
                OrElse third < 0 OrElse third > 255 _
                OrElse last < 0 OrElse last > 255 _
                OrElse serverPortNumber < 1024 OrElse serverPortNumber > 65535 Then
                    ok = False
                ElseIf first = 0 OrElse last = 0 _
                OrElse serverPortNumber = extraPort Then
                    ok = False
                End If
            Else
                ok = False
            End If
            If ok = True Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
            ' Five characters means the port cannot grow further. Focus moves to the limit box
            ' when it is usable, or to OK when OK is enabled, and otherwise stays put.
            If sPort.Length = 5 Then
                With tbxMaxLimit
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    ElseIf btnOK.Enabled Then
                        btnOK.Focus()
                    End If
                End With
            End If
            serverListBusy = False
        Catch exc As Exception
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Enter and Tab go to the limit box, or to OK when the limit box is hidden or disabled. Left
    ''' at caret 0 returns to IP4 with the caret at its end.
    ''' </summary>
    Private Sub tbxServerPort_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxServerPort.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    With tbxMaxLimit
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        ElseIf btnOK.Enabled Then
                            btnOK.Focus()
                        End If
                    End With
                    Exit Sub
                Case Keys.Left
                    If tbxServerPort.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                Case Keys.Right
                    If tbxServerPort.SelectionStart = tbxServerPort.TextLength Then
                        e.Handled = True
                        With tbxMaxLimit
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            ElseIf btnOK.Enabled Then
                                btnOK.Focus()
                            End If
                        End With
                        Exit Sub
                    End If
            End Select
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same digit filter and leading-zero rule as the octets. For example, "8080" with the caret at
    ''' 0 refuses a '0', and "0" refuses another '0'.
    ''' </summary>
    Private Sub tbxServerPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxServerPort.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) = False AndAlso _
               Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
                Exit Sub
            ElseIf labServerSetupError.Text.Length > 0 Then
                labServerSetupError.Text = String.Empty
            End If

            'Don"t allow zero in port number if preceded by a zero or number > 65535
            With tbxServerPort
                If .TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") Then
                    If CType(.Text, Integer) > 0 Then
                        If .SelectionLength < .TextLength _
                        AndAlso .SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        e.Handled = True
                        Exit Sub
                    End If
                End If
            End With

        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty port becomes "1024" on leaving. The busy flag is not set here, so the resulting
    ''' TextChanged runs the full OK check.
    ''' </summary>
    Private Sub tbxServerPort_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxServerPort.LostFocus
        If tbxServerPort.Text.Trim.Length = 0 Then
            tbxServerPort.Text = "1024"
        End If
    End Sub

    ''' <summary>
    ''' The limit is not part of the OK rule. This only normalises the text (leading zeros stripped,
    ''' zeros collapsed, pasted text made "0") and sends focus to OK after five characters. A value
    ''' beyond the Integer range makes CType throw, and Catch leaves the text as typed.
    ''' </summary>
    Private Sub tbxMaxLimit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxMaxLimit.TextChanged
        'PREEMPTIVE: Ensure value is 0 or positive integer and change
        '            limits to closest valid value.
        Try
            Dim mL As String = tbxMaxLimit.Text.Trim
            If IsNumeric(mL) = True Then
                Dim val As Integer
                If CType(mL, Integer) > 0 Then
                    val = CType(mL, Integer)
                    If mL.Substring(0, 1) = "0" OrElse val < 0 OrElse val > Integer.MaxValue Then
                        'Value begins with 0 even though number quantifiably greater
                        '... or number is < 0 or greater than 2 billion
                        If val < 0 Then val = 0
                        If val > Integer.MaxValue Then
                            val = Integer.MaxValue
                        End If
                        mL = val.ToString
                        With tbxMaxLimit
                            .Text = mL
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                Else ' Value is zero
                    If mL.Length > 1 Then
                        val = CType(mL, Integer)
                        mL = val.ToString
                        tbxMaxLimit.Text = mL
                    End If
                End If
            ElseIf mL.Length > 0 Then
                'Value is not numeric
                mL = "0"
                tbxMaxLimit.Text = mL
            End If
            If serverListBusy Then Exit Sub
            serverListBusy = True
            ' Skipped while another handler holds the busy flag, so a programmatic write to the
            ' limit does not pull focus to OK.
            If mL.Length = 5 AndAlso btnOK.Enabled Then btnOK.Focus()
            serverListBusy = False
        Catch exc As Exception
            serverListBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Enter and Tab are swallowed even when OK is disabled, in which case focus stays in the limit
    ''' box. Left at caret 0 returns to the port box.
    ''' </summary>
    Private Sub tbxMaxLimit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxMaxLimit.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    If btnOK.Enabled Then
                        btnOK.Focus()
                        Exit Sub
                    End If
                Case Keys.Left
                    If tbxMaxLimit.SelectionStart = 0 Then
                        e.Handled = True
                        With tbxServerPort
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                        Exit Sub
                    End If
                Case Keys.Right
                    If tbxMaxLimit.SelectionStart = tbxMaxLimit.TextLength Then
                        e.Handled = True
                        If btnOK.Enabled Then
                            btnOK.Focus()
                        End If
                        Exit Sub
                    End If
            End Select
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same filter and zero rule as the port box. Unlike the other boxes, a keystroke here does not
    ''' clear labServerSetupError.
    ''' </summary>
    Private Sub tbxMaxLimit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxMaxLimit.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) = False AndAlso _
               Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
                Exit Sub
            End If

            'Don"t allow zero in limit if preceded by a zero or number > 2 billion
            With tbxMaxLimit
                If .TextLength > 0 AndAlso String.Equals(e.KeyChar, "0") Then
                    If CType(.Text, Integer) > 0 Then
                        If .SelectionLength < .TextLength _
                        AndAlso .SelectionStart = 0 Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Else
                        e.Handled = True
                        Exit Sub
                    End If
                End If
            End With

        Catch exc As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' For a dialog opened with ShowDialog, setting DialogResult closes it and returns Cancel to
    ''' the caller.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Left is swallowed because Cancel is the left end of the chain. Right moves to OK only when
    ''' OK is usable.
    ''' </summary>
    Private Sub btnCancel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnCancel.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    Exit Sub
                Case Keys.Right
                    e.Handled = True
                    If btnOK.Visible AndAlso btnOK.Enabled Then
                        btnOK.Focus()
                        Exit Sub
                    End If
            End Select
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Validates the untrimmed text of the five address fields and the name, first with
    ''' ValidServerEntry and then with ValidIPAddress. Only when both pass is the error label
    ''' cleared and OK returned. A failure keeps the dialog open and shows a decrypted prefix
    ''' followed by the errStr the failing check filled in.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Always check entries before proceeding:
        Dim tmp As String
        Dim errStr As String
        Dim errDec As String
        Dim sName As String = tbxServerName.Text
        Dim sIP1 As String = tbxIP1.Text
        Dim sIP2 As String = tbxIP2.Text
        Dim sIP3 As String = tbxIP3.Text
        Dim sIP4 As String = tbxIP4.Text
        Dim sPort As String = tbxServerPort.Text
        Try
            If ValidServerEntry(sName, sIP1, sIP2, sIP3, sIP4, sPort, errStr) = True Then
                'Check remaining IP address components for syntax validity:
                If ValidIPAddress(sIP1, sIP2, sIP3, sIP4, True, errStr) = True Then
                    labServerSetupError.Text = String.Empty
                    Me.DialogResult = DialogResult.OK
                Else
                    ' Both failure paths use the same decrypted prefix. Only errStr tells the two
                    ' checks apart.
                    tmp = ";ZpEPuKFVnhhfhlkp<rpnTd@d]@["
                    labServerSetupError.Text = Decrypt(tmp, String.Empty, String.Empty, errDec) & errStr
                    Exit Sub
                End If
            Else
                tmp = ";ZpEPuKFVnhhfhlkp<rpnTd@d]@["
                labServerSetupError.Text = Decrypt(tmp, String.Empty, String.Empty, errDec) & errStr
                Exit Sub
            End If
        Catch exc As Exception
            ' An exception during validation closes the dialog as cancelled instead of leaving it
            ' open.
            Me.DialogResult = DialogResult.Cancel
        End Try
    End Sub

    ''' <summary>
    ''' Left moves to Cancel when it is usable. Right is swallowed because OK is the right end of
    ''' the chain.
    ''' </summary>
    Private Sub btnOK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnOK.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Left
                    e.Handled = True
                    If btnCancel.Visible AndAlso btnCancel.Enabled Then
                        btnCancel.Focus()
                        Exit Sub
                    End If
                Case Keys.Right
                    e.Handled = True
            End Select
        Catch exc As Exception
        End Try
    End Sub

    'GET IP OPERATION
    Private Sub btnGetIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIP.Click
        ' localEntry is a Static local, so its value persists across clicks and is handed to
        ' GetLocalIP on each call. It starts at 0.
        Static localEntry As Integer = 0
        ' This snapshot of OK's enabled state is what gets restored when the lookup fails or
        ' throws.
        Dim ok As Boolean = btnOK.Enabled
        Try
            Dim myHostInstances As Integer
            ' The flag is set before any octet box is written, so the octet TextChanged handlers
            ' return at once while the lookup result is filled in.
            If gettingIP Then Exit Sub
            gettingIP = True
            If labSim.Enabled AndAlso labSim.Visible Then
                labSim.Focus()
            End If
            btnGetIP.Enabled = False
            ok = btnOK.Enabled
            btnOK.Enabled = False
            Dim sIP1 As String = tbxIP1.Text.Trim
            Dim sIP2 As String = tbxIP2.Text.Trim
            Dim sIP3 As String = tbxIP3.Text.Trim
            Dim sIP4 As String = tbxIP4.Text.Trim
            Dim sIpAddress As String
            Dim errText As String
            If ValidIPAddress(sIP1, sIP2, sIP3, sIP4, False, errText) = True Then
                sIpAddress = sIP1 & "." & _
                             sIP2 & "." & _
                             sIP3 & "." & _
                             sIP4
            Else
                sIpAddress = "0.0.0.0"
            End If
            Dim sName As String = hostName
            Dim iP As IPAddress = IPAddress.Parse(sIpAddress)
            If GetLocalIP(localEntry, sName, iP) = True Then
                btnOK.Enabled = ok
                Dim ipAdd As String = iP.ToString
                localAddress = IPAddress.Parse(ipAdd)
                Dim start As Integer = 0
                Dim pos As Integer = ipAdd.IndexOf(".", start)
                If pos > start AndAlso _
                   pos < ipAdd.Length - 1 Then
                    tbxIP1.Text = ipAdd.Substring(start, pos - start)
                    start = pos + 1
                    pos = ipAdd.IndexOf(".", start)
                    If pos > start AndAlso _
                       pos < ipAdd.Length - 1 Then
                        tbxIP2.Text = ipAdd.Substring(start, pos - start)
                        start = pos + 1
                        pos = ipAdd.IndexOf(".", start)
                        If pos > start AndAlso _
                           pos < ipAdd.Length - 1 Then
                            tbxIP3.Text = ipAdd.Substring(start, pos - start)
                            tbxIP4.Text = ipAdd.Substring(pos + 1, ipAdd.Length - pos - 1)
                        Else
                            ' When the third dot is missing, the two octets already written are
                            ' cleared, and IP3 and IP4 keep their old text.
                            tbxIP1.Text = String.Empty
                            tbxIP2.Text = String.Empty
                        End If
                    Else
                        tbxIP1.Text = String.Empty
                    End If
                End If
                ' Applies the same one-address-or-many rule as Load to decide whether Get IP stays
                ' enabled.
                If hostName.Length > 0 Then
                    myHostInstances = Dns.Resolve(hostName).AddressList.Length
                End If
                If myHostInstances = 1 Then
                    If btnGetIP.Enabled Then
                        btnGetIP.Enabled = False
                    End If
                ElseIf myHostInstances > 0 Then
                    If btnGetIP.Enabled = False Then
                        btnGetIP.Enabled = True
                    End If
                End If
                ' After a successful lookup OK is forced on and focused, whatever the name and
                ' port hold. The octet handlers stayed silent during the writes, so nothing has
                ' re-checked the OK rule at this point.
                If btnOK.Enabled = False Then
                    btnOK.Enabled = True
                End If
                btnOK.Focus()
            Else
                ' On a failed lookup, OK goes back to its snapshot and Get IP is re-enabled for
                ' another try.
                btnOK.Enabled = ok
                btnGetIP.Enabled = True
            End If
            gettingIP = False
        Catch exc As Exception
            If errMsgOn = True Then
                Dim errDec As String
                Dim errMsg As String = Decrypt("S]\^TDQBiEy>cVf=IEedYKARcggkcVS>gs>uNt?<RAOK\;Km[EoE" & _
                                               "aeaTvH[x;P>>S<LPmBK_e`sfyUE[]", String.Empty, String.Empty, errDec)
                MessageBox.Show(errMsg & exc.Message)
            End If
            btnOK.Enabled = ok
            btnGetIP.Enabled = True
            gettingIP = False
        Finally
            If tmrStatusLED.Enabled Then
                tmrStatusLED.Enabled = False
            End If
            If imgLED.Images.Count > 0 Then
                picStatusLED.Image = imgLED.Images(0)
            End If
            picStatusLED.Refresh()
            labServerSetupError.Text = String.Empty
            labServerSetupError.ForeColor = Color.Red
        End Try
    End Sub

    ''' <summary>
    ''' Bounces over frames 1 to Count-1 and never shows frame 0, the idle image. With 4 frames the
    ''' sequence is 2, 3, a tick that only flips direction, then 2, 1, another flip, and so on. The
    ''' Static values persist, so the next animation resumes where the last stopped. With fewer than
    ''' 3 frames the image never changes.
    ''' </summary>
    Private Sub tmrStatusLED_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatusLED.Tick
        Static idx As Integer = 1
        Static forward As Boolean = True
        Try
            If forward Then
                If idx < imgLED.Images.Count - 1 Then
                    idx += 1
                    picStatusLED.Image = imgLED.Images(idx)
                Else
                    forward = False
                End If
            Else
                If idx > 1 Then
                    idx -= 1
                    picStatusLED.Image = imgLED.Images(idx)
                Else
                    forward = True
                End If
            End If
        Catch exc As Exception
        End Try
    End Sub

#Region " Button Image Changes "
    ''' <summary>
    ''' The button skins follow the mouse. MouseDown shows index 0, MouseEnter index 2 and
    ''' MouseLeave the resting index 1. OK and Cancel keep index 0 after release until the pointer
    ''' leaves.
    ''' </summary>
    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        btnOK.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        btnOK.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter
        btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
    End Sub

    Private Sub btnCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        btnCancel.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        btnCancel.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseEnter
        btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
    End Sub

    ''' <summary>
    ''' MouseDown arrives before Click, so the LED animation and the blue decrypted status text are
    ''' up while btnGetIP_Click runs, and its Finally removes them. Activating the button from the
    ''' keyboard raises Click without MouseDown, so no animation or status text appears then.
    ''' </summary>
    Private Sub btnGetIP_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnGetIP.MouseDown
        Dim errDec As String
        Try
            If tmrStatusLED.Enabled = False Then
                tmrStatusLED.Enabled = True
            End If
            labServerSetupError.Text = String.Empty
            labServerSetupError.ForeColor = Color.Blue
            Dim tmp As String = "ojVM[CuFcV@@GJwQbNTU>f`ztjtCSb^?Hyr[]"
            labServerSetupError.Text = Decrypt(tmp, String.Empty, String.Empty, errDec)
            btnGetIP.BackgroundImage = btn52x20.Images(0)
        Catch exc As Exception
        End Try
    End Sub

    Private Sub btnGetIP_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIP.MouseLeave
        btnGetIP.BackgroundImage = btn52x20.Images(1)
    End Sub

    ''' <summary>
    ''' Unlike OK and Cancel, Get IP returns to the hover skin on release.
    ''' </summary>
    Private Sub btnGetIP_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnGetIP.MouseUp
        btnGetIP.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnGetIP_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIP.MouseEnter
        btnGetIP.BackgroundImage = btn52x20.Images(2)
    End Sub
#End Region

End Class
