' Provides small file helpers: a configured file path, saving and loading a single string in the
' binary layout BinaryFormatter writes, and reading a file's three timestamps with an optional
' one-hour daylight saving correction. CreateFile and GetFile work as a pair: GetFile parses by
' hand the byte layout produced when CreateFile serializes a string.
Option Strict On
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Module modFileOps
    Private mConfigFile As String
    ''' <summary>
    ''' Never returns Nothing: both a value never set and an assignment of Nothing come back as an
    ''' empty string.
    ''' </summary>
    Friend Property configFile() As String
        Get
            If mConfigFile Is Nothing = True Then
                mConfigFile = String.Empty
            End If
            Return mConfigFile
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing = True Then
                mConfigFile = String.Empty
            Else
                mConfigFile = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True with sContent empty when the file is empty or newly created by OpenOrCreate, or
    ''' when the record after the header is not a string record. A nonzero first byte or a read past
    ''' the end returns False.
    ''' </summary>
    Friend Function GetFile(ByVal sFileName As String, ByRef sContent As String) As Boolean
        Try
            Dim sTempFile As New FileStream(sFileName, FileMode.OpenOrCreate)
            sContent = String.Empty
            Dim brInput As BinaryReader
            Try

                'get the file properties
                If sTempFile.Length > 0 Then
                    'the file holds one serialized string: a stream header followed by the string record
                    brInput = New BinaryReader(sTempFile)
                    ' The expected layout is a header record whose type byte is 0, followed by 16
                    ' bytes that are skipped. Then comes a record type byte of 6 for a string, a
                    ' 4-byte object id, and the length-prefixed string that ReadString reads.
                    If brInput.ReadByte() <> 0 Then
                        Throw New IOException("Unknown file format.")
                    End If
                    brInput.ReadBytes(16)
                    If brInput.ReadByte() = 6 Then
                        brInput.ReadInt32()
                        sContent = brInput.ReadString()
                    End If
                End If
                If sTempFile Is Nothing = False Then
                    sTempFile.Close()
                End If
                Return True
            Catch ex As Exception
                If sTempFile Is Nothing = False Then
                    sTempFile.Close()
                End If
                Return False
            End Try
        Catch ex As Exception
            Return False
        End Try
    End Function
    Friend Function CreateFile(ByVal sFileName As String, ByVal sContent As String) As Boolean
        Try
            ' FileMode.Create empties an existing file before writing. The outer Catch returns
            ' False when the stream cannot be opened at all.
            Dim sTempFile As New FileStream(sFileName, FileMode.Create)
            Dim bfOutput As BinaryFormatter
            Try
                'create and open the file
                'write the file data assuming that a long binary would be larger than 0 bytes
                bfOutput = New BinaryFormatter
                bfOutput.Serialize(sTempFile, sContent)
                'close the file
                sTempFile.Close()
                Return True
            Catch ex As Exception
                If sTempFile Is Nothing = False Then
                    sTempFile.Close()
                End If
                Return False
            End Try
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns False and leaves the three outputs untouched when the file does not exist or any
    ''' step throws.
    ''' </summary>
    Friend Function GetFileDateTime(ByVal sFileName As String, ByRef DateCreated As Date, ByRef DateModified As Date, ByRef DateLastAccess As Date) As Boolean
        Dim subKey As String
        Dim nameKey As String
        Dim valKey As String
        Dim useDST As Boolean
        Try
            If File.Exists(sFileName) = True Then
                Dim fileData As New FileInfo(sFileName)
                Dim RegMachine As RegistryKey = Registry.LocalMachine
                Dim IsDST As Boolean = TimeZone.CurrentTimeZone.IsDaylightSavingTime(Now)
                subKey = "System\CurrentControlSet\Control\TimeZoneInformation"
                nameKey = "DisableAutoDaylightTimeSet"
                ' If the registry value parses to 1, the times are left as read. If it holds any
                ' other value or cannot be read, the correction applies.
                If GetKeyValue(RegMachine, subKey, nameKey, valKey) = True Then
                    If Val(valKey) = 1.0 Then useDST = False Else useDST = True
                Else
                    useDST = True
                End If
                Dim tempDate As Date = fileData.CreationTime
                ' The correction depends on whether the current moment, not the file's own time,
                ' falls in daylight saving time. For example, with the correction on, a file
                ' written at 10:30 local time reads as 09:30 when this is called during daylight
                ' saving, even if it was written in winter.
                If IsDST = True Then
                    If useDST = True Then tempDate = tempDate.AddHours(-1)
                End If
                DateCreated = tempDate
                tempDate = fileData.LastWriteTime
                If IsDST = True Then
                    If useDST = True Then tempDate = tempDate.AddHours(-1)
                End If
                DateModified = tempDate
                tempDate = fileData.LastAccessTime
                If IsDST = True Then
                    If useDST = True Then tempDate = tempDate.AddHours(-1)
                End If
                DateLastAccess = tempDate
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
