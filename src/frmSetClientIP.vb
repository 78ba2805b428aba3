' Shows a dialog where a client IPv4 address is typed into four octet text boxes, tbxIP1 to
' tbxIP4, and is accepted only when ValidIPAddress passes. Each box filters keystrokes, rewrites
' its own text into a clean octet, enables OK when all four octets form a usable address, and
' moves focus between boxes and buttons. btnGetIP asks modNetOps.GetLocalIP for a local address
' and writes it into the boxes while the gettingIP flag tells the TextChanged handlers to stand
' aside. The shared modMessenger fields hostName, localAddress and busy link the form to the rest
' of the program. btnGetIP_MouseDown, the click and its Finally block start and stop the status
' LED animation.
Imports System.Environment

Friend Class frmSetClientIP

    ''' <summary>
    ''' Frames for the status LED. Image 0 is shown whenever the timer is stopped, and
    ''' tmrStatusLED_Tick cycles through images 1 to Count-1.
    ''' </summary>
    Private imgLED As New System.Windows.Forms.ImageList
    ''' <summary>
    ''' Background images for OK, Cancel and Get IP. Index 0 is set on mouse down, index 1 at rest
    ''' and on mouse leave, and index 2 on mouse enter and mouse up, so the stream must hold at
    ''' least three images.
    ''' </summary>
    Private btn52x20 As New System.Windows.Forms.ImageList
    ''' <summary>
    ''' True only while btnGetIP_Click runs. It blocks a second click, and every TextChanged handler
    ''' returns at once while it is set, so writing the detected octets into the boxes doesn't
    ''' trigger normalising, validation or focus jumps halfway through.
    ''' </summary>
    Private gettingIP As Boolean

    ''' <summary>
    ''' Builds the image lists, fills in every caption, and decides from the current boxes and the
    ''' DNS address count whether Get IP starts enabled.
    ''' </summary>
    Private Sub frmSetClientIP_Load _
       (ByVal sender As System.Object, ByVal e As System.EventArgs) _
       Handles MyBase.Load

        Dim strTmp As String
        Dim strErr As String
        Try
            Me.Visible = False

            Dim resMgr As System.Resources.ResourceManager
            ' Both image streams are read by name from frmFlash's resources, so those two entries
            ' must exist there for this form to load its images.
            resMgr = New System.Resources.ResourceManager _
                    (GetType(frmFlash))

            ' DO THE LEDs
            With imgLED
                .ColorDepth = Windows.Forms.ColorDepth.Depth32Bit
                .ImageSize = New System.Drawing.Size(15, 6)
                .ImageStream = CType(resMgr.GetObject("imgLED.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            With btn52x20
                .ColorDepth = Windows.Forms.ColorDepth.Depth32Bit
                .ImageSize = New System.Drawing.Size(52, 20)
                .ImageStream = CType(resMgr.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            ' Index 1 is the resting image, the same one the MouseLeave handlers restore.
            btnOK.BackgroundImage = btn52x20.Images(1)
            btnCancel.BackgroundImage = btn52x20.Images(1)
            btnGetIP.BackgroundImage = btn52x20.Images(1)

            '----- SET FORM ITEMS
            tmrStatusLED.Enabled = False
            ' Image 0 is the idle LED. The count check avoids an index error when the stream held
            ' no images.
            If imgLED.Images.Count > 0 Then _
               picStatusLED.Image = imgLED.Images(0)
            picStatusLED.Refresh()
            ' Every caption and message on this form comes from Decrypt called on a literal with
            ' two empty strings. The instruction text joins two such results with a line break.
            Me.Text = Decrypt _
                ("[wrZ?WZhNUzF=shitOs>B_Zjh" & _
                       "^J_ANeGZ@sD=bUKRP@pj]c[", String.Empty, String.Empty, strTmp)
            With New System.Text.StringBuilder
                With .Append(Decrypt _
                  ("MAXBfLBaiBB];HsiuFnsb^hs_Prf<XoJb;" & _
                          "@LR\^KTFpp?Mldl_J<J]nqWeVBvqtWHH_eZ" & _
                            "nXwi`V=eeWSawD]][", String.Empty, String.Empty, strTmp))
                    .Append(vbCrLf)
                    .Append(Decrypt _
                        ("P=@Giw<wRjKqoyoP[YKMpnO?b;k;Er@wXU<=QWR" & _
                                   "ea;[aTJT]NwY]KME>Knvjpyn<_FX]iUjRJRwkPBr]p[", String.Empty, String.Empty, strTmp))
                End With
                rtbInstruction.Text = .ToString
            End With
            labClientIP.Text = Decrypt _
                ("slQzUQC>SBXcpQxsf?QJ;yLhDacHakQh[j<aB<v[]", String.Empty, String.Empty, strTmp)
            btnOK.Text = Decrypt _
                ("kYqVmQGSDAEcHD`FXGm[]", String.Empty, String.Empty, strTmp)
            btnCancel.Text = Decrypt _
                ("CII=i`TL>onS<==Zbk@wWgP]a[", String.Empty, String.Empty, strTmp)
            btnGetIP.Text = Decrypt _
                ("`hq^c=ZnG]YsmFaYozA`>f]]c[", String.Empty, String.Empty, strTmp)

            ' This has its own handler, so a parse or DNS failure only skips the Get IP decision
            ' and the form is still made visible.
            Try
                Dim strIP1 As String = tbxIP1.Text.Trim
                Dim strIP2 As String = tbxIP2.Text.Trim
                Dim strIP3 As String = tbxIP3.Text.Trim
                Dim strIP4 As String = tbxIP4.Text.Trim
                If ValidIPAddress(strIP1, strIP2, _
                      strIP3, strIP4, True, strTmp) Then
                    Dim strIP As String = _
                        strIP1 & "." & strIP2 & "." & _
                        strIP3 & "." & strIP4
                    Dim clientIP As System.Net.IPAddress = _
                        System.Net.IPAddress.Parse _
                            (strIP)
                    ' An empty shared host name falls back to the machine's own name from
                    ' Dns.GetHostName.
                    Dim hostName As String = modMessenger.hostName
                    If hostName.Length = 0 Then _
                        hostName = System.Net.Dns.GetHostName
                    ' One resolved address disables Get IP and several enable it. Zero leaves the
                    ' button as it was, while invalid boxes always enable it.
                    Dim cntAdr As Integer = _
                        System.Net.Dns.Resolve(hostName) _
                           .AddressList.Length
                    If cntAdr = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf cntAdr > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    btnGetIP.Enabled = True
                End If
            Catch exErr As Exception
            End Try

            ' The form was hidden at the start of Load and is shown only after every image and
            ' caption is set.
            Me.Visible = True

        Catch exErr As Exception
            ' Errors are shown only when errMsgOn is set; otherwise they are silently dropped.
            If errMsgOn Then _
                MessageBox.Show _
                    (Decrypt _
                    ("[M;;@yNPs_sRy=_n>fiWPUTqvlrH]SibNuiSX" & _
                      "SyXgmb]]>j`hmFHQLF[?vm[]", String.Empty, String.Empty, strErr) & _
                        exErr.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs each time the form is activated. If any box is empty, OK is disabled and box 1 is
    ''' selected for typing; otherwise OK is enabled and takes focus.
    ''' </summary>
    Private Sub frmSetClientIP_Activated _
        (ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Activated

        Try
            If tbxIP1.TextLength = 0 OrElse _
                   tbxIP2.TextLength = 0 OrElse _
                       tbxIP3.TextLength = 0 OrElse _
                            tbxIP4.TextLength = 0 Then
                btnOK.Enabled = False
                With tbxIP1
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        If .Visible AndAlso .Enabled Then _
                            .Focus()
                    End If
                End With
            Else
                btnOK.Enabled = True
                btnOK.Focus()
            End If
        Catch exErr As Exception
        End Try
    End Sub

    Private Sub frmSetClientIP_Closing _
                (ByVal sender As Object, _
                 ByVal e As System.ComponentModel.CancelEventArgs) _
                 Handles MyBase.Closing

        Dim strTmp As String
        Try
        Catch exErr As Exception
            If errMsgOn Then _
                MessageBox.Show _
                    (Decrypt _
                     ("SKvlrOOSkQRlI`S]ygajl=\ahZ?Hln^RIC`K;aw" & _
                      "Ha^\;[IdReRvXrvZrFLX`oF@[]", String.Empty, String.Empty, strTmp) & _
                        exErr.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Detects a local address through modNetOps.GetLocalIP, stores it in
    ''' modMessenger.localAddress, and splits it into the four boxes. Every path clears gettingIP,
    ''' and the Finally block stops the LED that btnGetIP_MouseDown started.
    ''' </summary>
    Private Sub btnGetIP_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                               Handles btnGetIP.Click

        ' Keeps its value across clicks and is passed to GetLocalIP on each call.
        Static cntBack As Integer = 0
        Dim strMsg As String
        Dim strTmp As String
        Dim prvEnb As Boolean = btnOK.Enabled
        Try
            ' A click that arrives while detection is still running is ignored.
            If gettingIP Then Exit Sub
            gettingIP = True
            If labClientIP.Enabled AndAlso _
                   labClientIP.Visible Then labClientIP.Focus()

            btnGetIP.Enabled = False
            ' OK is disabled while detection runs. Afterwards it follows the detected address,
            ' and this saved state is put back if detection fails.
            prvEnb = btnOK.Enabled
            btnOK.Enabled = False

            Dim strIP1 As String = tbxIP1.Text.Trim
            Dim strIP2 As String = tbxIP2.Text.Trim
            Dim strIP3 As String = tbxIP3.Text.Trim
            Dim strIP4 As String = tbxIP4.Text.Trim
            Dim strIP As String
            If ValidIPAddress _
                    (strIP1, strIP2, strIP3, strIP4, False, strMsg) Then
                strIP = strIP1 & "." & strIP2 & "." & strIP3 & _
                    "." & strIP4
            Else
                strIP = "0.0.0.0"
            End If
            Dim hostName As String = modMessenger.hostName
            Dim testIP As System.Net.IPAddress = _
                        System.Net.IPAddress.Parse(strIP)
            ' On success, the address held in testIP after the call becomes the shared local
            ' address and the text that is split below.
            If modNetOps.GetLocalIP(cntBack, hostName, testIP) Then
                btnOK.Enabled = prvEnb
                strIP = testIP.ToString
                modMessenger.localAddress = _
                    System.Net.IPAddress.Parse(strIP)

                Dim intPos As Integer = 0
                Dim intDot As Integer = strIP.IndexOf(".", intPos)
                If intDot > intPos AndAlso intDot < strIP.Length - 1 Then
                    tbxIP1.Text = strIP.Substring(intPos, intDot - intPos)
                    intPos = intDot + 1
                    intDot = strIP.IndexOf(".", intPos)
                    If intDot > intPos AndAlso intDot < strIP.Length - 1 Then
                        tbxIP2.Text = strIP.Substring(intPos, intDot - intPos)
                        intPos = intDot + 1
                        intDot = strIP.IndexOf(".", intPos)
                        If intDot > intPos AndAlso intDot < strIP.Length - 1 Then
                            tbxIP3.Text = strIP.Substring(intPos, intDot - intPos)
                            tbxIP4.Text = strIP.Substring(intDot + 1, strIP.Length - intDot - 1)
                        Else
                            ' If the third dot is missing, the first two boxes are cleared. If the
                            ' second is missing, only box 1 is cleared.
                            tbxIP1.Text = String.Empty
                            tbxIP2.Text = String.Empty
                        End If
                    Else
                        tbxIP1.Text = String.Empty
                    End If
                Else
                    ' No usable first dot, as with a text that has no dots at all, leaves every
                    ' box untouched.
                    btnOK.Enabled = prvEnb
                End If

                ' Whatever was set above, OK ends up enabled only if the four boxes now pass
                ' ValidIPAddress.
                btnOK.Enabled = ValidIPAddress _
                    (tbxIP1.Text, tbxIP2.Text, tbxIP3.Text, _
                          tbxIP4.Text, True, strMsg)

                ' Unlike Load, there is no fallback to Dns.GetHostName here. With an empty host
                ' name cntAdr stays 0, neither branch runs, and Get IP keeps the disabled state it
                ' was given at the start.
                Dim cntAdr As Integer
                If modMessenger.hostName.Length > 0 Then
                    cntAdr = System.Net.Dns.Resolve(modMessenger.hostName).AddressList.Length
                End If
                If cntAdr = 1 Then
                    btnGetIP.Enabled = False
                ElseIf cntAdr > 0 Then
                    btnGetIP.Enabled = True
                End If

                ' Focus goes to OK when it is usable, otherwise to box 1 with the caret at the
                ' end.
                If btnOK.Enabled AndAlso btnOK.Visible Then
                    btnOK.Focus()
                Else
                    With tbxIP1
                        If .Visible AndAlso .Enabled Then
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                            .Focus()
                        End If
                    End With
                End If
            Else
                ' Detection failed, so OK gets back its earlier state and Get IP can be clicked
                ' again.
                btnOK.Enabled = prvEnb
                btnGetIP.Enabled = True
            End If
            gettingIP = False
        Catch exErr As Exception
            If errMsgOn Then _
                MessageBox.Show _
                  (Decrypt _
                     ("eWo@Q^cApeiBEGj?;G^TSbkdTP`TzdWleiP_Da" & _
                       "^B>^zfVJZ>O\a]W[", String.Empty, String.Empty, strTmp) & exErr.Message)
            ' Get IP is re-enabled and OK restored here too, so an exception never leaves both
            ' buttons disabled.
            If Not btnOK.Enabled Then btnOK.Enabled = prvEnb
            btnGetIP.Enabled = True
            gettingIP = False
        Finally
            ' Runs on every path, including the early exit for a repeated click. It stops the LED
            ' animation, shows the idle image, and clears the blue status text set on mouse down.
            ' It sets the colour back to red for later messages such as btnOK_Click's error.
            If tmrStatusLED.Enabled Then _
                tmrStatusLED.Enabled = False
            If imgLED.Images.Count > 0 Then _
                picStatusLED.Image = _
                    imgLED.Images(0)
            picStatusLED.Refresh()
            labError.Text = _
                        String.Empty
            labError.ForeColor = _
                        System.Drawing.Color.Red
        End Try
    End Sub

    ''' <summary>
    ''' Setting DialogResult to OK ends a modally shown form only when the boxes pass
    ''' ValidIPAddress. Otherwise the form stays open and labError shows a prefix followed by the
    ''' message ValidIPAddress returned in strMsg.
    ''' </summary>
    Private Sub btnOK_Click _
        (ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnOK.Click

        Dim strMsg As String
        Dim strTmp As String
        Try
            If ValidIPAddress _
                    (tbxIP1.Text, tbxIP2.Text, tbxIP3.Text, _
                          tbxIP4.Text, True, strMsg) Then
                labError.Text = String.Empty
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                labError.Text = _
                    Decrypt(";ZpEPuKFVnhhfhlkp<rpnTd@d]@[", _
                                                String.Empty, String.Empty, strTmp) & _
                                        strMsg
            End If
        Catch exErr As Exception
        End Try
    End Sub

    Private Sub btnCancel_Click _
        (ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnCancel.Click
        ' Setting DialogResult ends a modally shown form with Cancel, without any validation.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Cleans up box 1's text, decides whether Get IP is enabled, then, unless modMessenger.busy is
    ''' set, enables OK for a usable address and jumps to box 2 after three digits. Rewriting Text
    ''' here raises this handler again, and that inner pass finds nothing left to change.
    ''' </summary>
    Private Sub tbxIP1_TextChanged( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles tbxIP1.TextChanged

        Dim strMsg As String
        Dim strTmp As String
        Try
            ' The boxes are being filled by btnGetIP_Click.
            If gettingIP Then Exit Sub

            Dim strIP1 As String = tbxIP1.Text.Trim
            Dim strIP2 As String = tbxIP2.Text.Trim
            Dim strIP3 As String = tbxIP3.Text.Trim
            Dim strIP4 As String = tbxIP4.Text.Trim

            ' A positive value with a leading zero, or above 255, is rewritten with the caret at
            ' the end: "012" becomes "12" and "300" becomes "255".
            If IsNumeric(strIP1) Then
                Dim intOctet As Integer
                If CInt(strIP1) > 0 Then
                    intOctet = CInt(strIP1)
                    If strIP1.Substring(0, 1) = "0" OrElse _
                            intOctet < 0 OrElse intOctet > 255 Then
                        If intOctet < 0 Then intOctet = 0
                        If intOctet > 255 Then intOctet = 255
                        strIP1 = intOctet.ToString
                        With tbxIP1
                            .Text = strIP1
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf strIP1.Length > 1 Then
                    intOctet = CInt(strIP1)
                    strIP1 = intOctet.ToString
                    tbxIP1.Text = strIP1
                End If
            ElseIf strIP1.Length > 0 Then
                strIP1 = "0"
                tbxIP1.Text = strIP1
            End If

            ' Valid boxes with a non-empty host name apply the same one-or-many address rule as
            ' Load; invalid boxes always enable Get IP. Any error here is swallowed so the checks
            ' below still run.
            Try
                If ValidIPAddress _
                        (strIP1, strIP2, strIP3, _
                               strIP4, True, strMsg) Then
                    Dim cntAdr As Integer
                    If modMessenger.hostName.Length > 0 Then _
                        cntAdr = System.Net.Dns.Resolve _
                                     (modMessenger.hostName).AddressList.Length
                    If cntAdr = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf cntAdr > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    btnGetIP.Enabled = True
                End If
            Catch exErr As Exception
            End Try

            Dim goodIP As Boolean = True

            ' The step from here on, OK enabling and focus advance, is skipped while busy is set,
            ' for example while a LostFocus handler writes "0" into an empty box. Setting it here
            ' also stops any handler that runs during this block from repeating the step.
            If modMessenger.busy Then Exit Sub
            modMessenger.busy = True

            If strIP1.Length = 0 OrElse strIP2.Length = 0 OrElse _
                  strIP3.Length = 0 OrElse strIP4.Length = 0 Then
                goodIP = False
            ElseIf IsNumeric(strIP1) AndAlso IsNumeric(strIP2) AndAlso _
                          IsNumeric(strIP3) AndAlso IsNumeric(strIP4) Then
                Dim intOct1 As Integer = CInt(strIP1)
                Dim intOct2 As Integer = CInt(strIP2)
                Dim intOct3 As Integer = CInt(strIP3)
                Dim intOct4 As Integer = CInt(strIP4)
                If intOct1 < 0 OrElse intOct1 > 255 OrElse _
                        intOct2 < 0 OrElse intOct2 > 255 OrElse _
                            intOct3 < 0 OrElse intOct3 > 255 OrElse _
                                intOct4 < 0 OrElse intOct4 > 255 Then _
                                    goodIP = False
                If intOct1 = 0 OrElse intOct4 = 0 Then _
                    goodIP = False
            Else
                goodIP = False
            End If

            If goodIP Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
            ' After three digits, focus moves to box 2 with its text selected. Unlike boxes 2 and
            ' 3, a lone "0" here doesn't move on.
            If strIP1.Length = 3 Then
                With tbxIP2
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If

            modMessenger.busy = False

        Catch exErr As Exception
            If errMsgOn Then _
                MessageBox.Show _
                    (Decrypt _
                       ("[ITkG?tSTMEEuzX[Ocn<=br=YgY[cUnzhJqYxHv]" & _
                         "FubbHu_`BdJbGxAVp]Z[", String.Empty, String.Empty, strTmp) & exErr.Message)
            modMessenger.busy = False
        End Try
    End Sub

    ''' <summary>
    ''' Gives box 1 keyboard navigation. Separators and arrow keys at either edge move focus, and
    ''' e.Handled keeps the key from being processed by the box.
    ''' </summary>
    Private Sub tbxIP1_KeyDown( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles tbxIP1.KeyDown

        Try
            Select Case e.KeyCode
                ' Enter, Tab, Space and either period key act as the octet separator and select
                ' all of box 2.
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With Me.tbxIP2
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                ' Left with the caret at the start leaves the address and goes to Cancel.
                Case Keys.Left
                    If tbxIP1.SelectionStart = 0 Then
                        e.Handled = True
                        If btnCancel.Enabled AndAlso _
                                btnCancel.Visible Then _
                                    btnCancel.Focus()
                    End If
                Case Keys.Right
                    ' Right with the caret at the end enters box 2 with the caret at its start.
                    If tbxIP1.SelectionStart = tbxIP1.TextLength Then
                        e.Handled = True
                        With Me.tbxIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                    End If
            End Select
        Catch exErr As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Filters keys typed into box 1. Only digits and control characters such as Backspace get
    ''' through, and zeros that would form a leading zero are rejected.
    ''' </summary>
    Private Sub tbxIP1_KeyPress _
            (ByVal sender As Object, _
             ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                Handles tbxIP1.KeyPress
        Try

            If Not (Char.IsDigit(e.KeyChar)) _
                AndAlso Not (Char.IsControl(e.KeyChar)) Then
                e.Handled = True
                Exit Sub
            End If

            ' Any accepted key clears a previous error from btnOK_Click.
            If labError.Text.Length > 0 Then _
                labError.Text = String.Empty

            ' For text "5" with the caret at the start and no full selection, a 0 would give "05"
            ' and is rejected; a 0 typed after it, giving "50", is allowed. When the text is "0",
            ' every further 0 is rejected, so "00" is never typed.
            If tbxIP1.TextLength > 0 AndAlso _
                   e.KeyChar = "0" Then
                If CInt(tbxIP1.Text) > 0 Then
                    If tbxIP1.SelectionLength < tbxIP1.TextLength Then
                        If tbxIP1.SelectionStart = 0 Then _
                            e.Handled = True
                    End If
                Else
                    e.Handled = True
                    Exit Sub
                End If
            End If
        Catch exErr As Exception
        End Try

    End Sub

    ''' <summary>
    ''' An empty box becomes "0" when it loses focus. busy is set around the write so the
    ''' TextChanged handler doesn't recompute OK or move focus.
    ''' </summary>
    Private Sub tbxIP1_LostFocus( _
                ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles tbxIP1.LostFocus

        If tbxIP1.TextLength = 0 Then
            modMessenger.busy = True
            tbxIP1.Text = "0"
            modMessenger.busy = False
        End If

    End Sub

    ''' <summary>
    ''' Same clean-up and checks as box 1. The difference is that a lone "0" also counts as a
    ''' finished octet and moves focus to box 3.
    ''' </summary>
    Private Sub tbxIP2_TextChanged(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles tbxIP2.TextChanged

        Dim strMsg As String
        Dim strTmp As String
        Try
            If gettingIP Then Exit Sub

            Dim strIP1 As String = tbxIP1.Text.Trim
            Dim strIP2 As String = tbxIP2.Text.Trim
            Dim strIP3 As String = tbxIP3.Text.Trim
            Dim strIP4 As String = tbxIP4.Text.Trim

            If IsNumeric(strIP2) Then
                Dim intOctet As Integer
                If CInt(strIP2) > 0 Then
                    intOctet = CInt(strIP2)
                    If strIP2.Substring(0, 1) = "0" OrElse _
                            intOctet < 0 OrElse intOctet > 255 Then
                        If intOctet < 0 Then intOctet = 0
                        If intOctet > 255 Then intOctet = 255
                        strIP2 = intOctet.ToString
                        With tbxIP2
                            .Text = strIP2
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf strIP2.Length > 1 Then
                    intOctet = CInt(strIP2)
                    strIP2 = intOctet.ToString
                    tbxIP2.Text = strIP2
                End If
            ElseIf strIP2.Length > 0 Then
                strIP2 = "0"
                tbxIP2.Text = strIP2
            End If

            Try
                If ValidIPAddress _
                        (strIP1, strIP2, strIP3, _
                                   strIP4, True, strMsg) Then
                    Dim cntAdr As Integer
                    If modMessenger.hostName.Length > 0 Then _
                        cntAdr = System.Net.Dns.Resolve(modMessenger.hostName).AddressList.Length
                    If cntAdr = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf cntAdr > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    btnGetIP.Enabled = True
                End If
            Catch exErr As Exception
            End Try

            Dim goodIP As Boolean = True

            If modMessenger.busy Then Exit Sub
            modMessenger.busy = True

            If strIP1.Length = 0 OrElse strIP2.Length = 0 OrElse _
                           strIP3.Length = 0 OrElse strIP4.Length = 0 Then
                goodIP = False
            ElseIf IsNumeric(strIP1) AndAlso IsNumeric(strIP2) AndAlso _
                          IsNumeric(strIP3) AndAlso IsNumeric(strIP4) Then
                Dim intOctet1 As Integer = CInt(strIP1)
                Dim intOctet2 As Integer = CInt(strIP2)
                Dim intOctet3 As Integer = CInt(strIP3)
                Dim intOctet4 As Integer = CInt(strIP4)
                If intOctet1 < 0 OrElse intOctet1 > 255 OrElse _
                       intOctet2 < 0 OrElse intOctet2 > 255 OrElse _
                          intOctet3 < 0 OrElse intOctet3 > 255 OrElse _
                              intOctet4 < 0 OrElse intOctet4 > 255 Then _
                        goodIP = False
                If intOctet1 = 0 OrElse intOctet4 = 0 Then goodIP = False
            Else
                goodIP = False
            End If

            If goodIP Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
            ' A value of 0 can't be extended, so it moves on as soon as three digits would.
            If strIP2.Length = 3 OrElse strIP2 = "0" Then
                With tbxIP3
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If

            modMessenger.busy = False

        Catch exErr As Exception
            If errMsgOn Then _
                MessageBox.Show _
                    (Decrypt _
                       ("kTyKxUGKBocOUK`UA`><CvibduwNkYhGyf" & _
                         "mA;b<kLm>y<bNr>^IT;ibwg]K[", String.Empty, String.Empty, strTmp) & exErr.Message)
            modMessenger.busy = False
        End Try
    End Sub

    ''' <summary>
    ''' Navigation for box 2. Left at the start goes back to box 1 with the caret at its end, and
    ''' Right at the end or a separator goes on to box 3.
    ''' </summary>
    Private Sub tbxIP2_KeyDown( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles tbxIP2.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With Me.tbxIP3
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If tbxIP2.SelectionStart = 0 Then
                        e.Handled = True
                        With Me.tbxIP1
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right

                    If tbxIP2.SelectionStart = tbxIP2.TextLength Then
                        e.Handled = True
                        With Me.tbxIP3
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                    End If
            End Select
        Catch exErr As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Filters keys typed into box 2. It also handles Backspace into box 1 and uses a second zero
    ''' as a way to move to box 3.
    ''' </summary>
    Private Sub tbxIP2_KeyPress _
            (ByVal sender As Object, _
             ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                Handles tbxIP2.KeyPress
        Try
            If Not (Char.IsDigit(e.KeyChar)) _
                AndAlso Not (Char.IsControl(e.KeyChar)) Then
                e.Handled = True
                Exit Sub
            End If

            If labError.Text.Length > 0 Then _
                labError.Text = String.Empty

            ' Backspace (character code 8) in an empty or fully selected box moves focus to the
            ' end of box 1. The key itself is not marked handled.
            If Asc(e.KeyChar) = 8 AndAlso (tbxIP2.TextLength = 0 OrElse _
                   tbxIP2.SelectionLength = tbxIP2.TextLength) Then
                With tbxIP1
                    If .Visible AndAlso .Enabled Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
            End If

            ' With a positive value fully selected, a 0 is let through and focus moves to box 3.
            ' With the value already 0, the new 0 is rejected and focus moves to box 3 instead, so
            ' typing 0 on "0" acts like a separator.
            If tbxIP2.TextLength > 0 AndAlso _
                   e.KeyChar = "0" Then
                If CInt(tbxIP2.Text) > 0 Then
                    If tbxIP2.SelectionLength < tbxIP2.TextLength Then
                        If tbxIP2.SelectionStart = 0 Then _
                            e.Handled = True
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
                End If
            End If
        Catch exErr As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same as box 1: empty becomes "0" under the busy flag, so OK and focus are left alone.
    ''' </summary>
    Private Sub tbxIP2_LostFocus(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles tbxIP2.LostFocus

        If tbxIP2.TextLength = 0 Then
            modMessenger.busy = True
            tbxIP2.Text = "0"
            modMessenger.busy = False
        End If

    End Sub

    ''' <summary>
    ''' Same clean-up and checks as box 2, moving to box 4 after three digits or a lone "0".
    ''' </summary>
    Private Sub tbxIP3_TextChanged(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles tbxIP3.TextChanged

        Dim strMsg As String
        Dim strTmp As String
        Try
            If gettingIP Then Exit Sub

            Dim strIP1 As String = tbxIP1.Text.Trim
            Dim strIP2 As String = tbxIP2.Text.Trim
            Dim strIP3 As String = tbxIP3.Text.Trim
            Dim strIP4 As String = tbxIP4.Text.Trim

            If IsNumeric(strIP3) Then
                Dim intOctet As Integer
                If CInt(strIP3) > 0 Then
                    intOctet = CInt(strIP3)
                    If strIP3.Substring(0, 1) = "0" OrElse _
                            intOctet < 0 OrElse intOctet > 255 Then
                        If intOctet < 0 Then intOctet = 0
                        If intOctet > 255 Then intOctet = 255
                        strIP3 = intOctet.ToString
                        With tbxIP3
                            .Text = strIP3
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf strIP3.Length > 1 Then
                    intOctet = CInt(strIP3)
                    strIP3 = intOctet.ToString
                    tbxIP3.Text = strIP3
                End If
            ElseIf strIP3.Length > 0 Then
                strIP3 = "0"
                tbxIP3.Text = strIP3
            End If

            Try
                If ValidIPAddress _
                        (strIP1, strIP2, strIP3, _
                               strIP4, True, strMsg) Then
                    Dim cntAdr As Integer
                    If modMessenger.hostName.Length > 0 Then _
                        cntAdr = System.Net.Dns.Resolve(modMessenger.hostName).AddressList.Length
                    If cntAdr = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf cntAdr > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    btnGetIP.Enabled = True
                End If
            Catch exErr As Exception
            End Try

            Dim goodIP As Boolean = True

            If modMessenger.busy Then Exit Sub
            modMessenger.busy = True

            If strIP1.Length = 0 OrElse strIP2.Length = 0 OrElse _
                       strIP3.Length = 0 OrElse strIP4.Length = 0 Then
                goodIP = False
            ElseIf IsNumeric(strIP1) AndAlso IsNumeric(strIP2) AndAlso _
                          IsNumeric(strIP3) AndAlso IsNumeric(strIP4) Then
                Dim intOctet1 As Integer = CInt(strIP1)
                Dim intOctet2 As Integer = CInt(strIP2)
                Dim intOctet3 As Integer = CInt(strIP3)
                Dim intOctet4 As Integer = CInt(strIP4)
                If intOctet1 < 0 OrElse intOctet1 > 255 OrElse _
                          intOctet2 < 0 OrElse intOctet2 > 255 OrElse _
                            intOctet3 < 0 OrElse intOctet3 > 255 OrElse _
                                intOctet4 < 0 OrElse intOctet4 > 255 Then _
                    goodIP = False
                If intOctet1 = 0 OrElse intOctet4 = 0 Then goodIP = False
            Else
                goodIP = False
            End If

            If goodIP Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
            If strIP3.Length = 3 OrElse strIP3 = "0" Then
                With tbxIP4
                    If .Visible AndAlso .Enabled Then
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End If
                End With
            End If

            modMessenger.busy = False

        Catch exErr As Exception
            If errMsgOn Then _
                MessageBox.Show _
                    (Decrypt _
                       ("kWzE@q>W`HBrj?@e^@JMDzR\HKjqt" & _
                          "G>VkYZDZaRrlEQ<t>XaNaWqlJeAE]f[", String.Empty, String.Empty, strTmp) & exErr.Message)
            modMessenger.busy = False
        End Try
    End Sub

    ''' <summary>
    ''' Navigation for box 3. It goes back to box 2 and on to box 4.
    ''' </summary>
    Private Sub tbxIP3_KeyDown( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles tbxIP3.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    With Me.tbxIP4
                        If .Visible AndAlso .Enabled Then
                            .SelectionStart = 0
                            .SelectionLength = .TextLength
                            .Focus()
                        End If
                    End With
                Case Keys.Left
                    If tbxIP3.SelectionStart = 0 Then
                        e.Handled = True
                        With Me.tbxIP2
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = .TextLength
                                .Focus()
                            End If
                        End With
                    End If
                Case Keys.Right
                    If tbxIP3.SelectionStart = tbxIP3.TextLength Then
                        e.Handled = True
                        With Me.tbxIP4
                            If .Visible AndAlso .Enabled Then
                                .SelectionLength = 0
                                .SelectionStart = 0
                                .Focus()
                            End If
                        End With
                    End If
            End Select
        Catch exErr As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same key filter as box 2. Backspace goes back to box 2 and a second zero moves on to box 4.
    ''' </summary>
    Private Sub tbxIP3_KeyPress( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                Handles tbxIP3.KeyPress
        Try
            If Not (Char.IsDigit(e.KeyChar)) _
                AndAlso Not (Char.IsControl(e.KeyChar)) Then
                e.Handled = True
                Exit Sub
            End If

            If labError.Text.Length > 0 Then _
                labError.Text = String.Empty

            If Asc(e.KeyChar) = 8 AndAlso (tbxIP3.TextLength = 0 OrElse _
                   tbxIP3.SelectionLength = tbxIP3.TextLength) Then
                With tbxIP2
                    If .Visible AndAlso .Enabled Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
            End If

            If tbxIP3.TextLength > 0 AndAlso _
                   e.KeyChar = "0" Then
                If CInt(tbxIP3.Text) > 0 Then
                    If tbxIP3.SelectionLength < tbxIP3.TextLength Then
                        If tbxIP3.SelectionStart = 0 Then _
                            e.Handled = True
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

        Catch exErr As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same as the other boxes: empty becomes "0" under the busy flag.
    ''' </summary>
    Private Sub tbxIP3_LostFocus( _
                ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles tbxIP3.LostFocus
        If tbxIP3.TextLength = 0 Then
            modMessenger.busy = True
            tbxIP3.Text = "0"
            modMessenger.busy = False
        End If
    End Sub

    ''' <summary>
    ''' Same clean-up and checks for the last octet, box 4. There is no box after it, so after three
    ''' digits focus goes to OK only when OK was just enabled.
    ''' </summary>
    Private Sub tbxIP4_TextChanged(ByVal sender As Object, _
                               ByVal e As System.EventArgs) _
                               Handles tbxIP4.TextChanged
        Dim strMsg As String
        Dim strTmp As String
        Try
            If gettingIP Then Exit Sub

            Dim strIP1 As String = tbxIP1.Text.Trim
            Dim strIP2 As String = tbxIP2.Text.Trim
            Dim strIP3 As String = tbxIP3.Text.Trim
            Dim strIP4 As String = tbxIP4.Text.Trim

            If IsNumeric(strIP4) Then
                Dim intOctet As Integer
                If CInt(strIP4) > 0 Then
                    intOctet = CInt(strIP4)
                    If strIP4.Substring(0, 1) = "0" OrElse _
                            intOctet < 0 OrElse intOctet > 255 Then
                        If intOctet < 0 Then intOctet = 0
                        If intOctet > 255 Then intOctet = 255
                        strIP4 = intOctet.ToString
                        With tbxIP4
                            .Text = strIP4
                            .SelectionLength = 0
                            .SelectionStart = .TextLength
                        End With
                    End If
                ElseIf strIP4.Length > 1 Then
                    intOctet = CInt(strIP4)
                    strIP4 = intOctet.ToString
                    tbxIP4.Text = strIP4
                End If
            ElseIf strIP4.Length > 0 Then
                strIP4 = "0"
                tbxIP4.Text = strIP4
            End If

            Try
                If ValidIPAddress _
                        (strIP1, strIP2, strIP3, _
                               strIP4, True, strMsg) Then
                    Dim cntAdr As Integer
                    If modMessenger.hostName.Length > 0 Then _
                        cntAdr = System.Net.Dns.Resolve(modMessenger.hostName).AddressList.Length
                    If cntAdr = 1 Then
                        btnGetIP.Enabled = False
                    ElseIf cntAdr > 0 Then
                        btnGetIP.Enabled = True
                    End If
                Else
                    btnGetIP.Enabled = True
                End If
            Catch exErr As Exception
            End Try

            Dim goodIP As Boolean = True

            If modMessenger.busy Then Exit Sub
            modMessenger.busy = True

            If strIP1.Length = 0 OrElse strIP2.Length = 0 OrElse _
                       strIP3.Length = 0 OrElse strIP4.Length = 0 Then
                goodIP = False
            ElseIf IsNumeric(strIP1) AndAlso IsNumeric(strIP2) AndAlso _
                          IsNumeric(strIP3) AndAlso IsNumeric(strIP4) Then
                Dim intOctet1 As Integer = CInt(strIP1)
                Dim intOctet2 As Integer = CInt(strIP2)
                Dim intOctet3 As Integer = CInt(strIP3)
                Dim intOctet4 As Integer = CInt(strIP4)
                If intOctet1 < 0 OrElse intOctet1 > 255 OrElse _
                          intOctet2 < 0 OrElse intOctet2 > 255 OrElse _
                              intOctet3 < 0 OrElse intOctet3 > 255 OrElse _
                                  intOctet4 < 0 OrElse intOctet4 > 255 Then _
                      goodIP = False
                If intOctet1 = 0 OrElse intOctet4 = 0 Then goodIP = False
            Else
                goodIP = False
            End If

            If goodIP Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
            If strIP4.Length = 3 AndAlso _
                btnOK.Enabled AndAlso btnOK.Visible Then _
                btnOK.Focus()

            modMessenger.busy = False

        Catch exErr As Exception
            If errMsgOn Then _
                MessageBox.Show _
                    (Decrypt _
                       ("Klhoxc^<>xXRkPcNZMQVgYgtzN=ePHBF?" & _
                         "kQ`Juv=@]H>u^Y>sGbN`cX]k]h[", String.Empty, String.Empty, strTmp) & exErr.Message)
            modMessenger.busy = False
        End Try
    End Sub

    ''' <summary>
    ''' Navigation for box 4. Separators and Right at the end go to OK only if it is enabled and
    ''' visible; otherwise focus stays here. Left at the start returns to box 3.
    ''' </summary>
    Private Sub tbxIP4_KeyDown( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles tbxIP4.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
                    e.Handled = True
                    If btnOK.Enabled AndAlso _
                            btnOK.Visible Then btnOK.Focus()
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
                    End If
                Case Keys.Right
                    If tbxIP4.SelectionStart = tbxIP4.TextLength Then
                        e.Handled = True
                        If btnOK.Enabled AndAlso _
                            btnOK.Visible Then btnOK.Focus()
                    End If
            End Select
        Catch exErr As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Filters keys typed into box 4. Its zero rules match box 1, with no forward jump, and
    ''' Backspace in an empty or fully selected box goes back to box 3.
    ''' </summary>
    Private Sub tbxIP4_KeyPress _
            (ByVal sender As Object, _
             ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                Handles tbxIP4.KeyPress
        Try
            If Not (Char.IsDigit(e.KeyChar)) _
                AndAlso Not (Char.IsControl(e.KeyChar)) Then
                e.Handled = True
                Exit Sub
            End If

            If labError.Text.Length > 0 Then _
                labError.Text = String.Empty

            If Asc(e.KeyChar) = 8 AndAlso (tbxIP4.TextLength = 0 OrElse _
                   tbxIP4.SelectionLength = tbxIP4.TextLength) Then
                With tbxIP3
                    If .Visible AndAlso .Enabled Then
                        .SelectionLength = 0
                        .SelectionStart = .TextLength
                        .Focus()
                    End If
                End With
            End If

            If tbxIP4.TextLength > 0 AndAlso _
                   e.KeyChar = "0" Then
                If CInt(tbxIP4.Text) > 0 Then
                    If tbxIP4.SelectionLength < tbxIP4.TextLength Then
                        If tbxIP4.SelectionStart = 0 Then _
                            e.Handled = True
                    End If
                Else
                    e.Handled = True
                    Exit Sub
                End If
            End If
        Catch exErr As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same as the other boxes: empty becomes "0" under the busy flag.
    ''' </summary>
    Private Sub tbxIP4_LostFocus( _
                ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles tbxIP4.LostFocus

        If tbxIP4.TextLength = 0 Then
            modMessenger.busy = True
            tbxIP4.Text = "0"
            modMessenger.busy = False
        End If

    End Sub

    ''' <summary>
    ''' Moves the LED image back and forth between 1 and Count-1, one step per tick, and skips image
    ''' 0, the idle image. With four images the sequence is 2, 3, a pause while the direction flips,
    ''' then 2, 1, another pause, then 2 again.
    ''' </summary>
    Private Sub tmrStatusLED_Tick(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles tmrStatusLED.Tick

        ' These are static, so stopping and restarting the timer resumes from the last frame and
        ' direction instead of starting over.
        Static curImage As Integer = 1
        Static fadeIn As Boolean = True

        Try
            If fadeIn Then
                If curImage < imgLED.Images.Count - 1 Then
                    curImage += 1
                    picStatusLED.Image = imgLED.Images(curImage)
                Else
                    fadeIn = False
                End If
            Else
                If curImage > 1 Then
                    curImage -= 1
                    picStatusLED.Image = imgLED.Images(curImage)
                Else
                    fadeIn = True
                End If
            End If
        Catch exErr As Exception
        End Try

    End Sub
#Region "----- MOUSE BUTTONS -----"
    ''' <summary>
    ''' The mouse handlers below only swap button backgrounds, using image 0 on mouse down, 1 on
    ''' mouse leave, and 2 on mouse enter and mouse up.
    ''' </summary>
    Private Sub btnOK_MouseDown _
            (ByVal sender As Object, _
             ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles btnOK.MouseDown
        btnOK.BackgroundImage = btn52x20.Images(0)
    End Sub
    Private Sub btnOK_MouseLeave( _
         ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles btnOK.MouseLeave
        btnOK.BackgroundImage = btn52x20.Images(1)
    End Sub
    Private Sub btnOK_MouseUp _
            (ByVal sender As Object, _
             ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles btnOK.MouseUp
        btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub
    Private Sub btnOK_MouseEnter(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnOK.MouseEnter
        btnOK.BackgroundImage = btn52x20.Images(2)
    End Sub

    Private Sub btnCancel_MouseDown _
            (ByVal sender As Object, _
             ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles btnCancel.MouseDown
        btnCancel.BackgroundImage = btn52x20.Images(0)
    End Sub
    Private Sub btnCancel_MouseLeave( _
         ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles btnCancel.MouseLeave
        btnCancel.BackgroundImage = btn52x20.Images(1)
    End Sub
    Private Sub btnCancel_MouseUp _
            (ByVal sender As Object, _
             ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles btnCancel.MouseUp
        btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub
    Private Sub btnCancel_MouseEnter(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnCancel.MouseEnter
        btnCancel.BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' Runs before btnGetIP_Click. It starts the LED timer and shows a blue status message, and the
    ''' click's Finally block later stops the timer and clears the message.
    ''' </summary>
    Private Sub btnGetIP_MouseDown( _
                ByVal sender As Object, _
                ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles btnGetIP.MouseDown
        Dim strTmp As String
        Try
            If Not (tmrStatusLED.Enabled) Then _
                tmrStatusLED.Enabled = True
            labError.Text = String.Empty
            labError.ForeColor = System.Drawing.Color.Blue
            labError.Text = _
                Decrypt("ojVM[CuFcV@@GJwQbNTU>f`ztjtCSb^?Hyr[]", String.Empty, String.Empty, strTmp)
            btnGetIP.BackgroundImage = btn52x20.Images(0)
        Catch exErr As Exception
        End Try

    End Sub
    Private Sub btnGetIP_MouseLeave( _
            ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnGetIP.MouseLeave
        btnGetIP.BackgroundImage = btn52x20.Images(1)
    End Sub
    Private Sub btnGetIP_MouseUp( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles btnGetIP.MouseUp
        btnGetIP.BackgroundImage = btn52x20.Images(2)
    End Sub
    Private Sub btnGetIP_MouseEnter(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnGetIP.MouseEnter
        btnGetIP.BackgroundImage = btn52x20.Images(2)
    End Sub
#End Region

End Class
