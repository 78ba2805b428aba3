' Handles the fourth IP octet box, the port box and the Delete, Copy, New and Check buttons of the
' server list form, keeping the working array mTempList and the list box lbxServerList in step.
' miTempIndex marks the entry being edited: the TextChanged handlers clean the typed text and
' write it into mTempList(miTempIndex), and the buttons grow or shrink the array and the list box
' together, then set SelectedIndex to the resulting position. serverListBusy guards the
' TextChanged handlers, because they rewrite their own box's Text and would otherwise re-enter
' themselves. KeyPress handlers filter digits and leading zeros, and KeyDown handlers move focus
' with arrows and separator keys along IP3, IP4, port, OK, and a left/right ring across the
' buttons.
Partial Friend Class frmSelectServerList
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region
	'****************************************************************************
	Private Sub tbxIP4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP4.TextChanged
		Dim errRaw As String
		Dim errMsg As String
		Dim decryptOut As String
		Try
			Dim newName As String
			
			Dim newLoginName As String
			Dim newPortStr As String
			Dim newPort As Integer
			
			Dim newIP1 As String
			Dim newIP2 As String
			Dim newIP3 As String
			Dim newIP4 As String
			Dim newIP As String
			
			' Setting tbxIP4.Text below raises TextChanged again; the flag makes that nested call
			' return at once instead of re-validating and re-storing mid-update.
			If serverListBusy Then Exit Sub
			
			serverListBusy = True
			
			' Both bounds checks reset the flag before leaving, since an early exit that left it
			' True would silence every later text change on the form.
			If miTempIndex < 0 Then
				serverListBusy = False
				Exit Sub
			End If
			
			If miTempIndex > UBound(mTempList) Then
				serverListBusy = False
				Exit Sub
			End If
			
			' Only the four octets are used below; the name, login and port values are read but
			' not stored by this handler.
			newName = Trim(tbxServerName.Text)
			newLoginName = Trim(tbxLoginName.Text)
			newPortStr = Trim(tbxServerPort.Text)
			newIP1 = Trim(tbxIP1.Text)
			newIP2 = Trim(tbxIP2.Text)
			newIP3 = Trim(tbxIP3.Text)
			newIP4 = Trim(tbxIP4.Text)
			
			'VALIDATE IP
			If IsNumeric(newIP4) Then
				' newPort is reused here to hold the octet value. A positive value is rewritten
				' when it has a leading zero or exceeds 255, e.g. "012" becomes "12" and "300"
				' becomes "255", with the caret moved to the end so typing continues naturally.
				If CInt(newIP4) > 0 Then 'TEXT LENGTH FOR NUMBERS SO FAR
					newPort = CInt(newIP4)
					If newIP4.Substring(0, 1) = "0" Or newPort < 0 Or newPort > 255 Then 'INVALID
						If newPort < 0 Then newPort = 0
						If newPort > 255 Then newPort = 255
						newIP4 = newPort.ToString
						With tbxIP4
							.Text = newIP4
							.SelectionLength = 0
							.SelectionStart = .TextLength
						End With
					End If
				Else
					' IF TEXT LEN > 1 BUT NUMBER IS 0 REMOVE EXTRA ZEROS
					If newIP4.Length > 1 Then
						' Value zero typed as several digits collapses to one, e.g. "00" becomes
						' "0"; a single "0" is left as is.
						newPort = CInt(newIP4)
						newIP4 = newPort.ToString
						tbxIP4.Text = newIP4
					End If
				End If
			Else
				' Any non-numeric text is replaced by "0"; an empty box is left empty here so the
				' user can retype, and LostFocus fills it later.
				If newIP4.Length > 0 Then
					newIP4 = "0"
					tbxIP4.Text = newIP4
				End If
			End If
			
			If Not IsNumeric(newIP1) Then newIP1 = "0"
			If Not IsNumeric(newIP2) Then newIP2 = "0"
			If Not IsNumeric(newIP3) Then newIP3 = "0"
			If Not IsNumeric(newIP4) Then newIP4 = "0" 'NECESSARY
			
			newIP = newIP1 & "." & newIP2 & "." & newIP3 & "." & newIP4
			
			' IPAddress.Parse throws on an unparsable string, for example when another octet box
			' holds "300"; the Catch then reports it and clears the busy flag.
			mTempList(miTempIndex).IP = Net.IPAddress.Parse(newIP)
			
			' A three-digit octet is complete (e.g. "192"), so focus jumps to the port box with
			' its text selected for overwriting.
			If newIP4.Length = 3 Then
				With tbxServerPort
					If .Visible Then
						If .Enabled Then
							.SelectionStart = 0
							.SelectionLength = .TextLength
							.Focus()
						End If
					End If
				End With
			End If
			
			serverListBusy = False
			
		Catch ex As Exception
			' The message text is decoded by Decrypt and prefixed to the exception text; the flag
			' is reset whether or not the message is shown.
			If errMsgOn Then
				errRaw = "zOjc<nWYXl\NEMsrptR^az^jskwxYpMKfcOFCPA;\LMfAttakspqJitQh[NVBrOxtCfNPpDrg`kK;kS;UFX]\["
				errMsg = Decrypt(errRaw, String.Empty, String.Empty, decryptOut)
				MessageBox.Show(errMsg & ex.Message)
			End If
			serverListBusy = False
		End Try
	End Sub
	
	Private Sub tbxIP4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxIP4.KeyDown
		Try
			
			' Return, Tab, Space and both period keys act as the octet separator and advance to
			' the port box; marking them Handled stops the default action on this box.
			Select Case e.KeyCode
				
				Case Keys.Return, Keys.Tab, Keys.Space, Keys.OemPeriod, Keys.Decimal
					e.Handled = True
					With tbxServerPort
						If .Visible Then
							If .Enabled Then
								.SelectionStart = 0
								.SelectionLength = .TextLength
								.Focus()
							End If
						End If
					End With
					Exit Sub
				Case Keys.Left
					' Left only leaves the box when the caret is already at position 0, placing
					' the caret at the end of IP3; otherwise the key moves the caret normally.
					If tbxIP4.SelectionStart = 0 Then
						e.Handled = True
						With tbxIP3
							If .Visible Then
								If .Enabled Then
									.SelectionLength = 0
									.SelectionStart = .TextLength
									.Focus()
								End If
							End If
						End With
						Exit Sub
					End If
					
				Case Keys.Right
					' Right leaves only from the end of the text, landing at the start of the port
					' box.
					If tbxIP4.SelectionStart = tbxIP4.TextLength Then
						e.Handled = True
						With tbxServerPort
							If .Visible Then
								If .Enabled Then
									.SelectionLength = 0
									.SelectionStart = 0
									.Focus()
								End If
							End If
						End With
						Exit Sub
					End If
			End Select
			
		Catch ex As Exception
			
		End Try
	End Sub
	
	Private Sub tbxIP4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIP4.KeyPress
		Try
			
			' Only digits and control keys such as Backspace get through; everything else is
			' swallowed before reaching the box.
			If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
				e.Handled = True
				Exit Sub
			End If
			
			' Any edit clears the last result written by the Check button.
			If labConnectionError.Text.Length > 0 Then
				labConnectionError.Text = String.Empty
			End If
			
			If Asc(e.KeyChar) = Keys.Back Then ' BACKSPACE
				' Backspace in an empty or fully selected box moves focus back to IP3 with the
				' caret at its end, letting the user erase across octets.
				If tbxIP4.TextLength = 0 Or tbxIP4.SelectionLength = tbxIP4.TextLength Then
					With tbxIP3
						If .Visible Then
							If .Enabled Then
								.SelectionLength = 0
								.SelectionStart = .TextLength
								.Focus()
							End If
						End If
					End With
					Exit Sub
				End If
			End If
			
			' Rules for a typed "0" once text exists: when the value is positive, a zero at caret
			' position 0 is blocked unless all text is selected, e.g. "12" with caret at 0 cannot
			' become "012"; when the value is already 0 every further zero is blocked, so "0"
			' never becomes "00".
			If tbxIP4.TextLength > 0 Then 'TEXT LENGTH FOR NUMBERS SO FAR
				If String.Equals(e.KeyChar, "0") Then
					If CInt(tbxIP4.Text) > 0 Then
						If tbxIP4.SelectionLength < tbxIP4.TextLength Then
							If tbxIP4.SelectionStart = 0 Then
								e.Handled = True
								Exit Sub
							End If
						End If
					Else 'prevent beginning with '0'
						e.Handled = True
						Exit Sub
					End If
				End If
			End If
		Catch ex As Exception
		End Try
		
	End Sub
	
	Private Sub tbxIP4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIP4.LostFocus
		' An empty octet is filled with "0" on leaving, matching the value stored in mTempList.
		If tbxIP4.TextLength = 0 Then
			tbxIP4.Text = "0"
		End If
	End Sub
	
	'****************************************************************************
	
	Private Sub tbxServerPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxServerPort.TextChanged
		Dim errRaw As String
		Dim errMsg As String
		Dim decryptOut As String
		Try
			Dim newPort As Integer
			Dim newPortStr As String
			Dim oldPort As Integer
			
			' Same re-entrancy guard and bounds checks as the octet handler, since this handler
			' also rewrites its own Text.
			If serverListBusy Then Exit Sub
			
			serverListBusy = True
			
			If miTempIndex < 0 Then
				serverListBusy = False
				Exit Sub
			End If
			
			If miTempIndex > UBound(mTempList) Then
				serverListBusy = False
				Exit Sub
			End If
			
			newPortStr = Trim(tbxServerPort.Text)
			
			If IsNumeric(newPortStr) Then
				' Positive ports keep the range 1 to 65535: "080" becomes "80" and "70000" becomes
				' "65535". The negative case cannot arise inside this positive branch.
				If CInt(newPortStr) > 0 Then 'TEXT LENGTH FOR NUMBERS SO FAR
					newPort = CInt(newPortStr)
					If newPortStr.Substring(0, 1) = "0" Or newPort < 0 Or newPort > 65535 Then 'INVALID
						If newPort < 0 Then newPort = 1024
						If newPort > 65535 Then newPort = 65535
						newPortStr = newPort.ToString
						With tbxServerPort
							.Text = newPortStr
							.SelectionLength = 0
							.SelectionStart = .TextLength
						End With
					End If
				Else
					
					' IF TEXT LEN > 1 BUT NUMBER IS 0 REMOVE EXTRA ZEROS
					If newPortStr.Length > 1 Then
						' All-zero text longer than one digit collapses to "0", e.g. "000" becomes
						' "0".
						newPort = CInt(newPortStr)
						newPortStr = newPort.ToString
						tbxServerPort.Text = newPortStr
					End If
				End If
			Else
				' Non-numeric text is replaced by the default port "1024", the same value
				' LostFocus uses for an empty box.
				If newPortStr.Length > 0 Then
					newPortStr = "1024"
					tbxServerPort.Text = newPortStr
				End If
			End If
			
			If miTempIndex >= 0 Then
				If miTempIndex <= UBound(mTempList) Then
					' The port is written back only when it differs from the stored one; an empty
					' box is not numeric, so the stored port is kept.
					oldPort = mTempList(miTempIndex).port
					
					If IsNumeric(newPortStr) Then
						newPort = CInt(newPortStr)
						If Not oldPort = newPort Then
							mTempList(miTempIndex).port = newPort
						End If
					End If
				End If
			End If
			
			' Five digits is the most a port can have (e.g. "65535"), so focus moves on to the OK
			' button.
			If newPortStr.Length = 5 Then
				With btnOK
					If .Visible Then
						If .Enabled Then
							.Focus()
						End If
					End If
				End With
			End If
			
			serverListBusy = False
			
		Catch ex As Exception
			If errMsgOn Then
				errRaw = "KzXJwAG_weOmo<V?LwplhOiPe^h<DSdQikUyxv]?w`ZazpW_Uq?JzpqiiciS\wa@ddwR``vJvXZH\X]@pEQtV=^vbiqi>]s["
				errMsg = Decrypt(errRaw, String.Empty, String.Empty, decryptOut)
				MessageBox.Show(errMsg & ex.Message)
			End If
			serverListBusy = False
		End Try
	End Sub
	
	Private Sub tbxServerPort_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxServerPort.KeyDown
		Try
			
			Select Case e.KeyCode
				' Return and Tab go straight to OK; this case does not exit early, but no further
				' code follows in the Select.
				Case Keys.Return, Keys.Tab
					e.Handled = True
					With btnOK
						If .Visible Then
							If .Enabled Then
								.Focus()
							End If
						End If
					End With
				Case Keys.Left
					' Left from position 0 returns to IP4 with its caret at the end.
					If tbxServerPort.SelectionStart = 0 Then
						e.Handled = True
						With tbxIP4
							If .Visible Then
								If .Enabled Then
									.SelectionLength = 0
									.SelectionStart = .TextLength
									.Focus()
								End If
							End If
						End With
						Exit Sub
					End If
					
				Case Keys.Right
					' Right from the end of the text moves to OK.
					If tbxServerPort.SelectionStart = tbxServerPort.TextLength Then
						e.Handled = True
						With btnOK
							If .Visible Then
								If .Enabled Then
									.Focus()
								End If
							End If
						End With
						Exit Sub
					End If
			End Select
			
		Catch ex As Exception
			
		End Try
	End Sub
	
	Private Sub tbxServerPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxServerPort.KeyPress
		Try
			If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
				e.Handled = True
				Exit Sub
			End If
			
			If labConnectionError.Text.Length > 0 Then
				labConnectionError.Text = String.Empty
			End If
			
			' Same leading-zero rules as the octet box, e.g. "8080" with the caret at 0 cannot
			' become "08080"; unlike the octet box, Backspace here does not move focus.
			If tbxServerPort.TextLength > 0 Then 'TEXT LENGTH FOR NUMBERS SO FAR
				If String.Equals(e.KeyChar, "0") Then
					If CInt(tbxServerPort.Text) > 0 Then
						If tbxServerPort.SelectionLength < tbxServerPort.TextLength Then
							If tbxServerPort.SelectionStart = 0 Then
								e.Handled = True
								Exit Sub
							End If
						End If
					Else 'prevent beginning with '0'
						e.Handled = True
						Exit Sub
					End If
				End If
			End If
		Catch ex As Exception
			
		End Try
	End Sub
	
	Private Sub tbxServerPort_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxServerPort.LostFocus
		' An empty port is given the default 1024 on leaving the box.
		If tbxServerPort.TextLength = 0 Then
			tbxServerPort.Text = "1024"
		End If
	End Sub
	
	Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
		
		Dim dIndex As Integer
		Dim ubTemp As Integer
		Dim index As Integer
		
		Dim tempListInfo As ServerID
		
		Dim errRaw As String
		Dim errMsg As String
		Dim decryptOut As String
		
		Try
			
			' With no array there is nothing to delete; UBound would otherwise throw.
			If mTempList Is Nothing Then Exit Sub
			
			ubTemp = UBound(mTempList)
			
			' ubTemp > 0 means at least two entries remain possible after deletion; a single entry
			' takes the Else branch, which empties everything.
			If ubTemp > 0 Then
				
				If miTempIndex >= 0 And miTempIndex <= ubTemp Then
					
					If miTempIndex < ubTemp Then 'then do not move last entry database down since it doesn't exist then
						' Walks from the selected entry to the second-last, reading each following
						' entry's fields into tempListInfo.
						For index = miTempIndex To ubTemp - 1
							tempListInfo = mTempList(index)
							tempListInfo.Name = mTempList(index + 1).Name
							tempListInfo.loginName = mTempList(index + 1).loginName
							tempListInfo.pass = mTempList(index + 1).pass
							tempListInfo.hostName = mTempList(index + 1).hostName
							tempListInfo.IP = mTempList(index + 1).IP
							tempListInfo.port = mTempList(index + 1).port
						Next index
					End If
					
					' The array shrinks by one, dropping its last slot, and the list box item at
					' the selected position is removed to keep the two the same length.
					ReDim Preserve mTempList(ubTemp - 1)
					dIndex = miTempIndex
					
					With lbxServerList
						.BeginUpdate()
						.Items.RemoveAt(miTempIndex)
						.EndUpdate()
					End With
					
					miTempIndex = dIndex
					
					' The selection stays at the same position but is clamped to the new last
					' index, e.g. deleting index 2 of three entries leaves UBound 1, so index 1 is
					' selected; index 0 needs no clamp.
					If miTempIndex > 0 Then
						If miTempIndex >= UBound(mTempList) + 1 Then
							miTempIndex = UBound(mTempList)
						End If
					End If
					
					lbxServerList.SelectedIndex = miTempIndex
				End If
				
				With tbxServerName
					If .Visible Then
						If .Enabled Then
							.SelectionStart = 0
							.SelectionLength = .TextLength
							.Focus()
						End If
					End If
				End With
				
			Else
				' Deleting the only entry clears the array to Nothing and sets the index to -1,
				' which clears the list box selection; focus moves to New since nothing is left to
				' edit.
				miTempIndex = -1
				Erase mTempList
				
				With lbxServerList
					If .Items.Count > 0 Then
						.BeginUpdate()
						.Items.RemoveAt(0)
						.EndUpdate()
					End If
				End With
				
				lbxServerList.SelectedIndex = miTempIndex
				
				With btnNew
					If .Visible Then
						If .Enabled Then
							.Focus()
						End If
					End If
				End With
			End If
			
		Catch ex As Exception
			If errMsgOn Then
				errRaw = "Ty[AUOHuFcpBdVG?dk;YTkUcwPBbJpDiiTEq;BbjRUK^GO>A@oK^<M=lejFAamNkuQn@oESJ\r<aPKb]M["
				errMsg = Decrypt(errRaw, String.Empty, String.Empty, decryptOut)
				MessageBox.Show(errMsg & ex.Message)
			End If
			Exit Sub
		End Try
	End Sub
	''' <summary>
	''' Left and Right cycle focus across the buttons: Cancel, Delete, Check, Copy, New, then the
	''' server name box.
	''' </summary>
	Private Sub btnDelete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnDelete.KeyDown
		Try
			
			Select Case e.KeyCode
				Case Keys.Left
					e.Handled = True
					With btnCancel
						If .Visible Then
							If .Enabled Then
								.Focus()
							End If
						End If
					End With
				Case Keys.Right
					e.Handled = True
					With btnCheck
						If .Visible Then
							If .Enabled Then
								.Focus()
							End If
						End If
					End With
					
			End Select
			
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click
		
		Dim SourceIndex As Integer
		Dim ubTemp As Integer
		Dim count As Integer
		
		Dim Success As Boolean
		
		Dim NewName As String
		Dim usingNumber As Integer
		Dim vbr As String
		Dim possNewName As String
		
		Dim errRaw As String
		Dim errMsg As String
		Dim decryptOut As String
		
		Try
			
			' Copy needs an existing array and a valid selected index; in any other case it does
			' nothing.
			If mTempList Is Nothing Then Exit Sub
			
			ubTemp = UBound(mTempList)
			
			If miTempIndex < 0 Then Exit Sub 'not expected
			
			If miTempIndex > ubTemp Then Exit Sub 'not expected
			
			' The array grows by one and the copy goes into the new last slot, which becomes the
			' selected index, so the list box item added below lines up with it.
			ReDim Preserve mTempList(ubTemp + 1)
			mTempList(ubTemp + 1) = New ServerID()
			
			SourceIndex = miTempIndex
			miTempIndex = ubTemp + 1
			
			With mTempList(miTempIndex)
				.Name = mTempList(SourceIndex).Name
				.loginName = mTempList(SourceIndex).loginName
				.pass = mTempList(SourceIndex).pass
				.hostName = mTempList(SourceIndex).hostName
				.IP = mTempList(SourceIndex).IP
				.port = mTempList(SourceIndex).port
			End With
			
			' A copy gets a numbered name. "Home" becomes "Home #2". "Home #3" is split at " #"
			' into "Home #" and 3, then counts up to the first number not already used by an
			' existing name: with "Home #4" taken, the copy is "Home #5".
			NewName = mTempList(miTempIndex).Name.Trim
			
			If NewName.Length > 0 Then
				usingNumber = 2
				count = NewName.IndexOf(" #")
				' count > 0 requires text before " #", and the next check requires at least one
				' character after it; "Home #" fails the second check and becomes "Home # #2".
				If count > 0 Then
					If Not (count + 1 >= NewName.Length - 1) Then
						vbr = NewName.Substring(count + 2, NewName.Length - count - 2)
						If IsNumeric(vbr) Then
							' The number is limited to below 1073741823 before CInt, so the later
							' increment cannot overflow Integer.
							If Val(vbr) > 0 And Val(vbr) < 1073741823 Then
								usingNumber = CInt(vbr)
								NewName = NewName.Substring(0, count) & " #"
								
