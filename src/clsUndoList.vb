Option Strict On
Option Explicit On
''' <summary>
''' Undo history kept as an array of UndoEntry. Entry 0 holds a full text snapshot, and each later
''' entry is a delta: replacement text, the zero-based position where it goes, and how many old
''' characters it replaces. GetUndoElement rebuilds the text at any index by replaying deltas over
''' entry 0. UpdateUndoList diffs new text against that rebuilt text, appends the next delta and
''' keeps the list at 100 entries or fewer.
''' </summary>
Friend Class clsUndoList
    ''' <summary>
    ''' Exposes the live array itself, so writing through it changes the list directly.
    ''' </summary>
    Friend Property entry() As UndoEntry()
        Get
            Return mEntry
        End Get
        Set(ByVal value As UndoEntry())
            mEntry = value
        End Set
    End Property

    ''' <summary>
    ''' The getter turns a stored index at or past length into -1 and keeps it, so an index left
    ''' over after the list shrank reads as -1; e.g. a stored 5 with 3 entries becomes -1. A
    ''' negative value is returned as is.
    ''' </summary>
    Friend Property currentIndex() As Integer
        Get
            ' Zero index
            If mCurrentIndex < Me.length Then
                Return mCurrentIndex
            End If

            mCurrentIndex = -1

            Return -1
        End Get
        Set(ByVal value As Integer)
            ' Zero index
            If value < Me.length Then
                mCurrentIndex = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 rather than failing when the array was never created or was cleared to Nothing.
    ''' </summary>
    Friend ReadOnly Property length() As Integer
        Get
            If mEntry Is Nothing Then
                Return 0
            End If
            Return mEntry.Length
        End Get
    End Property

    Private mEntry() As UndoEntry
    Private mCurrentIndex As Integer
    Private mLength As Integer

    ' ======================================================================
    ' Name: 	CopyList
    ' 
    ' Abstract:	Copies an undo list.
    ' 
    ' Inputs:	toList As clsUndoList
    '           - Destination list.
    '
    '           frList As clsUndoList
    '           - Source list.
    '
    Friend Sub CopyList(ByVal toList As clsUndoList, ByVal frList As clsUndoList)
        ' Any exception ends the copy quietly, leaving whatever was already copied.
        Try
            Dim iInd As Integer
            If frList Is Nothing Then
                toList = Nothing
                Exit Sub
            End If

            If toList Is Nothing Then toList = New clsUndoList
            Dim iLen As Integer = frList.length

            If iLen > 0 Then
                ' Each destination slot gets a new UndoEntry filled field by field instead of
                ' sharing the source's entry objects.
                ReDim toList.entry(iLen - 1)

                For iInd = 0 To iLen - 1
                    toList.entry(iInd) = New UndoEntry
                    CopyEntry(toList.entry(iInd), frList.entry(iInd))
                Next iInd
            Else
                toList.entry = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub

    ' ======================================================================
    ' Name: 	CopyEntry
    ' 
    ' Abstract:	Copies an undo entry.
    ' 
    ' Inputs:   toEntry As UndoEntry
    '           - Destination entry.
    '
    '           frEntry As UndoEntry
    '           - Source entry.
    '
    Friend Sub CopyEntry(ByVal toEntry As UndoEntry, ByVal frEntry As UndoEntry)
        ' Copies all six fields into the existing destination instead of replacing it; a Nothing
        ' argument throws, and every shown caller runs this inside a Try.
        With toEntry
            .textStr = frEntry.textStr
            .selStart = frEntry.selStart
            .selLength = frEntry.selLength
            .replaceStrPos = frEntry.replaceStrPos
            .replaceStrLen = frEntry.replaceStrLen
            .selLock = frEntry.selLock
        End With
    End Sub

    Friend Sub Add(ByVal element As UndoEntry)
        Try
            Dim iLen As Integer = Me.length
            ' Grows the array by one and fills the new last slot with a copy of element, so the
            ' caller's object is never stored; e.g. 3 entries become 4, with the copy at index 3.
            If iLen > 0 Then
                ReDim Preserve entry(iLen)
                entry(iLen) = New UndoEntry
                Me.CopyEntry(mEntry(iLen), element)
            Else
                ' On an empty list the element becomes entry 0, which GetUndoElement treats as the
                ' base text.
                ReDim mEntry(0)
                mEntry(0) = New UndoEntry
                Me.CopyEntry(mEntry(0), element)
            End If

        Catch ex As Exception
        End Try
    End Sub

    Friend Sub Remove(ByVal iIndex As Integer)
        Try
            Dim iLen As Integer = Me.length

            ' An out-of-range index, including any index on an empty list, leaves the list
            ' unchanged.
            If (iIndex >= 0 AndAlso iIndex < iLen) Then
                Dim iInd As Integer
                Dim iNdx As Integer = -1
                Dim newEntry() As UndoEntry

                ' Copies every entry except iIndex into a temporary array; e.g. removing index 1
                ' from 3 entries puts copies of 0 and 2 in slots 0 and 1, leaving iNdx at 1.
                For iInd = 0 To iLen - 1
                    If iInd <> iIndex Then
                        iNdx += 1
                        ReDim Preserve newEntry(iNdx)

                        newEntry(iNdx) = New UndoEntry
                        Me.CopyEntry(newEntry(iNdx), entry(iInd))
                    End If
                Next iInd

                ' The survivors are copied back into a resized array; removing the only entry
                ' leaves iNdx at -1 and clears the array.
                If iNdx >= 0 Then
                    ReDim entry(iNdx)

                    For iInd = 0 To iNdx
                        entry(iInd) = New UndoEntry
                        Me.CopyEntry(entry(iInd), newEntry(iInd))
                    Next iInd
                Else
                    mEntry = Nothing
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    Friend Sub Insert(ByVal element As UndoEntry, ByVal iIndex As Integer, Optional ByVal afterIndex As Boolean = False)
        Try
            Dim iLen As Integer = Me.length

            ' Only an existing position is accepted, so nothing can be inserted into an empty list
            ' or past the last entry; Add covers appending.
            If (iIndex >= 0 AndAlso iIndex < iLen) Then
                Dim iInd As Integer
                Dim iNdx As Integer = -1
                Dim newEntry() As UndoEntry

                For iInd = 0 To iLen - 1
                    ' At iIndex the element goes before the existing entry, or after it when
                    ' afterIndex is True; e.g. with 2 entries, Insert(e, 1) gives [0, e, 1] and
                    ' Insert(e, 1, True) gives [0, 1, e].
                    If iInd = iIndex Then
                        If afterIndex Then
                            iNdx += 1
                            ReDim Preserve newEntry(iNdx)

                            newEntry(iNdx) = New UndoEntry
                            Me.CopyEntry(newEntry(iNdx), entry(iInd))

                            iNdx += 1
                            ReDim Preserve newEntry(iNdx)

                            newEntry(iNdx) = New UndoEntry
                            Me.CopyEntry(newEntry(iNdx), element)
                        Else
                            iNdx += 1
                            ReDim Preserve newEntry(iNdx)

                            newEntry(iNdx) = New UndoEntry
                            Me.CopyEntry(newEntry(iNdx), element)

                            iNdx += 1
                            ReDim Preserve newEntry(iNdx)

                            newEntry(iNdx) = New UndoEntry
                            Me.CopyEntry(newEntry(iNdx), entry(iInd))
                        End If
                    Else
                        iNdx += 1
                        ReDim Preserve newEntry(iNdx)

                        newEntry(iNdx) = New UndoEntry
                        Me.CopyEntry(newEntry(iNdx), entry(iInd))
                    End If
                Next iInd

                If iNdx >= 0 Then
                    ReDim entry(iNdx)

                    For iInd = 0 To iNdx
                        entry(iInd) = New UndoEntry
                        Me.CopyEntry(entry(iInd), newEntry(iInd))
                    Next iInd
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' ======================================================================
    ' Name: 	UpdateUndoList
    ' 
    ' Abstract:	Compares the current and the most recent undo list entries.
    '           If there are changes, update both the undo list and string. 
    ' 
    ' Inputs:	element As UndoEntry
    '           - Most recent undo list entry.
    '
    '           iListIndex As Integer
    '           - Index that indicates the position in the undo list.
    '
    Friend Function UpdateUndoList(ByRef element As UndoEntry, _
                                   ByRef iListIndex As Integer) As Boolean
        ' Returns True only when a new delta was stored and moves iListIndex to it. Unchanged
        ' text, an index outside the list, or any exception returns False.
        Try
            Dim elemCurr As UndoEntry
            Dim i As Integer
            Dim iLen As Integer = Me.length
            Dim iLast1 As Integer
            Dim iLast2 As Integer
            Dim iStartPos As Integer
            Dim iStrLen As Integer
            Dim iChanges As Integer
            Dim iFrChanges As Integer
            Dim iToChanges As Integer
            Dim iIndentCnt As Integer
            Dim sRepStr As String
            Dim sToStr As String
            Dim sFr1Char As String
            Dim sFr2Char As String
            Dim sFrStr As String

            If iLen = 0 Then
                Return False
            End If

            If iListIndex >= iLen Then
                Return False
            End If

            ' Areas that have changed in current undo element
            If Me.GetUndoElement(elemCurr, iListIndex) = False Then
                Return False
            Else
                ' Find out if text has changed
                sFrStr = elemCurr.textStr
                sToStr = element.textStr

                If sFrStr.Length = sToStr.Length Then

                    ' Strings are same
                    If String.Equals(sFrStr, sToStr) = True Then
                        Return False
                    End If
                End If
            End If

            ' New replacement string 
            sRepStr = String.Empty

            ' Locate start postion of replacement
            iStartPos = 0

            ' Location of last change
            iLast1 = 0

            ' The diff yields iIndentCnt (zero-based start of the change in the old text),
            ' iChanges (old characters replaced) and sRepStr (text inserted). GetUndoElement
            ' applies them as old prefix of iIndentCnt characters, then sRepStr, then the old text
            ' after iIndentCnt + iChanges.
            iIndentCnt = 0
            iChanges = 0

            If sFrStr.Length > 0 Then
                iFrChanges = sFrStr.Length

                If sToStr.Length > 0 Then
                    iToChanges = sToStr.Length

                    ' Same length: the first and last differing characters bound the span. E.g.
                    ' "abcde" to "abXYe" gives 1-based start 3 and last 4, so position 2, 2
                    ' characters, replacement "XY".
                    If iFrChanges = iToChanges Then
                        iStartPos = 1
                        For i = 1 To iFrChanges
                            sFr1Char = sFrStr.Substring(i - 1, 1)
                            sFr2Char = sToStr.Substring(i - 1, 1)

                            If sFr1Char.Length <> sFr2Char.Length OrElse String.Equals(sFr1Char, sFr2Char) = False Then
                                iIndentCnt = i - 1
                                iStartPos = i
                                Exit For
                            End If
                        Next
                        For i = iFrChanges To 1 Step -1
                            If i >= iStartPos Then
                                sFr1Char = sFrStr.Substring(i - 1, 1)
                                sFr2Char = sToStr.Substring(i - 1, 1)

                                If sFr1Char.Length = sFr2Char.Length AndAlso String.Equals(sFr1Char, sFr2Char) Then
                                Else
                                    iLast1 = i
                                    Exit For
                                End If
                            Else
                                iLast1 = iStartPos - 1
                            End If
                        Next
                        iChanges = iLast1 - iStartPos + 1
                        sRepStr = sToStr.Substring(iStartPos - 1, iChanges)
                    ElseIf iFrChanges < iToChanges Then
                        ' iLast2 is the 1-based position of the whole old text inside the new
                        ' text, or 0 if it is absent.
                        iLast2 = sToStr.IndexOf(sFrStr) + 1

                        If iLast2 > 0 Then
                            ' Old text at the start means characters were appended; e.g. "abc" to
                            ' "abcde" stores position 3, length 0, "de".
                            If iLast2 = 1 Then
                                iIndentCnt = iFrChanges
                                sRepStr = sToStr.Substring(iFrChanges, iToChanges - iFrChanges)
                            ElseIf iLast2 = (iToChanges - iFrChanges) + 1 Then
                                ' Old text at the end means a prefix was added at position 0; e.g.
                                ' "abc" to "xyabc" gives iLast2 3 and replacement "xy".
                                sRepStr = sToStr.Substring(0, iLast2 - 1)
                            Else
                                ' Old text found in the middle becomes a full replacement: the
                                ' whole new text at 0, replacing all old characters.
                                sRepStr = sToStr
                                iChanges = iFrChanges
                            End If
                        Else
                            ' No containment: find the common prefix, then compare suffixes with
                            ' each new character offset by the growth iStrLen.
                            iStartPos = 1
                            For i = 1 To iFrChanges
                                sFr1Char = sFrStr.Substring(i - 1, 1)
                                sFr2Char = sToStr.Substring(i - 1, 1)

                                If sFr1Char.Length <> sFr2Char.Length OrElse String.Equals(sFr1Char, sFr2Char) = False Then
                                    iIndentCnt = i - 1
                                    iStartPos = i
                                    Exit For
                                End If
                            Next
                            iStrLen = iToChanges - iFrChanges
                            For i = iFrChanges To 1 Step -1
                                If i >= iStartPos Then
                                    sFr1Char = sFrStr.Substring(i - 1, 1)
                                    sFr2Char = sToStr.Substring(i + iStrLen - 1, 1)

                                    If sFr1Char.Length = sFr2Char.Length AndAlso String.Equals(sFr1Char, sFr2Char) Then
                                    Else
                                        iLast1 = i
                                        Exit For
                                    End If
                                Else
                                    ' With a common prefix, a suffix scan that reaches below it
                                    ' leaves an empty old span: iChanges 0 and an insertion of
                                    ' iStrLen characters.
                                    If iStartPos > 1 Then
                                        iLast1 = iStartPos - 1
                                    Else
                                        iLast1 = 1
                                    End If
                                End If
                            Next i

                            ' E.g. "abcd" to "aXYZd": start 2, growth 1, last changed old
                            ' character 3, so "bc" is replaced by "XYZ" at position 1.
                            iChanges = iLast1 - iStartPos + 1
                            sRepStr = sToStr.Substring(iStartPos - 1, iLast1 + iStrLen - iStartPos + 1)
                        End If
                    Else
                        ' Text shrank; iLast2 is now the 1-based position of the new text inside
                        ' the old text.
                        iLast2 = sFrStr.IndexOf(sToStr) + 1

                        If iLast2 > 0 Then
                            ' Text removed
                            If iLast2 = 1 Then
                                ' New text at the start means the tail was deleted; e.g. "abcde"
                                ' to "abc" removes 2 characters at position 3.
                                iIndentCnt = iToChanges
                                iChanges = iFrChanges - iToChanges

                            ElseIf iLast2 = (iFrChanges - iToChanges) + 1 Then
                                ' New text at the end means a prefix was deleted; e.g. "xyabc" to
                                ' "abc" removes 2 characters at 0.
                                iChanges = iLast2 - 1

                            Else
                                sRepStr = sToStr
                                iChanges = iFrChanges
                            End If
                        Else
                            ' Mirror of the growth case, offsetting each old character by the
                            ' shrink amount during the suffix scan.
                            iStartPos = 1
                            For i = 1 To iToChanges
                                sFr1Char = sFrStr.Substring(i - 1, 1)
                                sFr2Char = sToStr.Substring(i - 1, 1)

                                If sFr1Char.Length <> sFr2Char.Length OrElse String.Equals(sFr2Char, sFr1Char) = False Then
                                    iIndentCnt = i - 1
                                    iStartPos = i
                                    Exit For
                                End If
                            Next

                            iStrLen = iFrChanges - iToChanges

                            For i = iToChanges To 1 Step -1
                                If i >= iStartPos Then
                                    sFr1Char = sFrStr.Substring(i + iStrLen - 1, 1)
                                    sFr2Char = sToStr.Substring(i - 1, 1)

                                    If sFr1Char.Length = sFr2Char.Length AndAlso String.Equals(sFr2Char, sFr1Char) Then
                                    Else
                                        iLast1 = i
                                        Exit For
                                    End If
                                Else
                                    If iStartPos > 1 Then
                                        iLast1 = iStartPos - 1
                                    Else
                                        iLast1 = 1
                                    End If
                                End If
                            Next
                            ' E.g. "aXYZd" to "abcd": start 2, shrink 1, last changed new
                            ' character 3, so "XYZ" is removed and "bc" inserted at position 1.
                            iChanges = iLast1 + iStrLen - iStartPos + 1
                            sRepStr = sToStr.Substring(iStartPos - 1, iLast1 - iStartPos + 1)
                        End If
                    End If
                Else
                    ' Empty new text deletes every old character from position 0.
                    sRepStr = String.Empty
                    iChanges = iFrChanges
                End If
            Else
                ' Empty old text inserts the whole new text at position 0, replacing nothing.
                sRepStr = sToStr
            End If

            ' Update Undo Entry List
            Dim elemNew As New UndoEntry
            ' The delta keeps the caller's selection but its own text, position and length;
            ' selLock stays at its default.
            With elemNew
                .selStart = element.selStart
                .selLength = element.selLength
                .textStr = sRepStr
                .replaceStrPos = iIndentCnt
                .replaceStrLen = iChanges
            End With

            ' The delta goes at iListIndex + 1, and the array is sized to end there, so any
            ' entries past the current index are dropped.
            If iListIndex < 99 Then
                ' Append Undo Element if list is less than 100
                Dim iSelLen As Integer = iListIndex + 1
                ReDim Preserve entry(iSelLen)

                ' Add new entry 
                entry(iSelLen) = elemNew
                iListIndex = iSelLen
            Else
                ' Need to pop the list, maximum of 100 units
                Dim newList As clsUndoList
                ' At index 99 or higher, the text rebuilt at index 1 becomes the new base at 0,
                ' entries 2 to 99 move down one, and the new delta fills 99, giving 100 entries.
                newList = New clsUndoList
                ReDim newList.entry(99)

                If Me.GetUndoElement(elemCurr, 1) Then
                    newList.entry(0) = elemCurr

                    For i = 2 To 99
                        newList.entry(i - 1) = entry(i)
                    Next

                    ' Add new entry 
                    newList.entry(99) = elemNew

                    ReDim entry(99)

                    For i = 0 To 99
                        entry(i) = New UndoEntry
                        Me.CopyEntry(entry(i), newList.entry(i))
                    Next

                    iListIndex = 99
                Else
                    Return False
                End If
            End If
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the complete text at iListIndex. Index 0 returns the stored snapshot; higher
    ''' indexes apply deltas 1 through iListIndex in order to entry 0's text. An empty list, an
    ''' out-of-range index or an exception returns False, and iListIndex is only read.
    ''' </summary>
    Friend Function GetUndoElement(ByRef element As UndoEntry, ByRef iListIndex As Integer) As Boolean
        Try
            Dim iLen As Integer = Me.length
            If iLen < 1 Then Return False
            If iListIndex < 0 OrElse iListIndex >= iLen Then Return False

            Dim sTxtStr As String
            Dim sNewStr As String

            Dim iChanges As Integer

            If iListIndex > 0 Then
                Dim sRemStr As String
                Dim sAddStr As String
                Dim iPos As Integer
                Dim iLen2 As Integer
                Dim iEndPos As Integer

                If entry(0) Is Nothing = False Then
                    sNewStr = entry(0).textStr
                End If

                For iChanges = 1 To iListIndex
                    ' Execute entry
                    If entry(iChanges) Is Nothing = False Then
                        sAddStr = String.Empty
                        sRemStr = String.Empty

                        sTxtStr = entry(iChanges).textStr
                        iPos = entry(iChanges).replaceStrPos
                        iLen2 = entry(iChanges).replaceStrLen

                        ' Remove characters from original string
                        If iPos < 0 Then iPos = 0
                        If iLen2 < 0 Then iLen2 = 0
                        ' Positions are clamped into the current text, and a position past the end
                        ' becomes an append; e.g. position 5 on "abc" becomes 3 with length 0.
                        If iPos > sNewStr.Length Then
                            iPos = sNewStr.Length
                            iLen2 = 0
                        End If
                        ' A removal running past the end is cut back to delete to the end; e.g.
                        ' position 1, length 5 on "abc" keeps only "a" before the inserted text.
                        If iPos + iLen2 > sNewStr.Length Then iLen2 = sNewStr.Length - iPos + 1

                        ' The result is the kept prefix, the delta text, then what follows the
                        ' replaced span; e.g. "abcde" with position 2, length 2 and "XY" gives
                        ' "ab" + "XY" + "e".
                        If iPos > 0 Then
                            sAddStr = sNewStr.Substring(0, iPos)
                        End If

                        If iLen2 > 0 Then
                            iEndPos = iPos + iLen2
                            If iEndPos < sNewStr.Length Then
                                sRemStr = sNewStr.Substring(iEndPos, sNewStr.Length - iEndPos)
                            End If
                        ElseIf iPos < sNewStr.Length Then
                            ' With nothing removed, this is a pure insertion, so everything from
                            ' iPos on is kept.
                            sRemStr = sNewStr.Substring(iPos, sNewStr.Length - iPos)
                        End If

                        Dim whole As New System.Text.StringBuilder
                        With whole
                            .Append(sAddStr)
                            .Append(sTxtStr)
                            .Append(sRemStr)
                        End With

                        sNewStr = whole.ToString
                    End If
                Next iChanges

                sTxtStr = sNewStr
            Else
                If entry(iListIndex) Is Nothing = False Then
                    sTxtStr = entry(iListIndex).textStr
                End If
            End If

            ' The result takes the selection of the entry at iListIndex but zero position and
            ' length, so it reads as a full snapshot; if that entry is Nothing, element becomes
            ' Nothing and True is still returned.
            If entry(iListIndex) Is Nothing = False Then
                element = New UndoEntry
                With element
                    .textStr = sTxtStr
                    .selStart = entry(iListIndex).selStart
                    .selLength = entry(iListIndex).selLength
                    .replaceStrPos = 0
                    .replaceStrLen = 0
                End With
            Else
                element = Nothing
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
