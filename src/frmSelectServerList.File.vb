' Saves and loads a server list file for this form, and handles the File menu's Open, Save As and
' Close items. Saving builds one string of marker pairs made by Hash from tag text, each pair
' wrapping a value passed through Encrypt; opening walks that string with a cursor that only moves
' forward, passing each value through modRegOps.Decrypt. The pass hint and app pass are keyed with
' modMessenger.homeSite, while the saved index and the server fields are keyed with
' modMessenger.appPass, so loading sets appPass from the file before reading those fields and puts
' back the caller's appPass and passHint before it returns. The shared fields mTempList and
' miTempIndex carry the list between the two: Save As writes them out, and Open fills them and
' then rebuilds lbxServerList and its selection.
Imports System.IO
Imports System.Net
Imports System.Text

Partial Friend Class frmSelectServerList
	Inherits System.Windows.Forms.Form

#Region " Open "

	''' <summary>
	''' Returns True only when the file exists, has non-blank text, holds both wrapper markers and
	''' passes the app pass check; only then is mTempList replaced. A missing file or blank text
	''' returns False and leaves mTempList as it was, while miTempIndex can already be set by the
	''' time a later step fails.
	''' </summary>
	Private Function OpenRemoteServerList(ByVal sFileName As String) As Boolean
		'/// Method that opens a file containing saved servers.

		Dim sSaveAppPassWordForFirstLoginItem As String
		Dim sContents As String
		Dim s2 As String
		Dim sSavePassHintForFirstLoginItem As String
		Dim sErrorResponse As String
		Dim sErrorResponse2 As String
		Dim bStop As Boolean
		Dim iListIndex As Integer
		' Read cursor into sContents. Each field search starts here and, when it finds its value,
		' moves the cursor past that field's end marker, so fields must appear in the order they
		' are read.
		Dim iNumberOfCharactersProcessedInString As Integer
		Dim x As Integer
		Dim iEndServer As Integer
		Dim iServerListCount As Integer
		Dim iEndServerList As Integer
		Dim iStart As Integer
		Dim iNumberOfCharactersInContents As Integer
		Dim iStartIndex As Integer
		Dim iEndIndex As Integer
		Dim iNumberOfItemsInList As Integer
		Dim sApostropheAppPass As String
		Dim sApostropheEndAppPass As String
		Dim sApostropheStartHostName As String
		Dim sApostropheEndHostName As String
		Dim stmp2 As String
		Dim sApostropheStartIP As String
		Dim sApostropheEndIP As String
		Dim sApostropheStartLoginName As String
		Dim sApostropheEndLoginName As String
		Dim sApostropheStartName As String
		Dim sApostropheEndName As String
		Dim sApostropheStartPass As String
		Dim sApostropheEndPass As String
		Dim sApostrophePassHint As String
		Dim sApostropheEndPassHint As String
		Dim sApostropheStartPort As String
		Dim sApostropheEndPort As String
		Dim stmp As String
		Dim sApostropheStartRemoteServerList As String
		Dim sApostropheEndRemoteServerList As String
		Dim sApostropheStartServer As String
		Dim sApostropheEndServer As String
		Dim sApostropheStartServerList As String
		Dim sApostropheEndServerList As String
		Dim sApostropheLastServerListIndex As String
		Dim sApostropheEndServerListIndex As String
		Dim s As String
		Dim response() As ServerID
		Dim bNewServer As Boolean
		Dim bReadOK As Boolean
		Dim fs As System.IO.FileStream
		Dim sr As System.IO.StreamReader
		Dim e As Exception
		Dim ex As Exception
		Dim sTitle As String
		Dim sPrivacyAlert As String

		' The reader searches for these exact strings, so Hash must give the same output here as
		' in SaveRemoteServerList for the same tag text, or no field will ever be found.
		sApostropheStartRemoteServerList = Hash("<RemoteServerListFile>")
		sApostropheEndRemoteServerList = Hash("</RemoteServerListFile>")
		sApostrophePassHint = Hash("<PassHint>")
		sApostropheEndPassHint = Hash("</PassHint>")
		sApostropheAppPass = Hash("<AppPass>")
		sApostropheEndAppPass = Hash("</AppPass>")
		sApostropheLastServerListIndex = Hash("<ServerListIndex>")
		sApostropheEndServerListIndex = Hash("</ServerListIndex>")
		sApostropheStartServerList = Hash("<ServerList>")
		sApostropheEndServerList = Hash("</ServerList>")
		sApostropheStartServer = Hash("<Server>")
		sApostropheEndServer = Hash("</Server>")
		sApostropheStartName = Hash("<Name>")
		sApostropheEndName = Hash("</Name>")
		sApostropheStartLoginName = Hash("<LoginName>")
		sApostropheEndLoginName = Hash("</LoginName>")
		sApostropheStartPass = Hash("<Pass>")
		sApostropheEndPass = Hash("</Pass>")
		sApostropheStartHostName = Hash("<HostName>")
		sApostropheEndHostName = Hash("</HostName>")
		sApostropheStartIP = Hash("<IP>")
		sApostropheEndIP = Hash("</IP>")
		sApostropheStartPort = Hash("<Port>")
		sApostropheEndPort = Hash("</Port>")

		Try
			bReadOK = False
			response = Nothing
			' Starts at -1 so the first server found is stored at index 0.
			iServerListCount = -1
			' Snapshot of the caller's globals. Reading the file overwrites appPass and passHint
			' so that Decrypt can use the file's appPass as the key for later fields; every exit
			' after that puts these saved values back.
			sSaveAppPassWordForFirstLoginItem = modMessenger.appPass
			sSavePassHintForFirstLoginItem = modMessenger.passHint
			If File.Exists(sFileName) Then
				fs = New System.IO.FileStream(sFileName, System.IO.FileMode.Open)
				sr = New System.IO.StreamReader(fs)
				' sContents is read only when the stream has at least one byte.
				If fs.Length > 0 Then
					sContents = sr.ReadToEnd
				End If
				' The reader is closed before the stream it wraps; both are released before any
				' parsing starts.
				If Not sr Is Nothing Then
					sr.Close()
					sr = Nothing
				End If
				If Not fs Is Nothing Then
					fs.Close()
					fs = Nothing
				End If
				If sContents.Trim.Length > 0 Then
					iNumberOfCharactersInContents = sContents.Length
					iNumberOfCharactersProcessedInString = 0
					' If the opening wrapper marker is missing, the method leaves before it has
					' changed any global.
					iStart = sContents.IndexOf(sApostropheStartRemoteServerList)
					If iStart < 0 OrElse iStart + sApostropheStartRemoteServerList.Length > iNumberOfCharactersInContents Then
						Return False
					End If
					x = sContents.IndexOf(sApostropheEndRemoteServerList, iStart + sApostropheStartRemoteServerList.Length)
					If x < 0 Then
						Return False
					End If
					' Cuts sContents down to the text between the wrapper markers, so every later
					' index is relative to that body. Example: a 10-character start marker at 0
					' and the end marker at 50 give Substring(10, 40).
					If iStart >= 0 AndAlso x + sApostropheEndRemoteServerList.Length <= iNumberOfCharactersInContents Then
						sContents = sContents.Substring(iStart + sApostropheStartRemoteServerList.Length, x - (iStart + sApostropheStartRemoteServerList.Length))
						iNumberOfCharactersInContents = sContents.Length
					End If

					' Any exception while reading the hint or app pass restores both globals and
					' returns False instead of reaching the outer handler.
					Try
						If iNumberOfCharactersProcessedInString < iNumberOfCharactersInContents Then
							' IndexOf with a start position returns either a position at or after
							' the cursor or -1, so this test is a found check. A missing PassHint
							' block leaves passHint unchanged and moves on to AppPass.
							iStartIndex = sContents.IndexOf(sApostrophePassHint, iNumberOfCharactersProcessedInString)
							If iStartIndex >= iNumberOfCharactersProcessedInString Then
								iNumberOfCharactersProcessedInString = iStartIndex + sApostrophePassHint.Length
								If iNumberOfCharactersProcessedInString < iNumberOfCharactersInContents Then
									iEndIndex = sContents.IndexOf(sApostropheEndPassHint, iNumberOfCharactersProcessedInString)
									If iEndIndex >= iNumberOfCharactersProcessedInString Then
										s = sContents.Substring(iNumberOfCharactersProcessedInString, iEndIndex - iNumberOfCharactersProcessedInString)
										' An empty hint clears passHint; otherwise the hint is
										' decrypted with homeSite as the key and trimmed.
										If s.Length = 0 Then
											modMessenger.passHint = String.Empty
										Else
											modMessenger.passHint = modRegOps.Decrypt(s, String.Empty, modMessenger.homeSite, s2).Trim
										End If
										iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndPassHint.Length
									End If
								End If
							End If
						End If
						If iNumberOfCharactersProcessedInString < iNumberOfCharactersInContents Then
							iStartIndex = sContents.IndexOf(sApostropheAppPass, iNumberOfCharactersProcessedInString)
							If iStartIndex >= iNumberOfCharactersProcessedInString Then
								iNumberOfCharactersProcessedInString = iStartIndex + sApostropheAppPass.Length
								If iNumberOfCharactersProcessedInString < iNumberOfCharactersInContents Then
									iEndIndex = sContents.IndexOf(sApostropheEndAppPass, iNumberOfCharactersProcessedInString)
									If iEndIndex >= iNumberOfCharactersProcessedInString Then
										s = sContents.Substring(iNumberOfCharactersProcessedInString, iEndIndex - iNumberOfCharactersProcessedInString)
										' A present but empty AppPass value aborts the load. A
										' missing AppPass block is different: appPass keeps the
										' caller's value and parsing goes on.
										If s.Length > 0 Then
											modMessenger.appPass = modRegOps.Decrypt(s, String.Empty, modMessenger.homeSite, s2).Trim
										Else
											sContents = String.Empty
											modMessenger.appPass = sSaveAppPassWordForFirstLoginItem
											modMessenger.passHint = sSavePassHintForFirstLoginItem
											Return False
										End If
										iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndAppPass.Length
									End If
								End If
							End If
						End If
						s = ";pa@>M;sMwJZdQD_su@paivutS`sGU;cIFcCbztFfHFer^fPWPXjl]m["
						stmp = String.Intern(modRegOps.Decrypt(s, String.Empty, String.Empty, s2))
						' The file's app pass is accepted if it matches the value decrypted just
						' above or the caller's own appPass. Because AndAlso short-circuits,
						' AppLoginPass is called only when both comparisons fail, and the load
						' goes on only if it returns True.
						If Not String.Equals(modMessenger.appPass, stmp) AndAlso Not String.Equals(modMessenger.appPass, sSaveAppPassWordForFirstLoginItem) AndAlso Not modMessenger.AppLoginPass() Then
							sContents = String.Empty
							modMessenger.appPass = sSaveAppPassWordForFirstLoginItem
							modMessenger.passHint = sSavePassHintForFirstLoginItem
							Return False
						End If
					Catch e
						'/// Error decrypting, reading, or parsing the entire contents of this apostrophe.
						sContents = String.Empty
						modMessenger.appPass = sSaveAppPassWordForFirstLoginItem
						modMessenger.passHint = sSavePassHintForFirstLoginItem
						Return False
					End Try

					' The saved list position is decrypted with the file's app pass. Non-numeric
					' text gives -1, and a numeric value outside Integer range makes CInt throw,
					' so the outer Catch returns False.
					If iNumberOfCharactersProcessedInString < iNumberOfCharactersInContents Then
						iStartIndex = sContents.IndexOf(sApostropheLastServerListIndex, iNumberOfCharactersProcessedInString)
						If iStartIndex >= iNumberOfCharactersProcessedInString Then
							iNumberOfCharactersProcessedInString = iStartIndex + sApostropheLastServerListIndex.Length
							If iNumberOfCharactersProcessedInString < iNumberOfCharactersInContents Then
								iEndIndex = sContents.IndexOf(sApostropheEndServerListIndex, iNumberOfCharactersProcessedInString)
								If iEndIndex >= iNumberOfCharactersProcessedInString Then
									s = sContents.Substring(iNumberOfCharactersProcessedInString, iEndIndex - iNumberOfCharactersProcessedInString)
									stmp = modRegOps.Decrypt(s, String.Empty, modMessenger.appPass, s2)
									If IsNumeric(stmp) Then
										miTempIndex = CInt(stmp)
									Else
										miTempIndex = -1
									End If
									iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndServerListIndex.Length
								End If
							End If
						End If
					End If

					' The position of the ServerList end marker bounds the server loop; the loop
					' stops once the cursor is no longer before it.
					If iNumberOfCharactersProcessedInString < iNumberOfCharactersInContents Then
						iStartIndex = sContents.IndexOf(sApostropheStartServerList, iNumberOfCharactersProcessedInString)
						If iStartIndex >= iNumberOfCharactersProcessedInString Then
							iNumberOfCharactersProcessedInString = iStartIndex + sApostropheStartServerList.Length
							If iNumberOfCharactersProcessedInString < iNumberOfCharactersInContents Then
								iEndIndex = sContents.IndexOf(sApostropheEndServerList, iNumberOfCharactersProcessedInString)
								If iEndIndex >= iNumberOfCharactersProcessedInString Then
									iEndServerList = iEndIndex
									iServerListCount = -1
									bStop = False
									' Each pass reads one Server block. The loop ends when the
									' cursor reaches the list end or when a Server start or end
									' marker cannot be found after the cursor.
									Do Until bStop
										bNewServer = False
										If iNumberOfCharactersProcessedInString < iEndServerList Then
											iStartIndex = sContents.IndexOf(sApostropheStartServer, iNumberOfCharactersProcessedInString)
											If iStartIndex >= iNumberOfCharactersProcessedInString Then
												iNumberOfCharactersProcessedInString = iStartIndex + sApostropheStartServer.Length
												If iNumberOfCharactersProcessedInString < iEndServerList Then
													iEndIndex = sContents.IndexOf(sApostropheEndServer, iNumberOfCharactersProcessedInString)
													If iEndIndex >= iNumberOfCharactersProcessedInString Then
														iEndServer = iEndIndex

														' Name has to be the first field of a block. A
														' decrypted name that is empty or only whitespace
														' creates no entry, and bNewServer stays False so
														' the block's other fields are not read.
														If iNumberOfCharactersProcessedInString < iEndServer Then
															iStartIndex = sContents.IndexOf(sApostropheStartName, iNumberOfCharactersProcessedInString)
															If iStartIndex >= iNumberOfCharactersProcessedInString Then
																iNumberOfCharactersProcessedInString = iStartIndex + sApostropheStartName.Length
																If iNumberOfCharactersProcessedInString < iEndServer Then
																	iEndIndex = sContents.IndexOf(sApostropheEndName, iNumberOfCharactersProcessedInString)
																	If iEndIndex >= iNumberOfCharactersProcessedInString Then
																		s = sContents.Substring(iNumberOfCharactersProcessedInString, iEndIndex - iNumberOfCharactersProcessedInString)
																		stmp = modRegOps.Decrypt(s, String.Empty, modMessenger.appPass, s2)
																		If stmp.Trim.Length > 0 Then
																			iServerListCount = iServerListCount + 1
																			' The array grows by one slot per accepted server.
																			' Example: when the third name is accepted,
																			' iServerListCount goes from 1 to 2 and response
																			' gets length 3.
																			ReDim Preserve response(iServerListCount)
																			response(iServerListCount) = New ServerID
																			response(iServerListCount).name = stmp
																			bNewServer = True
																		End If
																		iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndName.Length
																	End If
																End If
															End If
														End If

														' The remaining fields are read in the fixed order
														' LoginName, Pass, HostName, IP, Port, the same
														' order SaveRemoteServerList writes them. A field
														' that is not found keeps whatever New ServerID gave
														' it.
														If bNewServer Then
															If iNumberOfCharactersProcessedInString < iEndServer Then
																iStartIndex = sContents.IndexOf(sApostropheStartLoginName, iNumberOfCharactersProcessedInString)
																If iStartIndex >= iNumberOfCharactersProcessedInString Then
																	iNumberOfCharactersProcessedInString = iStartIndex + sApostropheStartLoginName.Length
																	If iNumberOfCharactersProcessedInString < iEndServer Then
																		iEndIndex = sContents.IndexOf(sApostropheEndLoginName, iNumberOfCharactersProcessedInString)
																		If iEndIndex >= iNumberOfCharactersProcessedInString Then
																			s = sContents.Substring(iNumberOfCharactersProcessedInString, iEndIndex - iNumberOfCharactersProcessedInString)
																			response(iServerListCount).loginName = modRegOps.Decrypt(s, String.Empty, modMessenger.appPass, s2)
																			iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndLoginName.Length
																		End If
																	End If
																End If
															End If
															If iNumberOfCharactersProcessedInString < iEndServer Then
																iStartIndex = sContents.IndexOf(sApostropheStartPass, iNumberOfCharactersProcessedInString)
																If iStartIndex >= iNumberOfCharactersProcessedInString Then
																	iNumberOfCharactersProcessedInString = iStartIndex + sApostropheStartPass.Length
																	If iNumberOfCharactersProcessedInString < iEndServer Then
																		iEndIndex = sContents.IndexOf(sApostropheEndPass, iNumberOfCharactersProcessedInString)
																		If iEndIndex >= iNumberOfCharactersProcessedInString Then
																			s = sContents.Substring(iNumberOfCharactersProcessedInString, iEndIndex - iNumberOfCharactersProcessedInString)
																			response(iServerListCount).pass = modRegOps.Decrypt(s, String.Empty, modMessenger.appPass, s2)
																			iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndPass.Length
																		End If
																	End If
																End If
															End If
															If iNumberOfCharactersProcessedInString < iEndServer Then
																iStartIndex = sContents.IndexOf(sApostropheStartHostName, iNumberOfCharactersProcessedInString)
																If iStartIndex >= iNumberOfCharactersProcessedInString Then
																	iNumberOfCharactersProcessedInString = iStartIndex + sApostropheStartHostName.Length
																	If iNumberOfCharactersProcessedInString < iEndServer Then
																		iEndIndex = sContents.IndexOf(sApostropheEndHostName, iNumberOfCharactersProcessedInString)
																		If iEndIndex >= iNumberOfCharactersProcessedInString Then
																			s = sContents.Substring(iNumberOfCharactersProcessedInString, iEndIndex - iNumberOfCharactersProcessedInString)
																			response(iServerListCount).hostName = modRegOps.Decrypt(s, String.Empty, modMessenger.appPass, s2)
																			iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndHostName.Length
																		End If
																	End If
																End If
															End If
															If iNumberOfCharactersProcessedInString < iEndServer Then
																iStartIndex = sContents.IndexOf(sApostropheStartIP, iNumberOfCharactersProcessedInString)
																If iStartIndex >= iNumberOfCharactersProcessedInString Then
																	iNumberOfCharactersProcessedInString = iStartIndex + sApostropheStartIP.Length
																	If iNumberOfCharactersProcessedInString < iEndServer Then
																		iEndIndex = sContents.IndexOf(sApostropheEndIP, iNumberOfCharactersProcessedInString)
																		If iEndIndex >= iNumberOfCharactersProcessedInString Then
																			s = sContents.Substring(iNumberOfCharactersProcessedInString, iEndIndex - iNumberOfCharactersProcessedInString)
																			stmp2 = modRegOps.Decrypt(s, String.Empty, modMessenger.appPass, s2)
																			Try
																				response(iServerListCount).IP = IPAddress.Parse(stmp2)
																			Catch ex
																				response(iServerListCount).IP = IPAddress.Parse("0.0.0.0")
																				If modMessenger.errMsgOn Then
																					sTitle = modRegOps.Decrypt("oKMuhpT_y`j;qOg_BmHNitrwrMeekGov>wn=J?Td?x^[BqJ_a\RuyIXBN;zvPdl;Wlp[]", String.Empty, String.Empty, sErrorResponse)
																					MessageBox.Show(sTitle & ex.Message)
																				End If
																			End Try

																			iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndIP.Length
																		End If
																	End If
																End If
															End If
															If iNumberOfCharactersProcessedInString < iEndServer Then
																iStartIndex = sContents.IndexOf(sApostropheStartPort, iNumberOfCharactersProcessedInString)
																If iStartIndex >= iNumberOfCharactersProcessedInString Then
																	iNumberOfCharactersProcessedInString = iStartIndex + sApostropheStartPort.Length
																	If iNumberOfCharactersProcessedInString < iEndServer Then
																		iEndIndex = sContents.IndexOf(sApostropheEndPort, iNumberOfCharactersProcessedInString)
																		If iEndIndex >= iNumberOfCharactersProcessedInString Then
																			s = sContents.Substring(iNumberOfCharactersProcessedInString, iEndIndex - iNumberOfCharactersProcessedInString)
																			stmp = modRegOps.Decrypt(s, String.Empty, modMessenger.appPass, s2)
																			' Non-numeric port text gives 0. A numeric value too
																			' large for Integer makes CInt throw, which ends the
																			' whole load through the outer Catch.
																			If IsNumeric(stmp) Then
																				response(iServerListCount).port = CInt(stmp)
																			Else
																				response(iServerListCount).port = 0
																			End If
																			iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndPort.Length
																		End If
																	End If
																End If
															End If
														End If
														iNumberOfCharactersProcessedInString = iEndIndex + sApostropheEndServer.Length
													Else
														bStop = True
													End If
												Else
													bStop = True
												End If
											Else
												bStop = True
											End If
										Else
											bStop = True
										End If
									Loop
								End If
							End If
						End If
					End If

					' Set once parsing reaches this point, even if no Server blocks were found or
					' the server list block was missing.
					bReadOK = True
				End If
			End If
			' The success path also restores the caller's app pass and hint, so the file's values
			' are used only during this parse.
			modMessenger.appPass = sSaveAppPassWordForFirstLoginItem
			modMessenger.passHint = sSavePassHintForFirstLoginItem
			' mTempList is cleared first. If no server was parsed it stays Nothing, which the Open
			' handler treats as an empty list and answers by resetting miTempIndex to -1.
			If bReadOK Then
				mTempList = Nothing
				If response Is Nothing Then
				Else
					iNumberOfItemsInList = response.Length
					ReDim mTempList(iNumberOfItemsInList - 1)
					For iListIndex = 0 To iNumberOfItemsInList - 1
						' Each entry is built with the ServerID constructor that takes the parsed
						' entry, in file order, so list positions match the saved index.
						mTempList(iListIndex) = New ServerID(response(iListIndex))
					Next iListIndex
				End If
				Return True
			Else
				Return False
			End If
		Catch ex
			If modMessenger.errMsgOn Then
				sPrivacyAlert = modRegOps.Decrypt("o[zZp<\>SXDCIoBHwrXE=bA=^TuyQ<NjR=IJAeGOL_SVXkM;lQCWKGaWmFoAlNBu;XJd^>D@VBtgmFwBb<C;WYy[]", String.Empty, String.Empty, sErrorResponse2)
				MessageBox.Show(sPrivacyAlert & ex.Message)
			End If

			modMessenger.appPass = sSaveAppPassWordForFirstLoginItem
			modMessenger.passHint = sSavePassHintForFirstLoginItem
			Return False
		End Try
	End Function

	''' <summary>
	''' Asks for an .rsl file and rebuilds lbxServerList from mTempList. Because of AndAlso,
	''' OpenRemoteServerList runs only after OK, and the list is touched only if loading succeeded.
	''' </summary>
	Private Sub mnuFilOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilOpen.Click
		Dim dlgOpen As New OpenFileDialog
		Dim iListIndex As Integer
		Dim s2 As String
		Dim ex As Exception
		Dim sPrivacyAlert As String
		Dim sErrorResponse As String

		Try
			With dlgOpen
				.CheckFileExists = True
				.CheckPathExists = True
				.DefaultExt = ".rsl"
				' Decrypt gives hidden text back as it is; as a filter it throws, and the dialog goes on without one.
				Try
					.Filter = modRegOps.Decrypt(";KLVr\_Tn]d=q]I\m<DEX_BKsLva@NEqNXCTpiriJqxVxn=RvuI?LjHagvQt[A>y;[`lN;sYOagJLUIeCi\NWv;?eaTIV]V[", String.Empty, String.Empty, s2)
				Catch exFilter As ArgumentException
				End Try
				.FilterIndex = 1
				' The dialog opens in the process's current directory, not the folder of a
				' previous file.
				.InitialDirectory = System.Environment.CurrentDirectory
				.Multiselect = False
				.Title = modRegOps.Decrypt("WygyTIwXkP^xmtGnmgkk`glHaTEH\gO;ulPFlsKnmmp[Y\t[]", String.Empty, String.Empty, s2)
				.ValidateNames = True
			End With
			If dlgOpen.ShowDialog() = DialogResult.OK AndAlso OpenRemoteServerList(dlgOpen.FileName) Then
				With lbxServerList
					.BeginUpdate()
					' Items are cleared before being refilled, so an item's index equals its index
					' in mTempList, which miTempIndex relies on.
					.Items.Clear()
					.EndUpdate()
				End With
				If mTempList Is Nothing Then
					miTempIndex = -1
				Else
					For iListIndex = 0 To mTempList.Length - 1
						With lbxServerList
							.BeginUpdate()
							.Items.Add(mTempList(iListIndex).name)
							.EndUpdate()
						End With
					Next iListIndex
				End If
				' A value of -1 clears the selection. An index outside the item range throws,
				' which the Catch below reports when errMsgOn is set.
				lbxServerList.SelectedIndex = miTempIndex
				' Focus goes to OK only when the button can take it.
				If btnOK.Visible AndAlso btnOK.Enabled Then
					btnOK.Focus()
				End If
			End If
		Catch ex
			If modMessenger.errMsgOn Then
				sPrivacyAlert = modRegOps.Decrypt("KVVOrou^QKX^qzSQf?TVogaMQQcQfSkr`uRu`wUbIMmc<?jwD`nmayt`kgGuJBR[Djnoorx?L>cMihqmG]X[", String.Empty, String.Empty, sErrorResponse)
				MessageBox.Show(sPrivacyAlert & ex.Message)
			End If
		End Try
	End Sub

