' Handles the Delete and Clear buttons for the refuse list and the New button for the accept list
' on the access-list form, plus arrow-key focus moves between those buttons. Each row of a
' ListView stands for the array element with the same index in accessPrefs.refuseList or
' accessPrefs.acceptList, so every handler edits the array and the rows together to keep the two
' aligned. The shared accessListBusy flag blocks one handler from starting while another is still
' running. It is set at entry and cleared on both the normal path and the error path.
Option Strict On
Option Explicit On 

Imports Microsoft.Win32
Imports System

Partial Friend Class frmAccessList
	Inherits System.Windows.Forms.Form

#Region "Refuse Add List Events"
	''' <summary>
	''' Removes every selected row from the refuse list by copying the unselected entries into a
	''' holding array, rebuilding refuseList from it and refilling the ListView. For example, with
	''' five entries and rows 1 and 3 selected, entries 0, 2 and 4 are kept, holdPos ends at 3, and
	''' refuseList is redimensioned to indexes 0 to 2.
	''' </summary>
	Private Sub btnRefuseDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefuseDel.Click
		Dim i As Integer
		Dim index As Integer
		Dim itemCount As Integer
		Dim foundIt As Boolean
		Dim tmpFrIP As String
		Dim tmpToIP As String
		Dim tmpHostName As String
		Dim entryOpt As Integer
        Dim listItem As ListViewItem
		Dim holdList() As clsAccessList
        Dim holdPos As Integer
        Dim frIP1, frIP2, frIP3, frIP4 As String
		Dim iorhStr As String
        Dim uss As String
		Try
			' Leaving here does not touch the flag, so the handler that already set it is the one
			' that clears it.
			If accessListBusy Then Exit Sub
			accessListBusy = True
			' how many have been selected
			itemCount = lvwRefuseList.SelectedItems.Count
			' if nothing has been selected, just exit
			If itemCount > 0 Then
				' clear out the holding bin
				holdPos = 0
				' loop through all items in refuseList to select which ones remain in the list
				For i = 0 To accessPrefs.refuseList.Length - 1
					' Each array index is compared against every selected index in a nested scan,
					' so this relies on the array index matching the ListView row index.
					foundIt = False
					For index = 0 To itemCount - 1
						' if the index of the current entry of the refuseList is the same as one selected item,
						' then we do not want to put it into the holding bin for now, so, exit for
						If i = lvwRefuseList.SelectedIndices(index) Then
							foundIt = True
							Exit For
						End If
					Next index
					' if the item has not been found, then it stays in the list
					If foundIt = False Then
						' The holding array grows by one slot for each kept entry, and the kept
						' strings are trimmed as they are copied.
						ReDim Preserve holdList(holdPos)
                        holdList(holdPos) = New clsAccessList
						With accessPrefs.refuseList(i)
							holdList(holdPos).frIP = .frIP.Trim
							holdList(holdPos).toIP = .toIP.Trim
							holdList(holdPos).hostName = .hostName.Trim
							holdList(holdPos).entryOpt = .entryOpt
                        End With
						holdPos += 1
					End If
                Next i
                ' The rows are cleared only after the selection has been read above, because
                ' Items.Clear also empties SelectedIndices.
                With lvwRefuseList
                    .BeginUpdate()
                    .Items.Clear()
                    .EndUpdate()
                End With
                ' clear the array
                accessPrefs.refuseList = Nothing
                ' When every row was selected, holdPos is 0 and refuseList stays Nothing, so no
                ' rows are added back.
                If holdPos > 0 Then
                    ReDim accessPrefs.refuseList(holdPos - 1)
                    ' fill arrays before re-populating
                    For i = 0 To holdPos - 1
                        ' A new object is made for each entry rather than reusing the holding
                        ' array's objects, and a row is built from it at the same index.
                        accessPrefs.refuseList(i) = New clsAccessList
                        With accessPrefs.refuseList(i)
                            .frIP = holdList(i).frIP
                            .toIP = holdList(i).toIP
                            .hostName = holdList(i).hostName
                            .entryOpt = holdList(i).entryOpt
                            ' now we should add what the user just did
                            listItem = New ListViewItem(.frIP)
                            listItem.SubItems.Add(.toIP)
                            listItem.SubItems.Add(.hostName)
                        End With
                        ' entryOpt values 0 to 3 map to the text in the fourth column. Any other
                        ' value leaves that column blank.
                        Select Case accessPrefs.refuseList(i).entryOpt
                            Case 0
                                iorhStr = "Use IP Only"
                            Case 1
                                iorhStr = "Use Host Name Only"
                            Case 2
                                iorhStr = "Use Either IP Or Host Name"
                            Case 3
                                iorhStr = "Use Both IP And Host Name"
                            Case Else
                                iorhStr = String.Empty
                        End Select
                        listItem.SubItems.Add(iorhStr)
                        With lvwRefuseList
                            .BeginUpdate()
                            .Items.Add(listItem)
                            .EndUpdate()
                        End With
                    Next i
                End If
				' After a deletion the last remaining row is selected, and its entry is loaded
				' into the edit controls.
				If lvwRefuseList.Items.Count > 0 Then
                    lvwRefuseList.Items(lvwRefuseList.Items.Count - 1).Selected = True
                    lvwRefuseList.Focus()
                    ' The rows were just re-added with no selection, so the only selected index is
                    ' the last one, which is holdPos minus 1.
                    index = lvwRefuseList.SelectedIndices(0)
                    With accessPrefs.refuseList(index)
                        tmpFrIP = String.Intern(.frIP.Trim)
                        tmpToIP = String.Intern(.toIP.Trim)
                        tmpHostName = String.Intern(.hostName.Trim)
                        entryOpt = .entryOpt
                    End With
					' ParseSubIP is given the stored from address, and its four outputs fill the
					' four from-address boxes. The same output variables are reused for the to
					' address.
					ParseSubIP(tmpFrIP, frIP1, frIP2, frIP3, frIP4)
					tbxRefuseFrIP1.Text = frIP1
					tbxRefuseFrIP2.Text = frIP2
					tbxRefuseFrIP3.Text = frIP3
					tbxRefuseFrIP4.Text = frIP4
					ParseSubIP(tmpToIP, frIP1, frIP2, frIP3, frIP4)
					tbxRefuseToIP1.Text = frIP1
					tbxRefuseToIP2.Text = frIP2
					tbxRefuseToIP3.Text = frIP3
					tbxRefuseToIP4.Text = frIP4
                    tbxRefuseHost.Text = tmpHostName
                    ' The radio button that matches the entry's option is checked. An out-of-range
                    ' value leaves all four unchecked.
                    Select Case entryOpt
                        Case 0
                            radRefuseIP.Checked = True
                        Case 1
                            radRefuseHost.Checked = True
                        Case 2
                            radRefuseIPOrHost.Checked = True
                        Case 3
                            radRefuseIPAndHost.Checked = True
                        Case Else
                            radRefuseIP.Checked = False
                            radRefuseHost.Checked = False
                            radRefuseIPOrHost.Checked = False
                            radRefuseIPAndHost.Checked = False
                    End Select
                Else
                    ' or make sure the data is clear anyway
                    If Not String.Equals(tbxRefuseFrIP1.Text, String.Empty) Then tbxRefuseFrIP1.Text = String.Empty
                    If Not String.Equals(tbxRefuseFrIP2.Text, String.Empty) Then tbxRefuseFrIP2.Text = String.Empty
                    If Not String.Equals(tbxRefuseFrIP3.Text, String.Empty) Then tbxRefuseFrIP3.Text = String.Empty
                    If Not String.Equals(tbxRefuseFrIP4.Text, String.Empty) Then tbxRefuseFrIP4.Text = String.Empty
                    If Not String.Equals(tbxRefuseToIP1.Text, String.Empty) Then tbxRefuseToIP1.Text = String.Empty
                    If Not String.Equals(tbxRefuseToIP2.Text, String.Empty) Then tbxRefuseToIP2.Text = String.Empty
                    If Not String.Equals(tbxRefuseToIP3.Text, String.Empty) Then tbxRefuseToIP3.Text = String.Empty
                    If Not String.Equals(tbxRefuseToIP4.Text, String.Empty) Then tbxRefuseToIP4.Text = String.Empty
                    If Not String.Equals(tbxRefuseHost.Text, String.Empty) Then tbxRefuseHost.Text = String.Empty
                    ' Even with nothing left, the IP-only option is checked so the controls show
                    ' the same default that a cleared entry has.
                    If radRefuseIP.Checked = False Then radRefuseIP.Checked = True
                    ' disable the controls since there are no items and no data in the textboxes
                    If tbxRefuseFrIP1.Enabled = True Then tbxRefuseFrIP1.Enabled = False
                    If tbxRefuseFrIP2.Enabled = True Then tbxRefuseFrIP2.Enabled = False
                    If tbxRefuseFrIP3.Enabled = True Then tbxRefuseFrIP3.Enabled = False
                    If tbxRefuseFrIP4.Enabled = True Then tbxRefuseFrIP4.Enabled = False
                    If tbxRefuseToIP1.Enabled = True Then tbxRefuseToIP1.Enabled = False
                    If tbxRefuseToIP2.Enabled = True Then tbxRefuseToIP2.Enabled = False
                    If tbxRefuseToIP3.Enabled = True Then tbxRefuseToIP3.Enabled = False
                    If tbxRefuseToIP4.Enabled = True Then tbxRefuseToIP4.Enabled = False
                    If tbxRefuseHost.Enabled = True Then tbxRefuseHost.Enabled = False
                    If radRefuseIP.Enabled = True Then radRefuseIP.Enabled = False
                    If radRefuseHost.Enabled = True Then radRefuseHost.Enabled = False
                    If radRefuseIPOrHost.Enabled = True Then radRefuseIPOrHost.Enabled = False
                    If radRefuseIPAndHost.Enabled = True Then radRefuseIPAndHost.Enabled = False
                    If btnRefuseClear.Enabled = True Then btnRefuseClear.Enabled = False
                    ' The Delete button disables itself here, because there are no rows left to
                    ' delete.
                    If btnRefuseDel.Enabled = True Then btnRefuseDel.Enabled = False
                    If btnCopyToAccept.Enabled = True Then btnCopyToAccept.Enabled = False
                    If btnMoveToAccept.Enabled = True Then btnMoveToAccept.Enabled = False
                End If
            End If
            ' The busy flag is cleared only after the whole rebuild and all control updates have
            ' finished.
            accessListBusy = False
		Catch excep As Exception
			' The message prefix is decrypted at run time and shown only when errMsgOn is set. The
			' flag is cleared here as well, so an exception does not lock out later clicks.
			If errMsgOn Then
				Dim ussEnStr As String = "neT;pOEOI<EGepWj_\RmZIIlBfwcmfCSk=Muls?BKZCH;H^CxY^IorP;@rePNISSTqHGUDTRsbC]>["
                Dim tmpStr As String = Decrypt(ussEnStr, String.Empty, String.Empty, uss)
				MessageBox.Show(tmpStr & excep.Message)
			End If
			accessListBusy = False
		End Try
	End Sub

	''' <summary>
	''' Moves focus with the arrow keys, Left to New and Right to Select All. Any exception is
	''' swallowed.
	''' </summary>
	Private Sub btnRefuseDel_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
	 Handles btnRefuseDel.KeyDown
		Try
			Select Case e.KeyCode
				Case Keys.Left
					' The key is marked handled before the Enabled check, so the arrow is used up
					' even when the target button is disabled and focus does not move.
					e.Handled = True
					If btnRefuseNew.Enabled = True Then
						btnRefuseNew.Focus()
						Exit Sub
					End If
				Case Keys.Right
					e.Handled = True
					If btnRefuseSelectAll.Enabled = True Then
						btnRefuseSelectAll.Focus()
						Exit Sub
					End If
			End Select
		Catch excep As Exception
		End Try
	End Sub

	''' <summary>
	''' Blanks each selected entry in place: the row texts become empty and the array entry resets
	''' to empty strings with entryOpt 0. Entries are not removed, so the row count and the array
	''' length stay the same.
	''' </summary>
	Private Sub btnRefuseClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefuseClear.Click
		Dim i As Integer
		Dim index As Integer
		Dim itemCount As Integer
		Dim listItem As ListViewItem
		Dim uss As String
		Try
			If accessListBusy Then Exit Sub
			accessListBusy = True
			' how many have been selected
			itemCount = lvwRefuseList.SelectedItems.Count
			' if nothing has been selected, just exit
			If itemCount > 0 Then
				' loop through all items in refuseList to clear the specific entry
				For i = 0 To itemCount - 1
					' determine what item is selected
					index = lvwRefuseList.SelectedIndices(i)
					' find the row in the listview
					listItem = lvwRefuseList.Items(index)
					' clear out the listview item
					With listItem
						' SubItems(0) is the row's own text, the from address. Indexes 1 to 3 are
						' the to address, host name and option text added when the row was built.
						.SubItems(0).Text = String.Empty
						.SubItems(1).Text = String.Empty
						.SubItems(2).Text = String.Empty
						.SubItems(3).Text = String.Empty
                    End With
					' The selected row index is used directly as the refuseList index, which
					' relies on the rows and the array staying aligned.
					With accessPrefs.refuseList(index)
						.frIP = String.Empty
						.toIP = String.Empty
						.hostName = String.Empty
						.entryOpt = 0
                    End With
                    ' clear out the textboxes
                    If Not String.Equals(tbxRefuseFrIP1.Text, String.Empty) Then tbxRefuseFrIP1.Text = String.Empty
                    If Not String.Equals(tbxRefuseFrIP2.Text, String.Empty) Then tbxRefuseFrIP2.Text = String.Empty
                    If Not String.Equals(tbxRefuseFrIP3.Text, String.Empty) Then tbxRefuseFrIP3.Text = String.Empty
                    If Not String.Equals(tbxRefuseFrIP4.Text, String.Empty) Then tbxRefuseFrIP4.Text = String.Empty
                    If Not String.Equals(tbxRefuseToIP1.Text, String.Empty) Then tbxRefuseToIP1.Text = String.Empty
                    If Not String.Equals(tbxRefuseToIP2.Text, String.Empty) Then tbxRefuseToIP2.Text = String.Empty
                    If Not String.Equals(tbxRefuseToIP3.Text, String.Empty) Then tbxRefuseToIP3.Text = String.Empty
                    If Not String.Equals(tbxRefuseToIP4.Text, String.Empty) Then tbxRefuseToIP4.Text = String.Empty
                    If Not String.Equals(tbxRefuseHost.Text, String.Empty) Then tbxRefuseHost.Text = String.Empty
                    ' The edit boxes are reset on every pass through the loop, which leaves them
                    ' in the same blank, IP-only state as a cleared entry.
                    If radRefuseIP.Checked = False Then radRefuseIP.Checked = True
                Next i
            End If
            accessListBusy = False
        Catch excep As Exception
            If errMsgOn Then
                Dim ussEnStr As String = "cvR?IzFhCEgbdF`lkY<rLGx^Y@l]J@L=gIoAUWGiHhvkd;OJlCojK<UpfkJK@u<gT_Jx;iQuhnxPzh@[]"
                Dim tmpStr As String = Decrypt(ussEnStr, String.Empty, String.Empty, uss)
                MessageBox.Show(tmpStr & excep.Message)
            End If
            ' The flag is reset after the error is reported, just as it is at the end of the
            ' normal path.
            accessListBusy = False
        End Try
	End Sub

	''' <summary>
	''' Left moves focus to the host-name box and Right to the New button. Each move happens only
	''' when the target is enabled.
	''' </summary>
	Private Sub btnRefuseClear_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
	 Handles btnRefuseClear.KeyDown
		Try
			Select Case e.KeyCode
				Case Keys.Left
					e.Handled = True
					If tbxRefuseHost.Enabled = True Then
						tbxRefuseHost.Focus()
						Exit Sub
					End If
				Case Keys.Right
					e.Handled = True
					If btnRefuseNew.Enabled = True Then
						btnRefuseNew.Focus()
						Exit Sub
					End If
			End Select
		Catch excep As Exception
		End Try
	End Sub

#End Region

#Region "Accept Add List Events"

    ''' <summary>
    ''' Appends one blank entry to acceptList, rebuilds all rows from the array and selects the new
    ''' last row, ready to be edited.
    ''' </summary>
    Private Sub btnAcceptNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptNew.Click
        Dim i As Integer
        Dim acceptCount As Integer
        Dim listItem As ListViewItem
        Dim iorhStr As String
        Dim ussEnStr, tmpUssEnStr, uss As String
        Try
            If accessListBusy Then Exit Sub
            accessListBusy = True
            ' find out how many entries we have in our list
            acceptCount = 0
            ' acceptCount is the old length, so it is also the index where the new entry goes.
            If Not accessPrefs.acceptList Is Nothing Then acceptCount = accessPrefs.acceptList.Length
            ' add one to the end
            ReDim Preserve accessPrefs.acceptList(acceptCount)
            ' ReDim Preserve with upper bound acceptCount lengthens the array by one. With two
            ' existing entries, acceptCount is 2, the array becomes indexes 0 to 2, and the blank
            ' entry sits at index 2.
            accessPrefs.acceptList(acceptCount) = New clsAccessList
            With accessPrefs.acceptList(acceptCount)
                .frIP = String.Empty
                .toIP = String.Empty
                .hostName = String.Empty
                .entryOpt = 0
            End With
            ' clear the listview
            With lvwAcceptList
                ' All rows are removed and rebuilt from the array instead of adding only the new
                ' row.
                .BeginUpdate()
                .Items.Clear()
                .EndUpdate()
            End With
            ' add all of the listview items
            If Not accessPrefs.acceptList Is Nothing Then
                ' With two existing entries, passes 0 and 1 find a row count of 0 and then 1,
                ' which is not 2, so they add the existing entries. On pass 2 the count equals
                ' acceptCount, and the blank new entry is added as the last row.
                For i = 0 To accessPrefs.acceptList.Length - 1
                    ' now we should add what the user just did
                    If lvwAcceptList.Items.Count = acceptCount Then
                        ' add the new empty entry
                        With accessPrefs.acceptList(acceptCount)
                            listItem = New ListViewItem(.frIP)
                            listItem.SubItems.Add(.toIP)
                            listItem.SubItems.Add(.hostName)
                        End With
                        Select Case accessPrefs.acceptList(acceptCount).entryOpt
                            Case 0
                                iorhStr = "Use IP Only"
                            Case 1
                                iorhStr = "Use Host Name Only"
                            Case 2
                                iorhStr = "Use Either IP Or Host Name"
                            Case 3
                                iorhStr = "Use Both IP And Host Name"
                            Case Else
                                iorhStr = String.Empty
                        End Select
                        listItem.SubItems.Add(iorhStr)
                        With lvwAcceptList
                            .BeginUpdate()
                            .Items.Add(listItem)
                            .EndUpdate()
                        End With
                    Else
                        ' Existing entries that are Nothing get no row.
                        If Not accessPrefs.acceptList(i) Is Nothing Then
                            With accessPrefs.acceptList(i)
                                listItem = New ListViewItem(.frIP)
                                listItem.SubItems.Add(.toIP)
                                listItem.SubItems.Add(.hostName)
                            End With
                            Select Case accessPrefs.acceptList(i).entryOpt
                                Case 0
                                    iorhStr = "Use IP Only"
                                Case 1
                                    iorhStr = "Use Host Name Only"
                                Case 2
                                    iorhStr = "Use Either IP Or Host Name"
                                Case 3
                                    iorhStr = "Use Both IP And Host Name"
                                Case Else
                                    iorhStr = String.Empty
                            End Select
                            listItem.SubItems.Add(iorhStr)
                            With lvwAcceptList
                                .BeginUpdate()
                                .Items.Add(listItem)
                                .EndUpdate()
                            End With
                        End If
                    End If
                Next i
            Else
                With accessPrefs.acceptList(acceptCount)
                    listItem = New ListViewItem(.frIP)
                    listItem.SubItems.Add(.toIP)
                    listItem.SubItems.Add(.hostName)
                End With
                Select Case accessPrefs.acceptList(acceptCount).entryOpt
                    Case 0
                        iorhStr = "Use IP Only"
                    Case 1
                        iorhStr = "Use Host Name Only"
                    Case 2
                        iorhStr = "Use Either IP Or Host Name"
                    Case 3
                        iorhStr = "Use Both IP And Host Name"
                    Case Else
                        iorhStr = String.Empty
                End Select
                listItem.SubItems.Add(iorhStr)
                With lvwAcceptList
                    .BeginUpdate()
                    .Items.Add(listItem)
                    .EndUpdate()
                End With
            End If
            ' The last row is selected and focus moves to the first from-address box, so typing
            ' starts on the new entry.
            lvwAcceptList.Items(lvwAcceptList.Items.Count - 1).Selected = True
            tbxAcceptFrIP1.Focus()
            accessListBusy = False
        Catch excep As Exception
            If errMsgOn Then
                ussEnStr = "NI=rgRKTvGuuIF>aJuhMVw=cSLINWX<jqR>rs@BYVsuvGWSLQkivn[NlrJqOCK\xFXOGH;gOegQ]q["
                tmpUssEnStr = Decrypt(ussEnStr, String.Empty, String.Empty, uss)
                MessageBox.Show(tmpUssEnStr & excep.Message)
            End If
            ' The busy flag is cleared after the error message too, so an exception does not block
            ' later clicks.
            accessListBusy = False
        End Try
    End Sub

	''' <summary>
	''' Left moves focus to the accept Clear button and Right to the accept Delete button. As in the
	''' other key handlers, the arrow is marked handled even when the target is disabled.
	''' </summary>
	Private Sub btnAcceptNew_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
	 Handles btnAcceptNew.KeyDown
		Try
			Select Case e.KeyCode
				Case Keys.Left
					e.Handled = True
					If btnAcceptClear.Enabled = True Then
						btnAcceptClear.Focus()
						Exit Sub
					End If
				Case Keys.Right
					e.Handled = True
					If btnAcceptDel.Enabled = True Then
						btnAcceptDel.Focus()
						Exit Sub
					End If
			End Select
		Catch excep As Exception
		End Try
	End Sub

#End Region

#Region "Refuse Add List Controls"

#End Region

End Class
