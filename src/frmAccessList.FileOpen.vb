' Loads an access-list file chosen through an Open dialog into the form's accessPrefs object and
' its accept and refuse list views. mnuFilOpen_Click sets up and shows the dialog, then passes the
' chosen path to OpenAccessList. OpenAccessList reads the whole file and cuts out the body between
' the outer markers. It then walks that body forward with one cursor, decrypting tagged fields in
' a fixed order: hint, application password, the two enable flags, the accept list, then the
' refuse list. Results go into a scratch clsAccessPrefs, and accessPrefs is replaced only after
' the body has been fully read; the shared appPass and passHint fields end every call holding the
' values they had on entry.
#Region " Imports "

Option Strict On
Imports System.IO

#End Region

Partial Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region " File Methods "

    'This method opens and reads an access list file.
    Private Function OpenAccessList(ByVal sFileName As String) As Boolean
        ' Holds the whole file at first and is later cut down to the body between the outer
        ' markers, so every offset used after that cut is relative to the body, not to the file.
        Dim sFileText As String = String.Empty
        ' Each marker is the result of modRegOps.Hash applied to literal tag text, and the parser
        ' searches only for those results. A file is parsed only where its markers equal these
        ' Hash outputs, and a changed tag literal here stops older files from matching.
        Dim sKey As String = modRegOps.Hash("<AccessListFile>"), keyEnd As String = modRegOps.Hash("</AccessListFile>")
        Dim passHintStart As String = modRegOps.Hash("<PassHint>"), passHintEnd As String = modRegOps.Hash("</PassHint>")
        Dim appPassStart As String = modRegOps.Hash("<AppPass>"), appPassEnd As String = modRegOps.Hash("</AppPass>")
        Dim acceptListEnableStart As String = modRegOps.Hash("<AcceptListEnable>"), acceptListEnableEnd As String = modRegOps.Hash("</AcceptListEnable>")
        Dim refuseListEnableStart As String = modRegOps.Hash("<RefuseListEnable>"), refuseListEnableEnd As String = modRegOps.Hash("</RefuseListEnable>")
        Dim acceptListStart As String = modRegOps.Hash("<AcceptList>"), acceptListEnd As String = modRegOps.Hash("</AcceptList>")
        Dim refuseListStart As String = modRegOps.Hash("<RefuseList>"), refuseListEnd As String = modRegOps.Hash("</RefuseList>")
        Dim entryStart As String = modRegOps.Hash("<Entry>"), entryEnd As String = modRegOps.Hash("</Entry>")
        Dim frIPStart As String = modRegOps.Hash("<FrIP>"), frIPEnd As String = modRegOps.Hash("</FrIP>")
        Dim toIPStart As String = modRegOps.Hash("<ToIP>"), toIPEnd As String = modRegOps.Hash("</ToIP>")
        Dim hostNameStart As String = modRegOps.Hash("<HostName>"), hostNameEnd As String = modRegOps.Hash("</HostName>")
        Dim entryOptStart As String = modRegOps.Hash("<EntryOpt>"), entryOptEnd As String = modRegOps.Hash("</EntryOpt>")
        ' Used only as the For-loop counter when copying entries and filling the list views; it is
        ' never a text offset.
        Dim listStart As Integer
        ' currIndex is the one forward cursor shared by every section, so sections are found only
        ' in the order they are searched. entryEnd1 bounds the fields of one entry and endOfList
        ' bounds the entries of one list. entryCount starts at -1 so that the first kept entry
        ' lands at index 0.
        Dim currIndex As Integer, sBuffLength As Integer, sKeyStart As Integer, sKeyEnd As Integer, entryEnd1 As Integer, endOfList As Integer, entryCount As Integer, entryOpt As Integer, sTemp As String
        ' appPassSaved and passHintSaved snapshot the form's current values so that each exit path
        ' can put them back after appPass and passHint were overwritten from the file.
        Dim binDec As String, sRef As String, errRef As String, appPassLoginPass As String = String.Empty, appPassSaved As String = String.Empty, passHintSaved As String = String.Empty, endReached As Boolean, entryOK As Boolean
        Dim sFrIP As String, sToIP As String, sHostName As String
        ' Display text for entryOpt values 0 to 3, in that order, used for the fourth column of
        ' both list views.
        Dim showExt As String = "Use IP Only", hideOne As String = "Use Host Name Only", hideFrom As String = "Use Either IP Or Host Name", hideAll As String = "Use Both IP And Host Name"
        Try
            ' Assigning the function name sets False as the default result for any path that ends
            ' without an explicit Return.
            OpenAccessList = False
            ' filePrefs collects parsed values so that a failure partway through never touches
            ' accessPrefs. allOK turns True only once the whole body has been walked.
            Dim filePrefs As New clsAccessPrefs
            Dim allOK As Boolean = False
            ' Snapshot taken before any parsing, because both fields are reassigned from the file
            ' below and must be restored afterwards.
            appPassSaved = appPass
            passHintSaved = passHint
            ' A missing file skips all parsing, leaves allOK False, and ends in Return False with
            ' no message.
            If System.IO.File.Exists(sFileName) Then
                Dim fileStream As New FileStream(sFileName, FileMode.Open, FileAccess.Read)
                Dim streamReader As New StreamReader(fileStream)
                ' A zero-length file is not read, so sFileText stays empty and the blank-text
                ' check below rejects it.
                If fileStream.Length > 0 Then
                    sFileText = streamReader.ReadToEnd
                End If
                ' The reader is closed before the stream it wraps; the file text is already in
                ' memory, so parsing does not hold the file open.
                If Not streamReader Is Nothing Then
                    streamReader.Close()
                    streamReader = Nothing
                End If
                If Not fileStream Is Nothing Then
                    fileStream.Close()
                    fileStream = Nothing
                End If
                ' Text made only of whitespace counts as empty: allOK stays False and the function
                ' returns False after restoring the saved fields.
                If Not String.Equals(sFileText.Trim, String.Empty) Then
                    'set at beginning
                    sBuffLength = sFileText.Length
                    'make sure that the start and end tags are on file
                    currIndex = 0
                    ' Searches the whole file for the outer start marker; text before it is
                    ' ignored.
                    sKeyStart = sFileText.IndexOf(sKey)
                    'the start tag mus be present and the length of the header must be less than
                    'the length of the buffer
                    If sKeyStart < 0 OrElse (sKeyStart + sKey.Length) > sBuffLength Then
                        Return False
                    End If
                    ' The end search begins just past the start marker, so an end marker that
                    ' appears only before the start does not count.
                    sKeyEnd = sFileText.IndexOf(keyEnd, sKeyStart + sKey.Length)
                    If sKeyEnd < 0 Then
                        Return False
                    End If
                    'the first indexof should be where the start tag is held since currPos is
                    'initialized to 0. If it's not, there's a problem.
                    If sKeyStart >= 0 AndAlso (sKeyEnd + keyEnd.Length) <= sBuffLength Then
                        sFileText = sFileText.Substring(sKeyStart + sKey.Length, sKeyEnd - (sKeyStart + sKey.Length))
                        sBuffLength = sFileText.Length
                    End If
                    ' Wraps the password phase. Any exception while reading the hint or password,
                    ' or during the prompt, restores the saved values and returns False silently,
                    ' without the outer handler's message.
                    Try
                        'Get the password hint
                        If currIndex < sBuffLength Then
                            sKeyStart = sFileText.IndexOf(passHintStart, currIndex)
                            If sKeyStart >= currIndex Then
                                currIndex = (sKeyStart + passHintStart.Length)
                                If currIndex < sBuffLength Then
                                    sKeyEnd = sFileText.IndexOf(passHintEnd, currIndex)
                                    If sKeyEnd >= currIndex Then
                                        sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                        ' An empty hint clears passHint. Any other text is
                                        ' decrypted with homeSite as the key and trimmed.
                                        If String.Equals(sTemp, String.Empty) Then
                                            passHint = String.Empty
                                        Else
                                            'Decrypt with homeSite and store in passHint
                                            passHint = modRegOps.Decrypt(sTemp, String.Empty, homeSite, sRef).Trim
                                        End If
                                        currIndex = sKeyEnd + passHintEnd.Length
                                    End If
                                End If
                            End If
                        End If
                        'Get the AppPass
                        If currIndex < sBuffLength Then
                            ' The password field must follow the hint, because the search starts
                            ' from wherever the hint block left the cursor.
                            sKeyStart = sFileText.IndexOf(appPassStart, currIndex)
                            If sKeyStart >= currIndex Then
                                currIndex = (sKeyStart + appPassStart.Length)
                                If currIndex < sBuffLength Then
                                    sKeyEnd = sFileText.IndexOf(appPassEnd, currIndex)
                                    If sKeyEnd >= currIndex Then
                                        sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                        ' Empty password content counts as a corrupt file. If the
                                        ' tag is absent altogether, appPass keeps its saved value
                                        ' and therefore passes the equality test further down.
                                        If Not String.Equals(sTemp, String.Empty) Then
                                            'Decrypt with homeSite and store in appPass
                                            appPass = modRegOps.Decrypt(sTemp, String.Empty, homeSite, sRef).Trim
                                        Else
                                            'If AppPass not found file is corrupt so no need to go further
                                            sFileText = String.Empty
                                            appPass = appPassSaved
                                            passHint = passHintSaved
                                            Return False
                                        End If
                                        currIndex = sKeyEnd + appPassEnd.Length
                                    End If
                                End If
                            End If
                        End If
                        'Decrypt and store modMessenger.appLoginPass as appPassLoginPass
                        sTemp = ";pa@>M;sMwJZdQD_su@paivutS`sGU;cIFcCbztFfHFer^fPWPXjl]m["
                        ' Decrypts a fixed literal into appPassLoginPass, which the next test
                        ' compares with the password read from the file.
                        appPassLoginPass = String.Intern(modRegOps.Decrypt(sTemp, String.Empty, String.Empty, sRef))
                        'Compare the decrypted appPass with the decrypted appPassLoginPass to see
                        'if they are equal (file not password protected) or if they differ, prompt
                        'user for correct password. If password incorrect or user IgnorePass returns
                        'appPassword and/or AppLoginPassword will differ from appPassLoginPass and
                        'appPassSaved will differ from appPassLoginPass.
                        If String.Equals(appPass, appPassLoginPass) OrElse String.Equals(appPass, appPassSaved) OrElse AppLoginPass() = True Then
                        Else
                            'The restore of the appPass and pass hint handled in AppLoginPass()
                            'in case user cancels prompt
                            sFileText = String.Empty
                            appPass = appPassSaved
                            passHint = passHintSaved
                            Return False
                        End If
                    Catch ex As Exception
                        sFileText = String.Empty
                        appPass = appPassSaved
                        passHint = passHintSaved
                        Return False
                    End Try
                    ' The enable flags are decrypted with appPass, which now holds the file's
                    ' password. Only text that trims to exactly "True" sets a flag; any other text
                    ' sets it False. A missing tag leaves the filePrefs default.
                    If currIndex < sBuffLength Then
                        sKeyStart = sFileText.IndexOf(acceptListEnableStart, currIndex)
                        If sKeyStart >= currIndex Then
                            currIndex = (sKeyStart + acceptListEnableStart.Length)
                            If currIndex < sBuffLength Then
                                sKeyEnd = sFileText.IndexOf(acceptListEnableEnd, currIndex)
                                If sKeyEnd >= currIndex Then
                                    sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                    binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                    If String.Equals(binDec.Trim, "True") Then
                                        filePrefs.acceptListEnable = True
                                    Else
                                        filePrefs.acceptListEnable = False
                                    End If
                                    currIndex = sKeyEnd + acceptListEnableEnd.Length
                                End If
                            End If
                        End If
                    End If

                    ' Read only after the accept flag's position, because the cursor never moves
                    ' back; a refuse flag placed before the accept flag would be skipped.
                    If currIndex < sBuffLength Then
                        sKeyStart = sFileText.IndexOf(refuseListEnableStart, currIndex)
                        If sKeyStart >= currIndex Then
                            currIndex = (sKeyStart + refuseListEnableStart.Length)
                            If currIndex < sBuffLength Then
                                sKeyEnd = sFileText.IndexOf(refuseListEnableEnd, currIndex)
                                If sKeyEnd >= currIndex Then
                                    sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                    binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                    If String.Equals(binDec.Trim, "True") Then
                                        filePrefs.refuseListEnable = True
                                    Else
                                        filePrefs.refuseListEnable = False
                                    End If
                                    currIndex = sKeyEnd + refuseListEnableEnd.Length
                                End If
                            End If
                        End If
                    End If

                    ' Reads the accept list. endOfList marks where its end marker sits, and the
                    ' list is reset to Nothing first, so a section with no valid entries leaves
                    ' acceptList as Nothing rather than an empty array.
                    If currIndex < sBuffLength Then
                        sKeyStart = sFileText.IndexOf(acceptListStart, currIndex)
                        If sKeyStart >= currIndex Then
                            currIndex = (sKeyStart + acceptListStart.Length)
                            If currIndex < sBuffLength Then
                                sKeyEnd = sFileText.IndexOf(acceptListEnd, currIndex)
                                If sKeyEnd >= currIndex Then
                                    endOfList = sKeyEnd
                                    filePrefs.acceptList = Nothing
                                    entryCount = -1
                                    endReached = False
                                    ' Each pass handles one entry. The loop stops when the cursor
                                    ' reaches endOfList or when no further entry start or end
                                    ' marker is found after the cursor.
                                    While endReached = False
                                        entryOK = False
                                        ' Field holders are cleared each pass, so an entry that
                                        ' lacks a field cannot inherit a value from the entry
                                        ' before it.
                                        sFrIP = String.Empty : sToIP = String.Empty : sHostName = String.Empty
                                        If currIndex < endOfList Then
                                            sKeyStart = sFileText.IndexOf(entryStart, currIndex)
                                            If sKeyStart >= currIndex Then
                                                currIndex = (sKeyStart + entryStart.Length)
                                                If currIndex < endOfList Then
                                                    sKeyEnd = sFileText.IndexOf(entryEnd, currIndex)
                                                    If sKeyEnd >= currIndex Then
                                                        ' The entry's end position is kept in entryEnd1
                                                        ' because sKeyEnd is reused by the field searches
                                                        ' inside the entry.
                                                        entryEnd1 = sKeyEnd
                                                        If currIndex < entryEnd1 Then
                                                            ' Fields inside an entry are optional and read in
                                                            ' the order from-IP, to-IP, host name, each
                                                            ' decrypted with appPass and trimmed. A field placed
                                                            ' out of this order is skipped.
                                                            sKeyStart = sFileText.IndexOf(frIPStart, currIndex)
                                                            If sKeyStart >= currIndex Then
                                                                currIndex = (sKeyStart + frIPStart.Length)
                                                                If currIndex < entryEnd1 Then
                                                                    sKeyEnd = sFileText.IndexOf(frIPEnd, currIndex)
                                                                    If sKeyEnd >= currIndex Then
                                                                        sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                                                        binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                                                        sFrIP = String.Intern(binDec.Trim)
                                                                        currIndex = sKeyEnd + frIPEnd.Length
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        If currIndex < entryEnd1 Then
                                                            sKeyStart = sFileText.IndexOf(toIPStart, currIndex)
                                                            If sKeyStart >= currIndex Then
                                                                currIndex = (sKeyStart + toIPStart.Length)
                                                                If currIndex < entryEnd1 Then
                                                                    sKeyEnd = sFileText.IndexOf(toIPEnd, currIndex)
                                                                    If sKeyEnd >= currIndex Then
                                                                        sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                                                        binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                                                        sToIP = String.Intern(binDec.Trim)
                                                                        currIndex = sKeyEnd + toIPEnd.Length
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        If currIndex < entryEnd1 Then
                                                            sKeyStart = sFileText.IndexOf(hostNameStart, currIndex)
                                                            If sKeyStart >= currIndex Then
                                                                currIndex = (sKeyStart + hostNameStart.Length)
                                                                If currIndex < entryEnd1 Then
                                                                    sKeyEnd = sFileText.IndexOf(hostNameEnd, currIndex)
                                                                    If sKeyEnd >= currIndex Then
                                                                        sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                                                        binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                                                        sHostName = String.Intern(binDec.Trim)
                                                                        currIndex = sKeyEnd + hostNameEnd.Length
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        ' An entry is kept only if it has a from-IP or a
                                                        ' host name; a to-IP alone is dropped. ReDim
                                                        ' Preserve grows the array by one per kept entry, so
                                                        ' three kept entries occupy indices 0, 1 and 2.
                                                        If Not String.Equals(sFrIP, String.Empty) OrElse Not String.Equals(sHostName, String.Empty) Then
                                                            entryCount += 1
                                                            With filePrefs
                                                                ReDim Preserve .acceptList(entryCount)
                                                                .acceptList(entryCount) = New clsAccessList
                                                                With .acceptList(entryCount)
                                                                    .frIP = sFrIP
                                                                    .toIP = sToIP
                                                                    .hostName = sHostName
                                                                End With
                                                            End With
                                                            entryOK = True
                                                        Else
                                                            'Wasn't a valid entry
                                                        End If
                                                        ' The option is read only for kept entries, so a
                                                        ' dropped entry's option never lands on the previous
                                                        ' entry.
                                                        If entryOK = True Then
                                                            If currIndex < entryEnd1 Then
                                                                sKeyStart = sFileText.IndexOf(entryOptStart, currIndex)
                                                                If sKeyStart >= currIndex Then
                                                                    currIndex = (sKeyStart + entryOptStart.Length)
                                                                    If currIndex < entryEnd1 Then
                                                                        sKeyEnd = sFileText.IndexOf(entryOptEnd, currIndex)
                                                                        If sKeyEnd >= currIndex Then
                                                                            sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                                                            binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                                                            ' Example: "2" gives entryOpt 2; "0", "7" or "-1"
                                                                            ' give 0. Non-numeric text leaves the entry's
                                                                            ' entryOpt as it was. CInt rounds numeric text such
                                                                            ' as "2.6" to 3 before the range check.
                                                                            If IsNumeric(binDec) Then
                                                                                entryOpt = CInt(binDec)
                                                                                If entryOpt > 0 AndAlso entryOpt <= 3 Then
                                                                                    filePrefs.acceptList(entryCount).entryOpt = entryOpt
                                                                                Else
                                                                                    filePrefs.acceptList(entryCount).entryOpt = 0
                                                                                End If
                                                                            End If
                                                                            currIndex = sKeyEnd + entryOptEnd.Length
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        ' The cursor always jumps just past the entry's end
                                                        ' marker, whatever fields were found, so unknown
                                                        ' content inside an entry is skipped and the next
                                                        ' pass begins at the following entry.
                                                        currIndex = entryEnd1 + entryEnd.Length
                                                    Else
                                                        ' No entry end marker after the cursor means the
                                                        ' list ends here.
                                                        endReached = True
                                                    End If
                                                Else
                                                    ' An entry start marker with no room after it before
                                                    ' endOfList ends the list.
                                                    endReached = True
                                                End If
                                            Else
                                                ' No further entry start marker ends the list
                                                ' normally.
                                                endReached = True
                                            End If
                                        Else
                                            ' The cursor has reached the list's end marker
                                            ' position, so every entry has been read.
                                            endReached = True
                                        End If
                                    End While
                                    currIndex = sKeyEnd + acceptListEnd.Length
                                End If
                            End If
                        End If
                    End If

                    ' Reads the refuse list with the same entry rules as the accept list. It must
                    ' come after the accept list, because the cursor has already moved past that
                    ' section.
                    If currIndex < sBuffLength Then
                        sKeyStart = sFileText.IndexOf(refuseListStart, currIndex)
                        If sKeyStart >= currIndex Then
                            currIndex = (sKeyStart + refuseListStart.Length)
                            If currIndex < sBuffLength Then
                                sKeyEnd = sFileText.IndexOf(refuseListEnd, currIndex)
                                If sKeyEnd >= currIndex Then
                                    endOfList = sKeyEnd
                                    ' Reset to Nothing so that a refuse section with no valid
                                    ' entries leaves no array behind.
                                    filePrefs.refuseList = Nothing
                                    entryCount = -1
                                    endReached = False
                                    While endReached = False
                                        entryOK = False
                                        ' Cleared each pass so that each refuse entry starts
                                        ' without values from the entry before it.
                                        sFrIP = String.Empty : sToIP = String.Empty : sHostName = String.Empty
                                        If currIndex < endOfList Then
                                            sKeyStart = sFileText.IndexOf(entryStart, currIndex)
                                            If sKeyStart >= currIndex Then
                                                currIndex = (sKeyStart + entryStart.Length)
                                                If currIndex < endOfList Then
                                                    sKeyEnd = sFileText.IndexOf(entryEnd, currIndex)
                                                    If sKeyEnd >= currIndex Then
                                                        ' Kept separately because the field searches below
                                                        ' overwrite sKeyEnd.
                                                        entryEnd1 = sKeyEnd
                                                        If currIndex < entryEnd1 Then
                                                            sKeyStart = sFileText.IndexOf(frIPStart, currIndex)
                                                            If sKeyStart >= currIndex Then
                                                                currIndex = (sKeyStart + frIPStart.Length)
                                                                If currIndex < entryEnd1 Then
                                                                    sKeyEnd = sFileText.IndexOf(frIPEnd, currIndex)
                                                                    If sKeyEnd >= currIndex Then
                                                                        sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                                                        binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                                                        sFrIP = String.Intern(binDec.Trim)
                                                                        currIndex = sKeyEnd + frIPEnd.Length
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        If currIndex < entryEnd1 Then
                                                            sKeyStart = sFileText.IndexOf(toIPStart, currIndex)
                                                            If sKeyStart >= currIndex Then
                                                                currIndex = (sKeyStart + toIPStart.Length)
                                                                If currIndex < entryEnd1 Then
                                                                    sKeyEnd = sFileText.IndexOf(toIPEnd, currIndex)
                                                                    If sKeyEnd >= currIndex Then
                                                                        sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                                                        binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                                                        sToIP = String.Intern(binDec.Trim)
                                                                        currIndex = sKeyEnd + toIPEnd.Length
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        If currIndex < entryEnd1 Then
                                                            sKeyStart = sFileText.IndexOf(hostNameStart, currIndex)
                                                            If sKeyStart >= currIndex Then
                                                                currIndex = (sKeyStart + hostNameStart.Length)
                                                                If currIndex < entryEnd1 Then
                                                                    sKeyEnd = sFileText.IndexOf(hostNameEnd, currIndex)
                                                                    If sKeyEnd >= currIndex Then
                                                                        sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                                                        binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                                                        sHostName = String.Intern(binDec.Trim)
                                                                        currIndex = sKeyEnd + hostNameEnd.Length
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        ' As in the accept list, an entry needs a from-IP or
                                                        ' a host name; entries that have only a to-IP are
                                                        ' discarded.
                                                        If Not String.Equals(sFrIP, String.Empty) OrElse Not String.Equals(sHostName, String.Empty) Then
                                                            entryCount += 1
                                                            With filePrefs
                                                                ReDim Preserve .refuseList(entryCount)
                                                                .refuseList(entryCount) = New clsAccessList
                                                                With .refuseList(entryCount)
                                                                    .frIP = sFrIP
                                                                    .toIP = sToIP
                                                                    .hostName = sHostName
                                                                End With
                                                            End With
                                                            entryOK = True
                                                        Else
                                                            'Wasn't a valid entry
                                                        End If
                                                        If entryOK = True Then
                                                            If currIndex < entryEnd1 Then
                                                                sKeyStart = sFileText.IndexOf(entryOptStart, currIndex)
                                                                If sKeyStart >= currIndex Then
                                                                    currIndex = (sKeyStart + entryOptStart.Length)
                                                                    If currIndex < entryEnd1 Then
                                                                        sKeyEnd = sFileText.IndexOf(entryOptEnd, currIndex)
                                                                        If sKeyEnd >= currIndex Then
                                                                            sTemp = sFileText.Substring(currIndex, sKeyEnd - currIndex)
                                                                            binDec = modRegOps.Decrypt(sTemp, String.Empty, appPass, sRef)
                                                                            ' Same rule as the accept list: 1 to 3 are kept, any
                                                                            ' other number becomes 0, and non-numeric text
                                                                            ' leaves entryOpt unchanged.
                                                                            If IsNumeric(binDec) Then
                                                                                entryOpt = CInt(binDec)
                                                                                If entryOpt > 0 AndAlso entryOpt <= 3 Then
                                                                                    filePrefs.refuseList(entryCount).entryOpt = entryOpt
                                                                                Else
                                                                                    filePrefs.refuseList(entryCount).entryOpt = 0
                                                                                End If
                                                                            End If
                                                                            currIndex = sKeyEnd + entryOptEnd.Length
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        ' Move past this refuse entry's end marker so the
                                                        ' next pass starts after it.
                                                        currIndex = entryEnd1 + entryEnd.Length
                                                    Else
                                                        endReached = True
                                                    End If
                                                Else
                                                    endReached = True
                                                End If
                                            Else
                                                endReached = True
                                            End If
                                        Else
                                            endReached = True
                                        End If
                                    End While
                                    currIndex = sKeyEnd + refuseListEnd.Length
                                End If
                            End If
                        End If
                    End If
                    ' Reached once the body has been walked, even if optional sections such as the
                    ' flags or either list were absent.
                    allOK = True
                End If
            End If
            'Must be reset each run in case there is a different pass than stored in Windows Registry and user chose
            'not to reset value
            appPass = appPassSaved
            passHint = passHintSaved
            ' On success, accessPrefs is replaced by a new object, so settings from a previously
            ' loaded file do not carry over.
            If allOK = True Then
                accessPrefs = New clsAccessPrefs
                If Not filePrefs Is Nothing Then
                    With filePrefs
                        accessPrefs.acceptListEnable = .acceptListEnable
                        accessPrefs.refuseListEnable = .refuseListEnable
                        ' A list that collected no entries stays Nothing in accessPrefs, and the
                        ' display code below checks for that.
                        If .acceptList Is Nothing Then
                            accessPrefs.acceptList = Nothing
                        Else
                            ' Example: three parsed entries give Length 3, ReDim to upper bound 2,
                            ' and copies for indices 0 to 2, with each string trimmed on the way.
                            entryCount = .acceptList.Length
                            ReDim accessPrefs.acceptList(entryCount - 1)
                            For listStart = 0 To entryCount - 1
                                accessPrefs.acceptList(listStart) = New clsAccessList
                                With .acceptList(listStart)
                                    accessPrefs.acceptList(listStart).frIP = .frIP.Trim
                                    accessPrefs.acceptList(listStart).toIP = .toIP.Trim
                                    accessPrefs.acceptList(listStart).hostName = .hostName.Trim
                                    accessPrefs.acceptList(listStart).entryOpt = .entryOpt
                                End With
                            Next
                        End If
                        ' The refuse list is copied with the same rules as the accept list,
                        ' including the Nothing case and trimming.
                        If .refuseList Is Nothing Then
                            accessPrefs.refuseList = Nothing
                        Else
                            entryCount = .refuseList.Length
                            ReDim accessPrefs.refuseList(entryCount - 1)
                            For listStart = 0 To entryCount - 1
                                accessPrefs.refuseList(listStart) = New clsAccessList
                                With .refuseList(listStart)
                                    accessPrefs.refuseList(listStart).frIP = .frIP.Trim
                                    accessPrefs.refuseList(listStart).toIP = .toIP.Trim
                                    accessPrefs.refuseList(listStart).hostName = .hostName.Trim
                                    accessPrefs.refuseList(listStart).entryOpt = .entryOpt
                                End With
                            Next
                        End If
                    End With
                    ' The checkboxes take the loaded flags directly.
                    cbxEnableAccept.Checked = accessPrefs.acceptListEnable
                    cbxEnableRefuse.Checked = accessPrefs.refuseListEnable
                    Dim acceptItem As ListViewItem
                    ' The view is cleared before filling, so rows from an earlier file disappear
                    ' even when the new list is empty.
                    lvwAcceptList.Items.Clear()
                    If accessPrefs.acceptList Is Nothing Then
                    Else
                        entryCount = accessPrefs.acceptList.Length
                        If entryCount > 0 Then
                            For listStart = 0 To entryCount - 1
                                With accessPrefs.acceptList(listStart)
                                    ' A value of exactly "..." is shown as blank. The assignment
                                    ' also changes the stored entry in accessPrefs, not just the
                                    ' displayed text.
                                    If String.Equals(.frIP, "...") Then .frIP = String.Empty
                                    If String.Equals(.toIP, "...") Then .toIP = String.Empty
                                    acceptItem = New ListViewItem(.frIP)
                                    acceptItem.SubItems.Add(.toIP)
                                    acceptItem.SubItems.Add(.hostName)
                                End With
                                ' Maps the option to its column text: 0 gives "Use IP Only" and 3
                                ' gives "Use Both IP And Host Name". Any other value shows a blank
                                ' cell.
                                Select Case accessPrefs.acceptList(listStart).entryOpt
                                    Case 0
                                        acceptItem.SubItems.Add(showExt)
                                    Case 1
                                        acceptItem.SubItems.Add(hideOne)
                                    Case 2
                                        acceptItem.SubItems.Add(hideFrom)
                                    Case 3
                                        acceptItem.SubItems.Add(hideAll)
                                    Case Else
                                        acceptItem.SubItems.Add(String.Empty)
                                End Select
                                ' BeginUpdate and EndUpdate wrap each single Add, so the view
                                ' redraws once per row.
                                With lvwAcceptList
                                    .BeginUpdate()
                                    .Items.Add(acceptItem)
                                    .EndUpdate()
                                End With
                            Next
                        End If
                    End If
                    ' Selects the first row so the view opens with an item highlighted.
                    If Not accessPrefs.acceptList Is Nothing AndAlso lvwAcceptList.Items.Count > 0 Then
                        lvwAcceptList.Items(0).Selected = True
                    End If
                    ' The refuse view is filled the same way, reusing the acceptItem variable for
                    ' its rows.
                    lvwRefuseList.Items.Clear()
                    If accessPrefs.refuseList Is Nothing Then
                    Else
                        entryCount = accessPrefs.refuseList.Length
                        If entryCount > 0 Then
                            For listStart = 0 To entryCount - 1
                                With accessPrefs.refuseList(listStart)
                                    ' As in the accept view, "..." is blanked both on screen and
                                    ' in the stored refuse entry.
                                    If String.Equals(.frIP, "...") Then .frIP = String.Empty
                                    If String.Equals(.toIP, "...") Then .toIP = String.Empty
                                    acceptItem = New ListViewItem(.frIP)
                                    acceptItem.SubItems.Add(.toIP)
                                    acceptItem.SubItems.Add(.hostName)
                                End With
                                Select Case accessPrefs.refuseList(listStart).entryOpt
                                    Case 0
                                        acceptItem.SubItems.Add(showExt)
                                    Case 1
                                        acceptItem.SubItems.Add(hideOne)
                                    Case 2
                                        acceptItem.SubItems.Add(hideFrom)
                                    Case 3
                                        acceptItem.SubItems.Add(hideAll)
                                    Case Else
                                        acceptItem.SubItems.Add(String.Empty)
                                End Select
                                With lvwRefuseList
                                    .BeginUpdate()
                                    .Items.Add(acceptItem)
                                    .EndUpdate()
                                End With
                            Next
                        End If
                    End If
                    ' Selects the first refuse row when the list has any rows.
                    If Not accessPrefs.refuseList Is Nothing AndAlso lvwRefuseList.Items.Count > 0 Then
                        lvwRefuseList.Items(0).Selected = True
                    End If
                End If
                ' Returned only when the body was parsed. The caller uses this result to decide
                ' whether to move focus.
                Return True
            Else
                ' Reached when the file is missing, empty or only whitespace.
                Return False
            End If
        Catch ex As Exception
            ' Any unexpected error shows a message only when errMsgOn is True. The decrypted
            ' prefix is joined to the exception text, and the saved password and hint are restored
            ' before returning False.
            If errMsgOn = True Then
                Dim errMsg As String = "WQ_^<WBHA\uPxaLZINLzyd;u^bM<oosS^LEq<tiRMuXR<>uvamf;OSv;zuVCQW>=_AqrcXI[]"
                MessageBox.Show(modRegOps.Decrypt(errMsg, String.Empty, String.Empty, errRef) & ex.Message)
            End If
            'Must be reset each run in case there is a different pass than stored in Windows Registry and user chose
            'not to reset value
            appPass = appPassSaved
            passHint = passHintSaved
            Return False
        End Try
    End Function

    'Standard Open popup dialog to get file name to open.
    Private Sub mnuFilOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilOpen.Click
        ' frmFileOpen gathers one path; binDec and sRef hold the encoded text and the reference
        ' passed to each Decrypt call.
        Dim frmFileOpen As New OpenFileDialog, binDec As String, sRef As String
        Try
            With frmFileOpen
                ' The dialog itself refuses paths or files that do not exist, so OpenAccessList
                ' normally receives an existing file.
                .CheckFileExists = True
                .CheckPathExists = True
                ' The extension is appended when the user types a name without one.
                .DefaultExt = ".apl"
                binDec = "et]Mm[grcNUTon=yu^RfXONViAauCaaFQ^CNyrmylW@ZXt_dciV^hf=ZK<SryKXjOnBsikL<zBcA>EAJniZ]b["
                ' Decrypt gives hidden text back as it is; as a filter it throws, and the dialog goes on without one.
                Try
                    .Filter = modRegOps.Decrypt(binDec, String.Empty, String.Empty, sRef)
                Catch exFilter As ArgumentException
                End Try
                ' Selects the first filter entry when a filter was set.
                .FilterIndex = 1
                ' Browsing starts in the process's current working directory, which can change
                ' while the program runs.
                .InitialDirectory = System.Environment.CurrentDirectory
                .Multiselect = False
                binDec = "[jOlnOTajzUURdZgKs@raE@DeKTHXm?WwE=Y`]z["
                ' The dialog title is the decrypted form of the literal above.
                .Title = modRegOps.Decrypt(binDec, String.Empty, String.Empty, sRef)
                .ValidateNames = True
            End With
            ' Only OK leads to loading. On Cancel the form and its lists are left as they were.
            If frmFileOpen.ShowDialog = DialogResult.OK Then
                ' A False result leaves focus where it was; any message comes from OpenAccessList
                ' itself.
                If OpenAccessList(frmFileOpen.FileName) Then
                    ' Focus moves to OK only when the button is both visible and enabled, because
                    ' focusing a hidden or disabled control has no useful effect.
                    If btnOK.Visible = True AndAlso btnOK.Enabled = True Then btnOK.Focus()
                End If
            End If
        Catch ex As Exception
            ' Errors while setting up or showing the dialog are reported only when errMsgOn is
            ' True, with a decrypted prefix joined to the exception text.
            If errMsgOn = True Then
                Dim errRef As String
                Dim errMsg As String = ";ww>zMIf_XrksdK;pxv\A]BW>A?rjoziGQKu_FB`tjJaVm<VKNdWkW]]=C=wh?W`^MORhizfG]L["
                MessageBox.Show(modRegOps.Decrypt(errMsg, String.Empty, String.Empty, errRef) & ex.Message)
            End If
        End Try
    End Sub

#End Region

End Class
