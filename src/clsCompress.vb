''' <summary>
''' The private fields hold the packed message between Compress and Decompress. Binary serialization
''' writes them by name, so renaming or retyping them changes the stored form.
''' </summary>
<Serializable()> Friend Class clsCompress

    ' Internal declarations
    Private mCompHeader As String
    Private mCompStrLen As Integer
    Private mCompCharCount As Integer
    Private mCompList() As clsCompTable
    Private mCompArray() As Byte

    ''' <summary>
    ''' Never returns Nothing, so an instance that was never filled yields an empty header.
    ''' </summary>
    Private Property compHeader() As String
        Get
            ' If compHeader is null return empty string value
            If mCompHeader Is Nothing Then
                mCompHeader = String.Empty
            End If

            compHeader = mCompHeader
        End Get
        Set(ByVal Value As String)
            ' Return empty string value if value is null
            If Value Is Nothing Then
                mCompHeader = String.Empty
            Else
                ' Otherwise return value
                mCompHeader = Value
            End If
        End Set
    End Property

    Private Property compStrLen() As Integer
        Get
            ' Return string length value
            compStrLen = mCompStrLen
        End Get
        Set(ByVal Value As Integer)
            ' Set string length value
            mCompStrLen = Value
        End Set
    End Property

    Private Property compCharCount() As Integer
        Get
            ' Return compressed character count value
            compCharCount = mCompCharCount
        End Get
        Set(ByVal Value As Integer)
            ' Set compressed character count value
            mCompCharCount = Value
        End Set
    End Property

    Private Property compList() As clsCompTable()
        Get
            ' Return compression table array value
            compList = mCompList
        End Get
        Set(ByVal Value As clsCompTable())
            ' Set compression table array value
            mCompList = Value
        End Set
    End Property

    Private Property compArray() As Byte()
        Get
            ' Return compression byte array
            compArray = mCompArray
        End Get
        Set(ByVal Value As Byte())
            ' Set compression byte array
            mCompArray = Value
        End Set
    End Property

    Friend Sub Compress(ByVal sInStr As String, ByVal sPass As String)

        Dim sOutStrAry() As Byte, sAscChar As Byte, sEncStr As String, cKey As String
        Dim cTable As clsCompTable()
        Dim iOutByteLen As Integer, iVal As Integer, iLenInStr As Integer, iGetChar As Integer
        Dim iGetPos As Integer, iGetLen As Integer, iPosIndex As Integer
        Dim iCompStrLen As Integer, iByteIndex As Integer
        Dim sCompStr As New System.Text.StringBuilder
        Dim sPosStr As System.Text.StringBuilder
        Dim sMyCompStr As String
        Dim iVal2 As Integer
        Dim sMyRetStr As String
        Dim sEncErr As String

        ' Any exception is swallowed, so a failed call leaves the fields holding whatever they had
        ' before the failing step.
        Try

            ' Get the length of the input string
            iLenInStr = sInStr.Length
            If iLenInStr = 0 Then compHeader = "Error: Input string is empty"

            ' Set the initial position count
            iPosIndex = 0

            ' Create initial character Occurrences table loop
            For iVal = 0 To iLenInStr - 1
                iGetChar = AscW(sInStr.Substring(iVal, 1))
                If iPosIndex > 0 Then
                    iGetPos = -1
                    ' Search for the character in the Occurrences table
                    BinSearchCompList(cTable, iGetChar, 0, iPosIndex - 1, iGetPos)
                    If iGetPos >= 0 Then
                        ' Increment the occurrence count of the table element
                        cTable(iGetPos).occurrence += 1
                    Else
                        ' Increase element index size
                        ReDim Preserve cTable(iPosIndex)
                        cTable(iPosIndex) = New clsCompTable
                        cTable(iPosIndex).charValue = iGetChar
                        cTable(iPosIndex).occurrence = 1
                        ' Sort the Occurrences table
                        QuickSortCompList(cTable, 0, iPosIndex, 2, True)
                        iPosIndex += 1
                    End If
                Else
                    ' Set the Occurrences table initial size
                    iPosIndex = 1
                    ' The first character starts the table, so no search is made while the table
                    ' is empty.
                    ReDim cTable(0)
                    cTable(0) = New clsCompTable
                    cTable(0).charValue = iGetChar
                    cTable(0).occurrence = 1
                End If
            Next                                ' Next Occurrences table creation element

            ' Sort the Occurrences table
            QuickSortCompList(cTable, 0, iPosIndex - 1, 3, False)

            ' Set the order value of the Occurrences table
            For iVal = 0 To iPosIndex - 1
                ' Rank 0 goes to the most frequent character, so it gets the shortest code.
                ' Characters with equal counts are ranked in whatever order the sort leaves them;
                ' the table is stored with the data, so decoding does not depend on that order.
                cTable(iVal).orderValue = iVal
            Next

            ' Sort the Occurrences table
            QuickSortCompList(cTable, 0, iPosIndex - 1, 2, True)

            ' Set the compressed character count
            iGetLen = 0

            ' Set compressed string
            For iVal = 0 To iLenInStr - 1
                iGetChar = AscW(sInStr.Substring(iVal, 1))

                iGetPos = -1
                ' Search for the character in the Occurrences table
                BinSearchCompList(cTable, iGetChar, 0, iPosIndex - 1, iGetPos)

                ' Set the string to replace the character with
                sPosStr = New System.Text.StringBuilder
                With cTable(iGetPos)
                    ' A code is a run of orderValue zeros closed by a one, except the last rank,
                    ' whose zeros alone end the code. With three distinct characters: rank 0 is 1,
                    ' rank 1 is 01, rank 2 is 00.
                    If .orderValue > 0 AndAlso .orderValue <= iPosIndex - 1 Then
                        ' Create the off byte pattern
                        For iVal2 = 1 To .orderValue
                            sPosStr.Append("0")
                        Next
                        ' Create the on byte pattern
                        If .orderValue < iPosIndex - 1 Then
                            sPosStr.Append("1")
                        End If
                    ElseIf .orderValue = 0 Then
                        ' Create the initial on byte pattern
                        sPosStr = New System.Text.StringBuilder
                        sPosStr.Append("1")
                    End If
                End With

                If sPosStr.Length > 0 Then
                    ' Increment the compressed character count
                    iGetLen += 1
                    ' Append the pattern to the compressed string
                    sCompStr.Append(sPosStr.ToString)
                End If
            Next

            ' Get the computed output length
            sMyCompStr = sCompStr.ToString
            iCompStrLen = sMyCompStr.Length
            If iCompStrLen = 0 Then
                compHeader = "Error: Nothing to compress"
            End If
            ' Bytes needed is the bit count rounded up to a whole byte, e.g. 13 bits give 2 bytes.
            iOutByteLen = iCompStrLen \ 8
            If (iCompStrLen Mod 8) <> 0 Then
                iOutByteLen += 1
            End If

            ' Get the physical size of the byte array
            ReDim sOutStrAry(iOutByteLen - 1)

            ' Set the byte array initial index
            iByteIndex = -1

            ' Set the encoded string value
            sEncStr = String.Empty

            ' Translate the compressed byte string to binary values
            For iVal = 1 To iCompStrLen
                sAscChar = Asc(sMyCompStr.Substring(iVal - 1, 1))
                sEncStr &= Chr(sAscChar)
                ' Bits are packed eight at a time, first bit as the highest. A final short group
                ' is padded on the right with zeros, e.g. 1011 becomes 10110000 = 176.
                If ((iVal Mod 8) = 0) OrElse iVal = iCompStrLen Then
                    ' Increment index pointer
                    iByteIndex += 1
                    If sEncStr.Length = 8 Then
                        sMyRetStr = BinToAsc(sEncStr)
                        ' BinToAsc returns an empty string on bad input; this check then leaves
                        ' that byte at zero.
                        If IsNumeric(sMyRetStr) Then
                            sOutStrAry(iByteIndex) = CInt(sMyRetStr)
                        End If
                    Else
                        ' Zero fill the buffer that has numbers < 8
                        For iVal2 = 1 To 8 - sEncStr.Length
                            sEncStr &= "0"
                        Next
                        sMyRetStr = BinToAsc(sEncStr)
                        ' Zero fill the remaining array segment
                        If IsNumeric(sMyRetStr) Then
                            sOutStrAry(iByteIndex) = CInt(sMyRetStr)
                        End If
                    End If
                    sEncStr = String.Empty
                End If
            Next

            ' Return the encoded password
            cKey = "LDCompress" & sPass
            ' Decompress decrypts this header and compares it with the same key prefix joined to
            ' the password it is given.
            sMyRetStr = Encrypt(cKey, String.Empty, String.Empty, sEncErr)

            compHeader = sMyRetStr
            ' Both counts are needed to decode: without them the zero padding in the last byte
            ' would be read as code bits.
            compCharCount = iGetLen
            compStrLen = iCompStrLen

            ' Sort the compression table
            QuickSortCompList(cTable, 0, iPosIndex - 1, 1, True)

            ' Set the compressed table
            ReDim compList(iPosIndex - 1)

            ' After the sort on orderValue, index i of the stored table holds the character of
            ' rank i. Decompress looks characters up by that index, so this order must be kept.
            compList = cTable

            ' Set the compressed array
            ReDim compArray(iOutByteLen - 1)

            compArray = sOutStrAry

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the restored text. Returns String.Empty when the header, password or stored data
    ''' fail a check, and Nothing when the bit string is empty or an exception is caught.
    ''' </summary>
    Friend Function Decompress(ByVal pass As String) As String

        Dim sInStrAry() As Byte, sAscChar As Byte, cTable() As clsCompTable
        Dim iVal As Integer, iCharLen As Integer, iOutLen As Integer, iLoop As Integer
        Dim iOutLoop As Integer, iCountPos As Integer
        Dim sOutStr As System.Text.StringBuilder
        Dim sValue As String
        Dim sCompStr As String
        Dim sBinStrVal As String, sRetStr As String
        Dim sCPass As String
        Dim sCKey As String
        Dim sMyRetStr As String
        Dim sDecErr As String

        Try
            sMyRetStr = compHeader

            ' Decrypt the header
            sCPass = Decrypt(sMyRetStr, String.Empty, String.Empty, sDecErr)

            ' Check for valid password value
            If sCPass.Length < 10 Then
                Return String.Empty
            End If

            ' Check for valid key
            sCKey = sCPass.Substring(0, 10)
            ' The first ten characters must equal the fixed key prefix; the length check above
            ' keeps Substring(0, 10) from throwing.
            If Not String.Equals(sCKey, "LDCompress") Then
                Return String.Empty
            End If

            ' Check for valid password
            If Not String.Equals(sCPass, sCKey & pass) Then
                Return String.Empty
            End If

            ' Get the compressed character count
            iCharLen = compCharCount

            ' Check for valid table reference
            If compList Is Nothing Then
                Return String.Empty
            End If
            ' Get the table data array size and reference
            iOutLen = compList.Length
            ReDim cTable(iOutLen - 1)
            cTable = compList

            ' Check for valid byte array
            If compArray Is Nothing Then
                Return String.Empty
            End If

            ' Get the input byte array size and reference
            iVal = compArray.Length
            ReDim sInStrAry(iVal - 1)
            sInStrAry = compArray

            ' Set up StringBuffer for the input string
            sOutStr = New System.Text.StringBuilder

            ' Translate the byte array to binary values
            For iLoop = 0 To iVal - 1
                ' AscToBin always gives eight characters, high bit first, matching the order
                ' Compress packed them.
                sBinStrVal = AscToBin(sInStrAry(iLoop))
                sOutStr.Append(sBinStrVal)
            Next

            ' Check for valid string length
            If sOutStr.Length = 0 Then Exit Function

            ' Set local variable values
            sCompStr = sOutStr.ToString
            iLoop = 0
            iOutLoop = 0
            iCountPos = 0

            ' Set up StringBuffer for the output string
            sOutStr = New System.Text.StringBuilder

            ' Get the uncompressed string
            Do Until iOutLoop >= compStrLen OrElse iLoop >= iCharLen
                ' Decoding stops at the stored bit count or once compCharCount characters are out,
                ' so the zero padding in the last byte is never decoded.
                sAscChar = Asc(sCompStr.Substring(iOutLoop, 1))
                sValue = Chr(sAscChar)
                If String.Equals(sValue, "0") Then
                    iCountPos += 1

                    ' Decompress string
                    If iCountPos = iOutLen - 1 Then
                        ' Reaching iOutLen - 1 zeros means the last-rank code, which has no
                        ' closing one. With three entries, 00 decodes to cTable(2).
                        iLoop += 1
                        sOutStr.Append(ChrW(cTable(iOutLen - 1).charValue))
                        iCountPos = 0
                    End If
                ElseIf String.Equals(sValue, "1") Then
                    ' A one closes the code: the zeros counted before it equal the rank, and rank
                    ' equals index in the table, so 01 gives cTable(1).
                    iCountPos += 1
                    iLoop += 1
                    ' Decompress string
                    sOutStr.Append(ChrW(cTable(iCountPos - 1).charValue))
                    iCountPos = 0
                End If
                iOutLoop += 1
            Loop

            ' Convert the string buffer to the output string
            sRetStr = sOutStr.ToString

            Return sRetStr

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Sorts compList in place between iFirst and iLast. iSortField chooses the key: 1 orderValue,
    ''' 2 charValue, 3 occurrence. The pivot is the middle element, and entries with equal keys may
    ''' change order. An exception stops the sort and is swallowed, leaving the range partly sorted.
    ''' </summary>
    Private Sub QuickSortCompList(ByRef compList() As clsCompTable, ByVal iFirst As Integer, _
        ByVal iLast As Integer, ByVal iSortField As Integer, ByVal bAscending As Boolean)

        Dim j As Integer, k As Integer, sTemp As clsCompTable

        Try
            Dim iPivot As Integer

            ' Quick sort compression list subroutine
            j = iFirst
            k = iLast
            Select Case iSortField
                Case 1
                    iPivot = compList((iFirst + iLast) \ 2).orderValue
                    If bAscending Then
                        Do
                            Do While compList(j).orderValue < iPivot
                                j += 1
                            Loop

                            Do While compList(k).orderValue > iPivot
                                k -= 1
                            Loop

                            ' Swap and step past both entries. The outer loop ends once the
                            ' indexes cross, and the two sides are then sorted separately.
                            If j <= k Then
                                sTemp = compList(j)
                                compList(j) = compList(k)
                                compList(k) = sTemp
                                j += 1
                                k -= 1
                            End If
                        Loop Until j > k
                        If iFirst < k Then QuickSortCompList(compList, iFirst, k, iSortField, bAscending)
                        If j < iLast Then QuickSortCompList(compList, j, iLast, iSortField, bAscending)

                    Else
                        Do
                            Do While compList(j).orderValue > iPivot
                                j += 1
                            Loop

                            Do While compList(k).orderValue < iPivot
                                k -= 1
                            Loop

                            If j <= k Then
                                sTemp = compList(j)
                                compList(j) = compList(k)
                                compList(k) = sTemp
                                j += 1
                                k -= 1
                            End If
                        Loop Until j > k
                        If iFirst < k Then QuickSortCompList(compList, iFirst, k, iSortField, bAscending)
                        If j < iLast Then QuickSortCompList(compList, j, iLast, iSortField, bAscending)
                    End If
                Case 2
                    iPivot = compList((iFirst + iLast) \ 2).charValue
                    If bAscending Then
                        Do
                            Do While compList(j).charValue < iPivot
                                j += 1
                            Loop

                            Do While compList(k).charValue > iPivot
                                k -= 1
                            Loop

                            If j <= k Then
                                sTemp = compList(j)
                                compList(j) = compList(k)
                                compList(k) = sTemp
                                j += 1
                                k -= 1
                            End If
                        Loop Until j > k
                        If iFirst < k Then QuickSortCompList(compList, iFirst, k, iSortField, bAscending)
                        If j < iLast Then QuickSortCompList(compList, j, iLast, iSortField, bAscending)

                    Else
                        Do
                            Do While compList(j).charValue > iPivot
                                j += 1
                            Loop

                            Do While compList(k).charValue < iPivot
                                k -= 1
                            Loop

                            If j <= k Then
                                sTemp = compList(j)
                                compList(j) = compList(k)
                                compList(k) = sTemp
                                j += 1
                                k -= 1
                            End If
                        Loop Until j > k
                        If iFirst < k Then QuickSortCompList(compList, iFirst, k, iSortField, bAscending)
                        If j < iLast Then QuickSortCompList(compList, j, iLast, iSortField, bAscending)
                    End If
                Case 3
                    iPivot = compList((iFirst + iLast) \ 2).occurrence
                    If bAscending Then
                        Do
                            Do While compList(j).occurrence < iPivot
                                j += 1
                            Loop

                            Do While compList(k).occurrence > iPivot
                                k -= 1
                            Loop

                            If j <= k Then
                                sTemp = compList(j)
                                compList(j) = compList(k)
                                compList(k) = sTemp
                                j += 1
                                k -= 1
                            End If
                        Loop Until j > k
                        If iFirst < k Then QuickSortCompList(compList, iFirst, k, iSortField, bAscending)
                        If j < iLast Then QuickSortCompList(compList, j, iLast, iSortField, bAscending)

                    Else
                        Do
                            Do While compList(j).occurrence > iPivot
                                j += 1
                            Loop

                            Do While compList(k).occurrence < iPivot
                                k -= 1
                            Loop

                            If j <= k Then
                                sTemp = compList(j)
                                compList(j) = compList(k)
                                compList(k) = sTemp
                                j += 1
                                k -= 1
                            End If
                        Loop Until j > k
                        If iFirst < k Then QuickSortCompList(compList, iFirst, k, iSortField, bAscending)
                        If j < iLast Then QuickSortCompList(compList, j, iLast, iSortField, bAscending)
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Expects compList sorted by charValue ascending between iLow and iHigh. Sets iPosition to the
    ''' index of iKey, or -1 when it is absent.
    ''' </summary>
    Private Sub BinSearchCompList(ByRef compList() As clsCompTable, ByVal iKey As Integer, _
        ByVal iLow As Integer, ByVal iHigh As Integer, ByRef iPosition As Integer)

        Try
            ' Binary search subroutine
            Dim iMid As Integer

            ' Find the middle of the compression list
            If iLow <= iHigh Then
                iMid = (iLow + iHigh) \ 2
                If iKey = compList(iMid).charValue Then
                    ' Found the key at the middle of the list
                    iPosition = iMid
                    Exit Sub
                ElseIf iKey < compList(iMid).charValue Then
                    ' Find the key in the lower list
                    BinSearchCompList(compList, iKey, iLow, iMid - 1, iPosition)
                Else
                    ' Find the key in the upper list
                    BinSearchCompList(compList, iKey, iMid + 1, iHigh, iPosition)
                End If
            Else
                ' Key does not exist
                iPosition = -1
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns a string of up to eight 0/1 characters into its decimal value as text, reading the
    ''' first character as the highest bit; e.g. 00000101 gives 5. Returns String.Empty for an
    ''' empty, too long or non-binary string.
    ''' </summary>
    Private Function BinToAsc(ByVal sInNum As String) As String

        Dim bRetASCII As Boolean, iInVal As Integer, sBitVal As String
        Dim iBuffer As Integer, dVal As Double, iPow As Integer
        Dim dOvrHeads() As Double, iNumVals() As Integer

        Try
            ' A byte can handle a number of 0 to 255 (8 bits)
            ' Convert the string input and trim the string
            sInNum = Trim(sInNum)

            ' Check for a valid string length
            If sInNum.Length = 0 OrElse sInNum.Length > 8 Then
                Return String.Empty
            End If

            ' Check for a valid binary numeric input
            If Not IsNumeric(sInNum) Then
                Return String.Empty
            Else
                ' Check to see if the string contains only 1's and 0's
                iInVal = 0
                bRetASCII = False
                Do
                    sBitVal = sInNum.Substring(iInVal, 1)
                    If Not String.Equals(sBitVal, "0") AndAlso Not String.Equals(sBitVal, "1") Then
                        ' String must be a binary expression. Exit loop
                        bRetASCII = True
                        Exit Do
                    End If
                    iInVal += 1
                Loop Until bRetASCII OrElse iInVal = sInNum.Length

                If bRetASCII Then
                    ' Input string is not in binary format
                    Return String.Empty
                End If
            End If

            ReDim iNumVals(7)

            ' Set loop counters
            iInVal = sInNum.Length
            ' Bits are copied from the right end, so a string shorter than eight reads as if
            ' padded with leading zeros: 101 gives 5.
            iBuffer = 8

            ' Get the ones and zero values and place them into the overhead array
            Do
                iInVal -= 1
                iBuffer -= 1
                sBitVal = sInNum.Substring(iInVal, 1)
                iNumVals(iBuffer) = sBitVal
            Loop Until iInVal = 0 OrElse iBuffer = 0

            ReDim dOvrHeads(7)

            ' Base 2 value counters
            iPow = 0
            dVal = 0

            ' Compute the power of two values
            For iBuffer = 7 To 0 Step -1
                dOvrHeads(iBuffer) = System.Math.Pow(2, iPow)
                If iNumVals(iBuffer) = 1 Then
                    dVal += dOvrHeads(iBuffer)
                End If
                iPow += 1
            Next

            Return dVal.ToString
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns an eight-character 0/1 string, highest bit first, with leading zeros; e.g. 5 gives
    ''' 00000101. Values outside 0 to 255 return String.Empty.
    ''' </summary>
    Private Function AscToBin(ByVal iAscValue As Integer) As String

        Dim iBuffer As Integer, iBinary() As Integer, dOvrZero As Double
        Dim dVal As Double, sRetBin As String

        Try
            ' Check for a valid ASCII byte (0 to 255)   0000 0000 - 1111 1111
            If iAscValue < 0 OrElse iAscValue > 255 Then
                Return String.Empty
            End If

            ' Convert the input ascii value to a base 2 numeric
            dVal = CDbl(iAscValue)

            ' Redim to the high value of the byte
            ReDim iBinary(7)

            ' Set the initial buffer value
            iBuffer = 8

            ' Compute the binary value for the input ascii integer
            Do
                iBuffer -= 1
                ' Divide the ascii value by 2 and extract the one and zero values
                dOvrZero = dVal / 2 - Fix(dVal / 2)
                ' dOvrZero is the fractional part of half the value, 0.5 for an odd value, so that
                ' bit is 1.
                If dOvrZero <> 0 Then
                    iBinary(iBuffer) = 1
                Else
                    iBinary(iBuffer) = 0
                End If
                dVal = Fix(dVal / 2)
            Loop Until dVal = 0 OrElse iBuffer = 0

            ' Set the return string value
            sRetBin = String.Empty
            ' Assemble the binary array into a binary string
            For iBuffer = 0 To 7
                sRetBin &= iBinary(iBuffer).ToString
            Next
            ' Return the procedure
            Return sRetBin
        Catch ex As Exception

        End Try
    End Function

    Public Sub New()

    End Sub
End Class
