Option Strict On
Option Explicit On

Imports Microsoft.Win32

Partial Module modRegOps

    ' ========== Registration Data ==========
    Friend gbRegValid As Boolean
    Friend gsRegID As String = String.Empty
    Friend gsRegName As String = String.Empty
    Friend gsRegCompany As String = String.Empty
    Friend gsLicenseKey As String = String.Empty
    Friend localKeyID As String = String.Empty
    Friend passValid As Boolean

    ' Length of the trial period in days.
    Private Const TRIAL_DAYS As Integer = 30

    ' Registry value that keeps the day of the first run.
    Private Const INSTALL_DAY_VALUE As String = "InstallDay"

    ' Marks a text made by Encrypt; a text without it is not in this encoding.
    Private Const ENCODED_MARK As String = "#"

    ' ========== Encoding ==========

    ' Encodes sData with the WinSec encoding, keyed by sSalt and sKey. sErr tells why it failed.
    Friend Function Encrypt(ByVal sData As String, Optional ByVal sSalt As String = "", Optional ByVal sKey As String = "", Optional ByRef sErr As String = "") As String
        Try
            sErr = String.Empty
            If sData Is Nothing Then sData = String.Empty
            Return ENCODED_MARK & WinSec.Encrypt(sData, sSalt & sKey)
        Catch ex As Exception
            sErr = ex.Message
            Return String.Empty
        End Try
    End Function

    ' Decodes a text made by Encrypt with the same sSalt and sKey. A text that is not in this
    ' encoding, or not for this key, is given back unchanged and sErr tells why.
    Friend Function Decrypt(ByVal sText As String, Optional ByVal sSalt As String = "", Optional ByVal sKey As String = "", Optional ByRef sErr As String = "") As String
        If sText Is Nothing OrElse Not sText.StartsWith(ENCODED_MARK, StringComparison.Ordinal) Then
            sErr = "Text is not encoded."
            Return sText
        End If
        Try
            sErr = String.Empty
            Return WinSec.Decrypt(sText.Substring(ENCODED_MARK.Length), sSalt & sKey)
        Catch ex As Exception
            sErr = ex.Message
            Return sText
        End Try
    End Function

    Friend Function Hash(ByVal sInStr As String) As String
        Return WinSec.Hash(sInStr)
    End Function

    ' ========== Registry ==========

    ' Reads one value of key\subKey into value. False when it is not there or can't be read.
    Friend Function GetKeyValue(ByVal key As RegistryKey, ByVal subKey As String, ByVal valueName As String, ByRef value As String) As Boolean
        Try
            Using rk As RegistryKey = key.OpenSubKey(subKey)
                If rk Is Nothing Then Return False
                Dim o As Object = rk.GetValue(valueName)
                If o Is Nothing Then Return False
                value = o.ToString()
                Return True
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Writes one string value under key\subKey, creating the subkey. False when it can't.
    Friend Function UpdateKey(ByVal key As RegistryKey, ByVal subKey As String, ByVal valueName As String, ByVal value As String) As Boolean
        Try
            Using rk As RegistryKey = key.CreateSubKey(subKey)
                rk.SetValue(valueName, value)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' ========== Registration and Trial ==========

    ' The registry key and value where frmRegistration stores the registration data.
    Private Function RegKeyPath() As String
        Return Decrypt("kfiq>P_;V;IhezZAom@AKTXZjfATxyeu\_UCMp@JsLYqqT_cTtjMM_rDOciwbgalwINmBDWhO]i[")
    End Function

    Private Function RegKeyName() As String
        Return Decrypt("K_rTOgCHAe=]EBD\pppM^HCmA]@[")
    End Function

    ' The registration data as it is stored in the registry.
    Friend Function BuildRegDataStr(ByVal id As String, ByVal name As String, ByVal company As String, ByVal key As String, ByVal installDay As String, ByVal computerName As String) As String
        Return Encrypt(String.Join(ControlChars.Tab, New String() {id, name, company, key, installDay, computerName}), String.Empty, homeSite)
    End Function

    ' Reads the registration data and the trial period of this installation.
    Friend Sub GetRegData()
        Dim sVal As String = Nothing
        Dim sDay As String
        Dim iToday As Integer = CInt(Date.Today.ToOADate())

        gsComputerName = GetComputerNameStr()
        gsUserName = GetUserNameStr()
        gsWinPath = GetWindowsDirStr()
        gsSysPath = GetSystemDirStr()

        gbRegValid = False
        If GetKeyValue(Registry.CurrentUser, RegKeyPath(), RegKeyName(), sVal) Then
            Dim parts() As String = Decrypt(sVal, String.Empty, homeSite).Split(ControlChars.Tab)
            If parts.Length = 6 Then
                gsRegID = parts(0)
                gsRegName = parts(1)
                gsRegCompany = parts(2)
                gsLicenseKey = parts(3)
                gbRegValid = RegValid(gsRegID, gsRegName, gsRegCompany, gsLicenseKey, gsProduct)
            End If
        End If

        ' The first run keeps its day; a kept day that can't be read ends the trial.
        gbTrialPeriod = False
        If GetKeyValue(Registry.CurrentUser, RegKeyPath(), INSTALL_DAY_VALUE, sVal) Then
            sDay = Decrypt(sVal, String.Empty, homeSite)
            If Not IsNumeric(sDay) Then sDay = CStr(iToday - TRIAL_DAYS)
        Else
            sDay = CStr(iToday)
            If Not UpdateKey(Registry.CurrentUser, RegKeyPath(), INSTALL_DAY_VALUE, Encrypt(sDay, String.Empty, homeSite)) Then
                sDay = CStr(iToday - TRIAL_DAYS)
            End If
        End If
        gsJInstallDay = sDay
        giDaysLeft = TRIAL_DAYS - (iToday - CInt(sDay))
        gbTrialPeriod = giDaysLeft > 0 AndAlso giDaysLeft <= TRIAL_DAYS
        gbTrialExpired = Not gbTrialPeriod
    End Sub

    ' The key ID of this installation, the same on every run.
    Friend Function GetKeyID() As String
        Return Hash(gsComputerName & ControlChars.Tab & gsJInstallDay)
    End Function

End Module
