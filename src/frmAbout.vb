Imports Microsoft.Win32
Imports System.IO.Path
Imports System.Security
Imports System.Runtime.InteropServices.Marshal
Imports System.Resources
Imports System.Net.Sockets
Imports System.Net.IPAddress
Imports System.Net.Dns
Imports System.Text
Imports System.ComponentModel
Imports System.Threading.Thread

Friend Class frmAbout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the OK button's 52x20 face images, loaded in frmAbout_Load. The mouse handlers use
    ''' index 0 when the button is pressed, 1 at rest and 2 under the cursor, so the stream must
    ''' supply at least three images.
    ''' </summary>
    Dim btn52x20 As New ImageList

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Builds every text while the form is hidden, then shows and repaints it at the end, so the
    ''' labels never appear half-filled.
    ''' </summary>
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aSBuf As StringBuilder
        Dim sStrOut As String
        Dim sVCard As String
        Dim resources As ResourceManager
        Dim sXORKey As String
        Dim sErrOut As String
        Try
            Visible = False

            ' The images come from frmFlash's resource set, not this form's, under the key
            ' btn52x20.ImageStream.
            resources = New ResourceManager(GetType(frmFlash))
            With btn52x20
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize() = New Size(52, 20)
                .ImageStream = CType(resources.GetObject("btn52x20.ImageStream"), Windows.Forms.ImageListStreamer)
                .TransparentColor = Color.Transparent
            End With
            btnAboutOK.BackgroundImage = btn52x20.Images(1)

            ' A negative stored coordinate means there is no saved position, so the form is
            ' centred in the primary screen's working area with integer division. For example, a
            ' 1024-pixel-wide area and a 400-pixel form give (1024 - 400) \ 2 = 312.
            If (aboutLeft < 0) AndAlso (aboutLeft <= Me.Width) Then
                aboutLeft = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) \ 2
            End If
            If (aboutTop < 0) AndAlso (aboutTop <= Me.Height) Then
                aboutTop = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) \ 2
            End If
            Me.Left = aboutLeft
            Me.Top = aboutTop

            ' The version line is a space, a Decrypt text, a space, then major.minor.revision from
            ' the global values. Each Decrypt call gets two empty strings and an output variable,
            ' and only its return value is used.
            aSBuf = New StringBuilder
            aSBuf.Append(Space(1))
            sVCard = "_ffsg<dEBDGXW[mAbgBnafsUUVH[]"
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut))
            aSBuf.Append(Space(1))
            aSBuf.Append(gsMajor)
            aSBuf.Append(".")
            aSBuf.Append(gsMinor)
            aSBuf.Append(".")
            aSBuf.Append(gsRevision)
            aSBuf.Append(vbNewLine)
            aSBuf.Append(Space(1))
            sVCard = "?r^O?;`vqUr=pk?pwoU_zwQm_T;]u["
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut))
            aSBuf.Append(Space(1))
            aSBuf.Append(Chr(169))
            aSBuf.Append(Space(1))
            sVCard = "w\zjuAR>Y>FSEPgSivA<=>UcF=Q]i["
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut))
            aSBuf.Append(".")
            aSBuf.Append(vbNewLine)
            aSBuf.Append(Space(1))
            sVCard = "C=@joM>FegEnuTo]Y[XKb]Xq_Sey_SE]I["
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut))
            aSBuf.Append(".")
            aSBuf.Append(Space(1))
            sVCard = "Kmy;@tfPeFUz_ddy;pJf;=b?xqCAguJzLea]u["
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut))

            aSBuf.Append(vbNewLine)
            aSBuf.Append(Space(1))
            sVCard = "[DK^]vNgw`ZIDsgcQKEUjkhm?jJbsep\TXmaTkrpW]s["
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut))
            aSBuf.Append(".")

            labAboutSPM.Text = aSBuf.ToString

            aSBuf = New StringBuilder
            sVCard = "bm`^@NoUQhGO<ximAWWZhvH\]YM`yqm>@[hZT>>hbHwNBHbm\Dao]a^I]hUNyYu`m`gjl[gMaxPhXfi[OeX??[^@RSy]A["
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut) + vbNewLine)
            sVCard = "[]lFep]laF_Qq_Hnsj;LUKXc]?Izj<iurEh[jPsP`lEyiWZd?k^wViL_rc=EPW`ZFGY[Bkm\H@D^Hpa`=xnpyD[f^ICT`mo[x]X["
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut) + vbNewLine)
            sVCard = "fDV^KYMeCXx?SOgL@pJVK=pu<HeW`g<U?IuACYqTDIq<nR@sePS=F\M_?Aq[J@jp^a]vos>_m;bnlKshiG]xtCZF[c\daUh=t]j]Q["
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut) + vbNewLine)
            sVCard = "[DzWOy[A<TkJVEmaSeM=n[X[Q<oQ]ZrC_;b_h^vqj;XyBwRoqF`W^`apKxfhwUtbEfjcYHewmKvHHh\?sCOsl;UIxSHxoDIocLD[]"
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut) + vbNewLine)
            sVCard = "q[kdQHlPBDzEPyQ@uZGAowxL<efHDibo`=rX;m^ZjezUK\xCpK]=p?m\\obmVxqLXcljjVG]L["
            aSBuf.Append(Decrypt(sVCard, String.Empty, String.Empty, sStrOut))
            rtbCopyright.Text = aSBuf.ToString

            sVCard = "lc\];ze]^_h[ZUw>hRoMxSB]i["
            Me.Text = Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
            sVCard = "ZcVU[TkQrsMcc@Ks^wJgAV@>OOyRw?dYBHOU;a@[XqhGS=S]H["
            labAboutTitle.Text = Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
            sVCard = "[iLaO\jeGff\[[z]KQ@[]"
            btnAboutOK.Text = Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
            ' The name is shown in every case. The company label holds the company only for a
            ' valid registration; otherwise it holds the day count followed by a text.
            labRegisterName.Text = gsRegName
            If gbRegValid Then
                labRegisterCompany.Text = gsRegCompany
                sVCard = "@HnD=`krhKXXbcLli>VMsZ;UKO;QgbpVg_MQ?rA]R["
                labRegisterStatus.Text = Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
            Else
                ' Any count of 1 or less, including 0 or a negative value, takes the second text.
                ' For example, giDaysLeft = 5 shows "5" followed by the first text, and giDaysLeft
                ' = 1 shows "1" followed by the second.
                If giDaysLeft > 1 Then
                    sVCard = "Qn=UerbXMPGHwXroUg=;SGZ`gPSBzAEmiFiyMRtyOCV?poRCQnX]d["
                Else
                    sVCard = "kGnEb]DZxrf<?VDAzoI<YXpKZWbGIprVaD=pojtO?ZOUD_KIaYi[]"
                End If
                labRegisterCompany.Text = giDaysLeft.ToString + Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
                sVCard = "sBsXhXxRtYd^UA@RUcjvzb]BjCIf\Um[]"
                labRegisterStatus.Text = Decrypt(sVCard, String.Empty, String.Empty, sStrOut)

            End If

            ' Focus is only attempted when the title label is both visible and enabled.
            If labAboutTitle.Visible AndAlso labAboutTitle.Enabled Then
                labAboutTitle.Focus()
            End If

            Visible = True
            Refresh()
        Catch oEx As Exception
            ' Errors are only reported when errMsgOn is set. The message is the Decrypt result
            ' followed by the exception text.
            If errMsgOn Then
                sVCard = "[m@>;V>pOlAICNAz[m=@RaSHuytIEKKf>Skx`Uv;FjX^T]GAAW=CqywZImmHogG[]"
                sXORKey = Decrypt(sVCard, String.Empty, String.Empty, sErrOut)
                MessageBox.Show(sXORKey + oEx.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every close, including one started by btnAboutOK_Click. When the application is not
    ''' exiting, it re-enables the About menu item on the server or client window, chosen by
    ''' serverMode, and then stores the current position.
    ''' </summary>
    Private Sub frmAbout_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim oEx As Exception
        Dim sVCard As String
        Dim sXORKey As String
        Dim sStrOut As String
        Try

            If Not appExit Then
                If serverMode Then
                    If winServer IsNot Nothing Then
                        If Not winServer.mniHlpAbout.Enabled Then
                            winServer.mniHlpAbout.Enabled = True
                        End If
                    End If
                Else
                    If winClient IsNot Nothing Then
                        If Not winClient.mniHlpAbout.Enabled Then
                            winClient.mniHlpAbout.Enabled = True
                        End If
                    End If
                End If
            End If
            ' Saving here lets frmAbout_Load restore the position next time. A form left at a
            ' negative coordinate is recentred on the next load instead.
            aboutLeft = Left
            aboutTop = Top
        Catch oEx
            If errMsgOn Then
                sVCard = "wOuklLwzApUxI?iSPL\jtMz@GoSBc`NWbmZwfFNe_rGHS;tm>inOf_geDS;O_FS_NPm[]"
                sXORKey = Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
                MessageBox.Show(sXORKey + oEx.Message)
            End If
        End Try
    End Sub

    Private Sub btnAboutOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAboutOK.Click
        Dim oEx As Exception
        Dim sVCard As String
        Dim sXORKey As String
        Dim sStrOut As String
        Try
            ' Close raises frmAbout_Closing, which saves the position and restores the menu item.
            Close()
        Catch oEx
            If errMsgOn Then
                sVCard = "kHuydUZ>aXD\[qcu?r^FPkoEqH^USkPKdNQKvaN>lXON<V=`gRx[mRwK>j@HgDEnPrL[]"
                sXORKey = Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
                MessageBox.Show(sXORKey + oEx.Message)
            End If
        End Try

    End Sub

    Private Sub lnkObnoVio_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkObnoVio.LinkClicked
        ' Static keeps busy between clicks, so a click that arrives while this handler is still
        ' running is ignored. Both the normal path and the Catch block clear it.
        Static busy As Boolean = False
        Dim sStrOut, sErrOut As String
        Try
            If Not busy Then
                busy = True

                Dim iRet As Integer = 0
                ' The target path is the Program Files folder with Decrypt's result appended
                ' directly, with no separator added.
                Dim sExepath As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                Dim sXORKey As String
                Dim sVCard As String = "@eYGrKyLfHADajWXIV>AYwaLfnddUPhVQX;RJA]t>WlccAQelS[WtsAFLK]\olwXPWkKqgrRzFQvrOV]\["
                sExepath += Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
                ' Shell returns the started process ID without waiting. Zero, or a program Shell
                ' cannot start, is treated as failure and reported.
                Try
                    ' Chr(34) quotes the path so spaces in it survive. Wait is False, so the -1
                    ' timeout has no effect and the call returns at once.
                    iRet = Shell(Chr(34) & sExepath & Chr(34), AppWinStyle.MaximizedFocus, False, -1)
                Catch exShell As Exception
                    iRet = 0
                End Try
                ' A failed start shows a warning through MsgWin, passing two Decrypt results, the
                ' combined MsgWinStyle flags and an exclamation icon.
                If iRet = 0 Then
                    sVCard = "LBipRTWDXZ<CnhmbBMtAFdDYrPY_\I?wmEczOYzBx><PzrQvtSaueEKuzaH^BJnc;Vb=W_T]s["
                    Dim sStr As String = Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
                    sVCard = "okGrrcxcqhC_AYBvB>FYjvR_<^AVfZwRc?Kr]_ILxOqAb<^JVFn\oI;>Uip_?lew^XzEDFm@ryz[]"
                    sXORKey = Decrypt(sVCard, String.Empty, String.Empty, sStrOut)
                    MsgWin(sXORKey, sStr, MsgWinStyle.CenterFormCursor + MsgWinStyle.BreakAfter20, MsgWinIcons.Exclamation)
                End If

                busy = False
                If labAboutTitle.Visible AndAlso labAboutTitle.Visible Then
                    labAboutTitle.Focus()
                End If
            End If
        Catch oEx As Exception
            If errMsgOn Then
                Dim sVCard As String = "cA<eWmRbQY@?jipuVQu]Z_>SuJQTX]`f;K>EbJu<MiaEm[O]DleVQvODyQJ`nql@?doWQhCbNpuuIJTqFcG[]"
                Dim sXORKey As String = Decrypt(sVCard, String.Empty, String.Empty, sErrOut)
                MessageBox.Show(sXORKey + oEx.Message)
            End If
            busy = False
        End Try
    End Sub

#Region "Form Controls"

    Private Sub panAbout_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panAbout.Paint

    End Sub

    ''' <summary>
    ''' Shows the pressed image while the button is held. MouseUp does not change it, so the face
    ''' changes again only on leave or re-enter.
    ''' </summary>
    Private Sub btnAboutOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAboutOK.MouseDown
        btnAboutOK.BackgroundImage = btn52x20.Images(0)
    End Sub

    Private Sub btnAboutOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAboutOK.MouseLeave
        ' Returns to the resting image, the same one frmAbout_Load sets.
        btnAboutOK.BackgroundImage = btn52x20.Images(1)
    End Sub

    Private Sub btnAboutOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAboutOK.MouseEnter
        btnAboutOK.BackgroundImage = btn52x20.Images(2)

    End Sub

    Private Sub btnAboutOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAboutOK.MouseUp

    End Sub
#End Region

End Class
