Option Strict On
Option Explicit On 

Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

Friend Class WinSec
    '============================================================================
    ' Name:	Hash (SHA1)
    ' 
    ' Abstract: Computes a SHA1 hash.
    ' 
    ' Inputs:	sInStr as String
    '           - String to hash.
    '
    ' Returns: The Base64 encoded hash.
    '
    Private Shared hasher As New SHA1Managed

    Friend Shared Function Hash(ByVal sInStr As String) As String
        Dim key() As Byte = Encoding.ASCII.GetBytes(sInStr)
        Dim hashBytes() As Byte
        ' The one hasher is shared by every connection thread.
        SyncLock hasher
            hashBytes = hasher.ComputeHash(key)
        End SyncLock

        Return Convert.ToBase64String(hashBytes, 0, hashBytes.Length)
    End Function

    '============================================================================
    ' Name:	Encrypt
    ' 
    ' Abstract: Windows encryption function.
    ' 
    ' Inputs:	sSourceData as String
    '           - Plain string.
    '           sKey as String
    '           - Optional key; the same key must be given to Decrypt.
    '
    ' Returns: An string that is encoded.
    '
    Friend Shared Function Encrypt(ByVal sSourceData As String, Optional ByVal sKey As String = "") As String
        Dim byKey() As Byte = KeyBytes(sKey)
        Dim byIV() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}

        Dim byBaby() As Byte = Encoding.UTF8.GetBytes(sSourceData)
        Dim mstrmMemStrm As New MemoryStream
        Dim desProvider As New DESCryptoServiceProvider
        Dim cryptostream As New CryptoStream(mstrmMemStrm, desProvider.CreateEncryptor(byKey, byIV), CryptoStreamMode.Write)

        cryptostream.Write(byBaby, 0, byBaby.Length)
        cryptostream.FlushFinalBlock()

        Dim mbytOutput() As Byte = mstrmMemStrm.GetBuffer
        Return Convert.ToBase64String(mbytOutput, 0, CInt(mstrmMemStrm.Length))
    End Function

    ' ======================================================================
    ' Name: Decrypt 
    ' 
    ' Abstract:	Windows decryption function.
    ' 
    ' Inputs: sSourceData As String
    '           - Encoded string.
    '           sKey as String
    '           - Optional key it was encoded with.
    '
    ' Returns: An string that is decoded. 
    '
    Friend Shared Function Decrypt(ByVal sSourceData As String, Optional ByVal sKey As String = "") As String
        Dim byKey() As Byte = KeyBytes(sKey)
        Dim byIV() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}

        Dim inputbyteArray() As Byte = Convert.FromBase64String(sSourceData)
        Dim mstrmMemStrm As New MemoryStream(inputbyteArray, 0, inputbyteArray.Length)
        Dim desProvider As New DESCryptoServiceProvider
        Dim cryptostream As New CryptoStream(mstrmMemStrm, desProvider.CreateDecryptor(byKey, byIV), CryptoStreamMode.Read)
        Dim decryptStreamReader As New StreamReader(cryptostream)

        Return decryptStreamReader.ReadToEnd
    End Function

    ' The 8-byte DES key: the default one, or one made from the given key's hash.
    Private Shared Function KeyBytes(ByVal sKey As String) As Byte()
        If String.IsNullOrEmpty(sKey) Then Return Encoding.ASCII.GetBytes("KEY_HERE")
        Return Encoding.ASCII.GetBytes(Hash(sKey).Substring(0, 8))
    End Function

    Friend Shared Function Shuffle(ByVal sInStr As String) As String
        Try
            Dim i As Integer
            Dim sChar As String
            Dim sTemp As String = sInStr

            For i = 1 To sTemp.Length
                If (i Mod 2) <> 0 AndAlso i > 1 Then
                    sChar = Mid(sTemp, i, 1)
                    Mid(sTemp, i, 1) = Mid(sTemp, i - 1, 1)
                    Mid(sTemp, i - 1, 1) = sChar
                End If
            Next i

            Return sTemp
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Sub New()
    End Sub
End Class