#End Region

#Region " Save As "

	''' <summary>
	''' Writes mTempList and miTempIndex as one string with no separators between markers, in the
	''' same order OpenRemoteServerList reads them. Returns False after reporting any error when
	''' errMsgOn is set.
	''' </summary>
	Private Function SaveRemoteServerList(ByVal sFileName As String) As Boolean
		'/// Method for saving the current contents of ServerList to disk file.

		Dim fs As System.IO.FileStream
		Dim iComboBoxIndex As Integer
		Dim sApostropheAppPass As String
		Dim sApostropheEndAppPass As String
		Dim sContents As StringBuilder
		Dim s2 As String
		Dim sApostropheStartHostName As String
		Dim sApostropheEndHostName As String
		Dim sApostropheStartIP As String
		Dim sApostropheEndIP As String
		Dim sApostropheStartLoginName As String
		Dim sApostropheEndLoginName As String
		Dim sApostropheStartName As String
		Dim sApostropheEndName As String
		Dim sApostropheStartPass As String
		Dim sApostropheEndPass As String
		Dim sApostrophePassHint As String
		Dim sApostropheEndPassHint As String
		Dim sApostropheStartPort As String
		Dim sApostropheEndPort As String
		Dim sResponse As String
		Dim sApostropheStartRemoteServerList As String
		Dim sApostropheEndRemoteServerList As String
		Dim sApostropheStartServer As String
		Dim sApostropheEndServer As String
		Dim sApostropheStartServerList As String
		Dim sApostropheEndServerList As String
		Dim sApostropheLastServerListIndex As String
		Dim sApostropheEndServerListIndex As String
		Dim iTextLength As Integer
		Dim sw As System.IO.StreamWriter
		Dim ex As Exception
		Dim sPrivacyAlert As String
		Dim sErrorResponse As String
		Dim sErrorResponse2 As String

		sApostropheStartRemoteServerList = Hash("<RemoteServerListFile>")
		sApostropheEndRemoteServerList = Hash("</RemoteServerListFile>")
		sApostrophePassHint = Hash("<PassHint>")
		sApostropheEndPassHint = Hash("</PassHint>")
		sApostropheAppPass = Hash("<AppPass>")
		sApostropheEndAppPass = Hash("</AppPass>")
		sApostropheLastServerListIndex = Hash("<ServerListIndex>")
		sApostropheEndServerListIndex = Hash("</ServerListIndex>")
		sApostropheStartServerList = Hash("<ServerList>")
		sApostropheEndServerList = Hash("</ServerList>")
		sApostropheStartServer = Hash("<Server>")
		sApostropheEndServer = Hash("</Server>")
		sApostropheStartName = Hash("<Name>")
		sApostropheEndName = Hash("</Name>")
		sApostropheStartLoginName = Hash("<LoginName>")
		sApostropheEndLoginName = Hash("</LoginName>")
		sApostropheStartPass = Hash("<Pass>")
		sApostropheEndPass = Hash("</Pass>")
		sApostropheStartHostName = Hash("<HostName>")
		sApostropheEndHostName = Hash("</HostName>")
		sApostropheStartIP = Hash("<IP>")
		sApostropheEndIP = Hash("</IP>")
		sApostropheStartPort = Hash("<Port>")
		sApostropheEndPort = Hash("</Port>")

		Try
			' FileMode.Create makes a new file or cuts an existing one to zero length, so a
			' failure later in the method can leave an empty or partial file behind.
			fs = New System.IO.FileStream(sFileName, System.IO.FileMode.Create)
			sw = New System.IO.StreamWriter(fs)

			Try
				sContents = New StringBuilder
				sContents.Append(sApostropheStartRemoteServerList)
				' Hint and app pass are keyed with homeSite, the same key the reader uses for
				' these two values before it knows the app pass.
				sResponse = Encrypt(modMessenger.passHint, String.Empty, modMessenger.homeSite, s2)
				sContents.Append(sApostrophePassHint)
				sContents.Append(sResponse)
				sContents.Append(sApostropheEndPassHint)
				sResponse = Encrypt(modMessenger.appPass, String.Empty, modMessenger.homeSite, s2)
				sContents.Append(sApostropheAppPass)
				sContents.Append(sResponse)
				sContents.Append(sApostropheEndAppPass)
				' The selected position and every server field are keyed with the current appPass.
				' The reader later decrypts them with the app pass it read from this same file.
				sResponse = Encrypt(miTempIndex.ToString, String.Empty, modMessenger.appPass, s2)
				sContents.Append(sApostropheLastServerListIndex)
				sContents.Append(sResponse)
				sContents.Append(sApostropheEndServerListIndex)
				sContents.Append(sApostropheStartServerList)
				If mTempList Is Nothing Then
				Else
					For iComboBoxIndex = 0 To mTempList.Length - 1
						' Entries with a zero-length name are skipped. The reader would also drop
						' names that are only whitespace, so such entries are written but never
						' loaded back.
						If mTempList(iComboBoxIndex).name.Length > 0 Then
							sContents.Append(sApostropheStartServer)

							sResponse = Encrypt(mTempList(iComboBoxIndex).name, String.Empty, modMessenger.appPass, s2)
							sContents.Append(sApostropheStartName)
							sContents.Append(sResponse)
							sContents.Append(sApostropheEndName)

							sResponse = Encrypt(mTempList(iComboBoxIndex).loginName, String.Empty, modMessenger.appPass, s2)
							sContents.Append(sApostropheStartLoginName)
							sContents.Append(sResponse)
							sContents.Append(sApostropheEndLoginName)

							sResponse = Encrypt(mTempList(iComboBoxIndex).pass, String.Empty, modMessenger.appPass, s2)
							sContents.Append(sApostropheStartPass)
							sContents.Append(sResponse)
							sContents.Append(sApostropheEndPass)

							sResponse = Encrypt(mTempList(iComboBoxIndex).hostName, String.Empty, modMessenger.appPass, s2)
							sContents.Append(sApostropheStartHostName)
							sContents.Append(sResponse)
							sContents.Append(sApostropheEndHostName)

							' The IP is written as its text form so the reader can turn it back
							' with IPAddress.Parse.
							sResponse = Encrypt(mTempList(iComboBoxIndex).IP.ToString, String.Empty, modMessenger.appPass, s2)
							sContents.Append(sApostropheStartIP)
							sContents.Append(sResponse)
							sContents.Append(sApostropheEndIP)

							' Port is written as decimal text; the reader accepts it again only if
							' IsNumeric approves it.
							iTextLength = mTempList(iComboBoxIndex).port
							sResponse = Encrypt(iTextLength.ToString, String.Empty, modMessenger.appPass, s2)
							sContents.Append(sApostropheStartPort)
							sContents.Append(sResponse)
							sContents.Append(sApostropheEndPort)

							sContents.Append(sApostropheEndServer)
						End If
					Next iComboBoxIndex
				End If
				sContents.Append(sApostropheEndServerList)
				sContents.Append(sApostropheEndRemoteServerList)

				' The whole document goes out in one Write call; nothing reaches the file until
				' the builder is complete.
				sw.Write(sContents.ToString)

				If Not sw Is Nothing Then
					sw.Close()
					sw = Nothing
				End If
				If Not fs Is Nothing Then
					fs.Close()
					fs = Nothing
				End If
				Return True
			Catch ex
				If Not sw Is Nothing Then
					sw.Close()
					sw = Nothing
				End If
				If Not fs Is Nothing Then
					fs.Close()
					fs = Nothing
				End If
				If modMessenger.errMsgOn Then
					sPrivacyAlert = Decrypt("O`kT`Wsr]=OItPtdg_fj>GrUqopvPltrD=XasbZ_JVSucnDjBLggrw<FgI[SYS@VjI?ci]=HAVHmc_aUWFAcFyCnJJ;\SJBBWzC[]", String.Empty, String.Empty, sErrorResponse)
					MessageBox.Show(sPrivacyAlert & ex.Message)
				End If
				Return False
			End Try
		Catch ex
			If modMessenger.errMsgOn Then
				sPrivacyAlert = Decrypt("w^QTDtoWV\^?mmYn_F;eo?AUUHU[G?XqP[pHFpx\=A@EggcNFZSfop_PFI@zHi^pghWAGIfdEtEQzvbDVKMTcEc[]", String.Empty, String.Empty, sErrorResponse2)
				MessageBox.Show(sPrivacyAlert & ex.Message)
			End If
			Return False
		End Try
	End Function

	''' <summary>
	''' Asks for a target file and saves to it. A failed save has already shown its own message
	''' inside SaveRemoteServerList when errMsgOn is set, so nothing more is done with the False
	''' result here.
	''' </summary>
	Private Sub mnuFilSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilSaveAs.Click
		Dim dlgSave As New SaveFileDialog
		Dim s2 As String
		Dim ex As Exception
		Dim sPrivacyAlert As String
		Dim sErrorResponse As String

		Try
			With dlgSave
				' With DefaultExt, a name typed without an extension gets .rsl added.
				.AddExtension = True
				.DefaultExt = ".rsl"
				' Decrypt gives hidden text back as it is; as a filter it throws, and the dialog goes on without one.
				Try
					.Filter = modRegOps.Decrypt(";KLVr\_Tn]d=q]I\m<DEX_BKsLva@NEqNXCTpiriJqxVxn=RvuI?LjHagvQt[A>y;[`lN;sYOagJLUIeCi\NWv;?eaTIV]V[", String.Empty, String.Empty, s2)
				Catch exFilter As ArgumentException
				End Try
				.FilterIndex = 1
				.InitialDirectory = System.Environment.CurrentDirectory
				' The user is asked before an existing file is replaced, because
				' SaveRemoteServerList truncates it without asking.
				.OverwritePrompt = True
				.Title = modRegOps.Decrypt("koYoxExIB=ZjowwayPEJCog;=ueZuUbHeuYvBjlYXQv\OLi[]", String.Empty, String.Empty, s2)
				.ValidateNames = True
			End With
			If dlgSave.ShowDialog() = DialogResult.OK AndAlso Not SaveRemoteServerList(dlgSave.FileName) Then
			End If
		Catch ex
			If modMessenger.errMsgOn Then
				sPrivacyAlert = modRegOps.Decrypt("]irgnXo<J`Wy=cdg<OJ=CdUSGIUxcWd`j\DMEKPBxmRPJjAgXMw[yGUNEdautaHGFIYnH^akosQiorNi`]L];[", String.Empty, String.Empty, sErrorResponse)
				MessageBox.Show(sPrivacyAlert & ex.Message)
			End If
		End Try
	End Sub

#End Region

#Region " Close "

	''' <summary>
	''' Hands the Close item to SaveChangesAndCloseWindow. Any exception from it is shown only when
	''' errMsgOn is set and is otherwise swallowed.
	''' </summary>
	Private Sub mniFilClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniFilClose.Click
		Dim ex As Exception
		Dim sPrivacyAlert As String
		Dim sErrorResponse As String

		Try
			SaveChangesAndCloseWindow()
		Catch ex
			If modMessenger.errMsgOn Then
				sPrivacyAlert = modRegOps.Decrypt("O=bpX?]XIYFddvxL[`wO]qXB[]DSfFbH_HD`l@YEVTPtIc[>];_]R_gNatSuwN]yRg@C\MFpoXIW;;_[A<f[]", String.Empty, String.Empty, sErrorResponse)
				MessageBox.Show(sPrivacyAlert & ex.Message)
			End If
		End Try
	End Sub

#End Region

End Class