Increment:
								Success = False
								usingNumber = usingNumber + 1
								possNewName = NewName & usingNumber.ToString
								
								' Only indices 0 to ubTemp are searched, which are the entries
								' that existed before the copy, so the copy never matches its own
								' name.
								For count = 0 To ubTemp
									If String.Equals(mTempList(count).Name.Trim, possNewName) Then
										Success = True
										Exit For
									End If
								Next count
								
								If Success Then GoTo Increment
								
								' IF REACHED HERE WE SUCCEEDED!
								NewName = possNewName
							Else
								' When the suffix is not a usable number, " #2" is appended
								' without checking for duplicates; this also applies to the two
								' branches below.
								NewName = NewName & " #" & usingNumber.ToString
							End If
						Else
							NewName = NewName & " #" & usingNumber.ToString
						End If
					Else
						NewName = NewName & " #" & usingNumber.ToString
					End If
				Else
					NewName = NewName & " #" & usingNumber.ToString
				End If
				
				' An empty source name leaves the copy unnamed and adds an empty list item.
				mTempList(miTempIndex).Name = NewName
			End If
			
			With lbxServerList
				.BeginUpdate()
				.Items.Add(NewName)
				.EndUpdate()
			End With
			
			lbxServerList.SelectedIndex = miTempIndex
			
			With tbxServerName
				If .Visible Then
					If .Enabled Then
						.Focus()
					End If
				End If
			End With
			
		Catch ex As Exception
			If errMsgOn Then
				errRaw = "K>>QoX_[xB_g;fmUCgVwxlOfr?]e`ldp=LA[pmkjLd[aiCN\Db=DeK>@TV]Kw=G[Ko=lRYgKFYiXP]I["
				errMsg = Decrypt(errRaw, String.Empty, String.Empty, decryptOut)
				MessageBox.Show(errMsg & ex.Message)
			End If
			Exit Sub
		End Try
	End Sub
	
	''' <summary>
	''' Left goes to Check and Right to New, continuing the button ring.
	''' </summary>
	Private Sub btnCopy_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnCopy.KeyDown
		Try
			
			Select Case e.KeyCode
				Case Keys.Left
					e.Handled = True
					With btnCheck
						If .Visible Then
							If .Enabled Then
								.Focus()
							End If
						End If
					End With
				Case Keys.Right
					e.Handled = True
					With btnNew
						If .Visible Then
							If .Enabled Then
								.Focus()
							End If
						End If
					End With
			End Select
			
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
		
		Dim newIndex As Integer
		
		Dim errRaw As String
		Dim errMsg As String
		Dim decryptOut As String
		
		Try
			
			' An empty list starts the array at index 0; otherwise a new slot is appended after
			' the current last.
			If mTempList Is Nothing Then
				newIndex = 0
			Else
				newIndex = UBound(mTempList) + 1
			End If
			
			ReDim Preserve mTempList(newIndex)
			mTempList(newIndex) = New ServerID()
			
			miTempIndex = newIndex
			
			With lbxServerList
				.BeginUpdate()
				' An empty list item is added for the blank entry so the list box index matches
				' the array index set as selected next.
				.Items.Add(String.Empty)
				.EndUpdate()
			End With
			
			lbxServerList.SelectedIndex = miTempIndex
			
			With tbxServerName
				If .Visible Then
					If .Enabled Then
						.Focus()
					End If
				End If
			End With
			
		Catch ex As Exception
			If errMsgOn Then
				errRaw = "oxlvGf;iHy_kUq?QX`NxqvD^gnyhg_j^j\kBTDnaEcwMbIgt\vkq;vHyK[qaUIMLHNScFKIJpni]T["
				errMsg = Decrypt(errRaw, String.Empty, String.Empty, decryptOut)
				MessageBox.Show(errMsg & ex.Message)
			End If
			Exit Sub
		End Try
	End Sub
	''' <summary>
	''' Right leaves the button ring for the server name box, caret at the start.
	''' </summary>
	Private Sub btnNew_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnNew.KeyDown
		Try
			
			Select Case e.KeyCode
				Case Keys.Left
					e.Handled = True
					With btnCopy
						If .Visible Then
							If .Enabled Then
								.Focus()
							End If
						End If
					End With
				Case Keys.Right
					e.Handled = True
					With tbxServerName
						If .Visible Then
							If .Enabled Then
								.SelectionLength = 0
								.SelectionStart = 0
								.Focus()
							End If
						End If
					End With
					Exit Sub
			End Select
			
		Catch ex As Exception
			
		End Try
	End Sub
	
	Private Sub btnCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheck.Click
		
		Dim Success As Boolean
		
		Dim scEr As String
		Dim RawStr As String
		Dim reasonInvalid As String
		
		Dim VBr As String
		
		Dim errRaw As String
		Dim errMsg As String
		Dim decryptOut As String
		
		Try
			
			' Checks only the single selected entry, and only its on-screen values, not the stored
			' array entry.
			If lbxServerList.SelectedItems.Count <> 1 Then Exit Sub
			
			' Success here means "show the failure message": it is set when the login name is
			' blank or when ValidServerEntry rejects the entry.
			reasonInvalid = String.Empty
			Success = False
			
			' VALIDATE LOGIN NAME
			If tbxLoginName.Text.Trim.Length = 0 Then
				Success = True
			End If
			
			' MASSIVE VALIDATION CHECK
			If Not Success Then
				' ValidServerEntry fills reasonInvalid when it fails; on success a decoded message
				' is shown in dark green in labConnectionError.
				If ValidServerEntry(tbxServerName.Text, tbxIP1.Text, tbxIP2.Text, tbxIP3.Text, tbxIP4.Text, tbxServerPort.Text, reasonInvalid) Then
					'Success
					RawStr = ";nKneAwclw<ApXSHjCjO?zK?<nRbI@clu;fe=>y@<jrIDVSOFmX@uNN@fFK]rY\LEsKqSWnOs]q["
					labConnectionError.ForeColor = Color.DarkGreen
					scEr = Decrypt(RawStr, String.Empty, String.Empty, VBr)
					labConnectionError.Text = scEr
				Else
					Success = True ' NOT VALID
				End If
			End If
			
			' The failure text is decoded and shown in red followed by reasonInvalid, which stays
			' empty for a blank login name.
			If Success Then
				RawStr = ";ZpEPuKFVnhhfhlkp<rpnTd@d]@["
				scEr = Decrypt(RawStr, String.Empty, String.Empty, VBr)
				
				labConnectionError.ForeColor = Color.Red
				labConnectionError.Text = scEr & reasonInvalid
			End If
			
		Catch ex As Exception
			If errMsgOn Then
				errRaw = "CgSzqzvGHr\nJ<yumCij_GBB?=cVG<;@MXkghFPH=LrFtPJksJ=C?XMEKxkivr;CMI`hm\^H\Rg?QSE[]"
				errMsg = Decrypt(errRaw, String.Empty, String.Empty, decryptOut)
				MessageBox.Show(errMsg & ex.Message)
			End If
		End Try
	End Sub
	''' <summary>
	''' Left goes to Delete and Right to Copy, continuing the button ring.
	''' </summary>
	Private Sub btnCheck_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnCheck.KeyDown
		
		Try
			
			Select Case e.KeyCode
				Case Keys.Left
					e.Handled = True
					With btnDelete
						If .Visible Then
							If .Enabled Then
								.Focus()
							End If
						End If
					End With
				Case Keys.Right
					e.Handled = True
					
					With btnCopy
						If .Visible Then
							If .Enabled Then
								.Focus()
							End If
						End If
					End With
			End Select
			
		Catch ex As Exception
		End Try
	End Sub
End Class
