''' <summary>
''' Decides whether a caller may connect by testing its IP address and host name first against an
''' accept list and then against a refuse list, both held in a Preferences object. It also keeps a
''' working copy of those lists for an editing dialog. AccessListEdit copies the active server or
''' client lists into the module-level accessPrefs and opens the dialog. AccessListUpdate later
''' merges entries queued in acceptOnlyList and lockOutList into that working copy and into the
''' dialog's two list views, then clears the queues. Each routine catches its own exceptions, and
''' the check treats any failure as a refusal.
''' </summary>
Friend Module modAccessList

    ''' <summary>
    ''' Returns True only when the caller passes the accept step and then survives the refuse step.
    ''' A Nothing prefs, a blank IP address or any exception gives False.
    ''' </summary>
    Friend Function AccessListCheckOK(ByVal prefs As Preferences, ByVal sHostName As String, ByVal sIPAddress As String) As Boolean

        Dim sDecOut As String = Nothing
        Try
            'if there are no preferences to reference, we have no choice but to refuse
            If prefs Is Nothing Then Return False

            Dim bCheckIP As Boolean
            Dim bCompareIPs As Boolean
            Dim bMatched As Boolean
            Dim entry As clsAccessList
            Dim i As Integer
            Dim sFrIP As String
            Dim sHost As String
            Dim sIP As String
            Dim sToIP As String

            ' Both inputs are trimmed copies. sHost keeps the caller's host name because the
            ' parameter sHostName is reused below to hold each entry's host name. A Nothing
            ' argument throws here, and the Catch turns that into False.
            sIP = sIPAddress.Trim
            sHost = sHostName.Trim
            'at the least an ip address is required for the check
            If sIP.Length = 0 Then Return False
            ' Within the accept loop, bMatched is only ever set to True. The loop does not stop at
            ' the first hit, so one matching entry anywhere in the list is enough to accept.
            bMatched = False
            'step 1: check the accept list (also the default list if refuse check is false)
            If prefs.accessPrefs.acceptListEnable Then
                'if the accept list check is enabled, compare ip/name against items on
                'list until either a match is found or the end of the list is reached
                If Not prefs.accessPrefs.acceptList Is Nothing Then
                    If Not bMatched Then
                        For i = 0 To prefs.accessPrefs.acceptList.Length - 1
                            'for convenience only
                            entry = prefs.accessPrefs.acceptList(i)
                            sFrIP = entry.frIP
                            sToIP = entry.toIP
                            sHostName = entry.hostName
                            ' This branch runs only while the accept list is enabled, so only the
                            ' refuse-list test here can return early. An all-wildcard entry
                            ' accepts outright when refuseList is Nothing; otherwise it falls
                            ' through to the normal matching below.
                            If String.Equals(sFrIP, "*.*.*.*") OrElse String.Equals(sFrIP, "###.###.###.###") Then
                                'if the frIP is wildcard or ip cleared, 
                                'and if accept check is disabled, simply return true
                                If Not prefs.accessPrefs.acceptListEnable Then Return True
                                'if the accept check is enabled but the refuse check
                                'is disabled, simply return true
                                If prefs.accessPrefs.refuseList Is Nothing Then Return True
                            End If
                            ' Entries with neither a start IP nor a host name are skipped. Length
                            ' is read directly, so an entry whose field is Nothing raises an
                            ' exception, which the Catch turns into a refusal.
                            If sFrIP.Length > 0 OrElse sHostName.Length > 0 Then
                                bCompareIPs = False
                                If sFrIP.Length > 0 AndAlso sToIP.Length > 0 AndAlso Not String.Equals(sFrIP, sToIP) Then
                                    bCompareIPs = True
                                End If
                                bCheckIP = False
                                ' Any "*" or "#" in the start IP marks a pattern, which takes
                                ' precedence over the range and exact tests. For example,
                                ' "192.168.1.*" goes to MatchWCardIP even if toIP is also filled.
                                If sFrIP.Length > 0 Then
                                    If sFrIP.IndexOf("*", 0) >= 0 OrElse sFrIP.IndexOf("#", 0) >= 0 Then bCheckIP = True
                                End If
                                ' entryOpt chooses the rule: 0 tests the IP only, 1 the host name
                                ' only, 2 matches on host name or IP, and 3 needs both host name
                                ' and IP. Options 1 to 3 do nothing for an entry with a blank host
                                ' name, and any other value never matches.
                                Select Case prefs.accessPrefs.acceptList(i).entryOpt
                                    Case 0
                                        If bCheckIP Then
                                            If MatchWCardIP(sIP, sFrIP) Then
                                                bMatched = True
                                            End If
                                        ElseIf bCompareIPs Then
                                            If CompareRangeIP(sIP, sFrIP, sToIP) Then bMatched = True
                                        Else
                                            If String.Equals(sIP, sFrIP) Then bMatched = True
                                        End If
                                    Case 1
                                        If sHostName.Length > 0 Then
                                            ' Host names compare through ToLower on both sides, so
                                            ' "Server1" from the caller matches an entry of
                                            ' "server1".
                                            If String.Equals(sHost.ToLower, sHostName.ToLower) Then bMatched = True
                                        End If
                                    Case 2
                                        If sHostName.Length > 0 Then
                                            If String.Equals(sHost.ToLower, sHostName.ToLower) Then
                                                bMatched = True
                                            ElseIf bCheckIP Then
                                                If MatchWCardIP(sIP, sFrIP) Then bMatched = True
                                            ElseIf bCompareIPs Then
                                                If CompareRangeIP(sIP, sFrIP, sToIP) Then
                                                    bMatched = True
                                                End If
                                            Else
                                                If String.Equals(sIP, sFrIP) Then bMatched = True
                                            End If
                                        End If
                                    ' Option 3 reaches the IP test only after the host name
                                    ' matched, so the right IP coming from a host with a different
                                    ' name is not accepted.
                                    Case 3
                                        If sHostName.Length > 0 Then
                                            If String.Equals(sHost.ToLower, sHostName.ToLower) Then
                                                If bCheckIP Then
                                                    If MatchWCardIP(sIP, sFrIP) Then bMatched = True
                                                ElseIf bCompareIPs Then
                                                    If CompareRangeIP(sIP, sFrIP, sToIP) Then bMatched = True
                                                Else
                                                    If String.Equals(sIP, sFrIP) Then bMatched = True
                                                End If
                                            End If
                                        End If
                                End Select
                            End If
                        Next i
                    End If
                Else
                    'when the list is empty the ip is refused
                    bMatched = False
                End If
            Else
                ' With the accept check disabled, every caller with a non-blank IP passes this
                ' step, and only the refuse list can reject it.
                bMatched = True
            End If
            If Not bMatched Then Return False

            'step 2: we have a match in the accept list.  next, check the refuse list (a lockout list)
            'matches on the refuse list can overule those on the accept list, even the default list
            If prefs.accessPrefs.refuseListEnable AndAlso Not prefs.accessPrefs.refuseList Is Nothing Then
                If bMatched Then
                    ' The refuse loop applies the same entryOpt, wildcard, range and exact rules
                    ' as the accept loop but clears bMatched on a hit. It keeps scanning
                    ' afterwards and nothing sets bMatched back to True, so one matching refuse
                    ' entry is enough to refuse.
                    For i = 0 To prefs.accessPrefs.refuseList.Length - 1
                        'for convenience only
                        entry = prefs.accessPrefs.refuseList(i)
                        sFrIP = entry.frIP
                        sToIP = entry.toIP
                        sHostName = entry.hostName
                        ' An all-wildcard refuse entry refuses every caller outright, whatever the
                        ' other entries hold.
                        If String.Equals(sFrIP, "*.*.*.*") OrElse String.Equals(sFrIP, "###.###.###.###") Then
                            'if the frIP is wildcard or ip cleared, simply return false
                            Return False
                        End If
                        If sFrIP.Length > 0 OrElse sHostName.Length > 0 Then
                            bCompareIPs = False
                            If sFrIP.Length > 0 AndAlso sToIP.Length > 0 AndAlso Not String.Equals(sFrIP, sToIP) Then
                                bCompareIPs = True
                            End If
                            bCheckIP = False
                            If sFrIP.Length > 0 Then
                                If sFrIP.IndexOf("*", 0) >= 0 OrElse sFrIP.IndexOf("#", 0) >= 0 Then bCheckIP = True
                            End If
                            Select Case prefs.accessPrefs.refuseList(i).entryOpt
                                Case 0
                                    If bCheckIP Then
                                        If MatchWCardIP(sIP, sFrIP) Then
                                            bMatched = False
                                        End If
                                    ElseIf bCompareIPs Then
                                        If CompareRangeIP(sIP, sFrIP, sToIP) Then bMatched = False
                                    Else
                                        If String.Equals(sIP, sFrIP) Then bMatched = False
                                    End If
                                Case 1
                                    If sHostName.Length > 0 Then
                                        If String.Equals(sHost.ToLower, sHostName.ToLower) Then bMatched = False
                                    End If
                                Case 2
                                    If sHostName.Length > 0 Then
                                        If String.Equals(sHost.ToLower, sHostName.ToLower) Then
                                            bMatched = False
                                        ElseIf bCheckIP Then
                                            If MatchWCardIP(sIP, sFrIP) Then bMatched = False
                                        ElseIf bCompareIPs Then
                                            If CompareRangeIP(sIP, sFrIP, sToIP) Then bMatched = False
                                        Else
                                            If String.Equals(sIP, sFrIP) Then bMatched = False
                                        End If
                                    End If
                                Case 3
                                    If sHostName.Length > 0 Then
                                        If String.Equals(sHost.ToLower, sHostName.ToLower) Then
                                            If bCheckIP Then
                                                If MatchWCardIP(sIP, sFrIP) Then bMatched = False
                                            ElseIf bCompareIPs Then
                                                If CompareRangeIP(sIP, sFrIP, sToIP) Then bMatched = False
                                            Else
                                                If String.Equals(sIP, sFrIP) Then bMatched = False
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    Next i
                End If
            End If
            ' True here means some accept entry matched, or the accept check was off, and no
            ' enabled refuse entry matched.
            Return bMatched

        Catch ex As Exception
            ' A failure is reported only when errMsgOn is set, with Decrypt's output placed before
            ' the exception text. The caller gets False either way.
            If errMsgOn Then
                MessageBox.Show(Decrypt("=XRMj@HLIwr@CEv_GZTvxoDl;;BmXdgCz[YWn]mAAGbyAtausJGYQaeATXa`um_\aNh=dYn]`[", String.Empty, String.Empty, sDecOut) & ex.Message)
            End If
            Return False
        End Try
    End Function

    '---------------------------------------------------------------------------------------------------------------

    Friend Sub AccessListEdit()

        ' Loads the active access lists into the working accessPrefs and opens the editing dialog.
        ' The module-level accessPrefs must already hold an object, since the flags and lists are
        ' assigned into it rather than replacing it.
        Dim sDecOut As String = Nothing
        Try
            Dim i As Integer
            Dim prefs As Preferences
            Dim prefsAccess As clsAccessPrefs
            Dim prefsCount As Integer

            prefs = Nothing
            ' serverMode picks serverPrefs, otherwise clientPrefs. A missing Preferences, or one
            ' without accessPrefs, leaves prefs as Nothing, and then nothing is copied and no
            ' dialog opens.
            If serverMode Then
                If Not serverPrefs Is Nothing Then
                    If Not serverPrefs.accessPrefs Is Nothing Then prefs = serverPrefs
                End If
            Else
                If Not clientPrefs Is Nothing Then
                    If Not clientPrefs.accessPrefs Is Nothing Then prefs = clientPrefs
                End If
            End If
            If Not prefs Is Nothing Then
                'sync preferences with working variables
                With prefs
                    ' prefsAccess only shortens the references; the copy below runs from it into
                    ' the module's accessPrefs.
                    prefsAccess = .accessPrefs
                    'for convenience only
                    accessPrefs.acceptListEnable = prefsAccess.acceptListEnable
                    accessPrefs.refuseListEnable = prefsAccess.refuseListEnable
                    'sync the work acceptList to the pref acceptList
                    If prefsAccess.acceptList Is Nothing Then
                        accessPrefs.acceptList = Nothing
                    Else
                        ' Each entry is rebuilt as a new clsAccessList, so changing fields in the
                        ' working list does not alter the entries of the chosen Preferences. A
                        ' zero-length array gives ReDim(-1), which is an empty working array
                        ' rather than Nothing, while a Nothing list stays Nothing.
                        prefsCount = prefsAccess.acceptList.Length
                        ReDim accessPrefs.acceptList(prefsCount - 1)
                        For i = 0 To prefsCount - 1
                            accessPrefs.acceptList(i) = New clsAccessList With {
                                .frIP = prefsAccess.acceptList(i).frIP,
                                .toIP = prefsAccess.acceptList(i).toIP,
                                .hostName = prefsAccess.acceptList(i).hostName,
                                .entryOpt = prefsAccess.acceptList(i).entryOpt
                            }
                        Next i
                    End If
                    'sync the work refuselist to the pref refuselist
                    If prefsAccess.refuseList Is Nothing Then
                        accessPrefs.refuseList = Nothing
                    Else
                        prefsCount = prefsAccess.refuseList.Length
                        ReDim accessPrefs.refuseList(prefsCount - 1)
                        For i = 0 To prefsCount - 1
                            accessPrefs.refuseList(i) = New clsAccessList With {
                                .frIP = prefsAccess.refuseList(i).frIP,
                                .toIP = prefsAccess.refuseList(i).toIP,
                                .hostName = prefsAccess.refuseList(i).hostName,
                                .entryOpt = prefsAccess.refuseList(i).entryOpt
                            }
                        Next i
                    End If
                End With
                'initialize the form object
                winAccList = New frmAccessList
                'show the form
                winAccList.Show()
                ' Each call stores a new frmAccessList in winAccList, replacing any earlier
                ' reference. Show returns at once, so the dialog stays open after this routine
                ' ends and only the local prefs reference is dropped here.
                prefs = Nothing
            End If

        Catch ex As Exception
            ' An exception before Show leaves the dialog unopened. It is reported only when
            ' errMsgOn is set.
            If errMsgOn Then
                MessageBox.Show(Decrypt(";[EDEUDQ?X`zXEL@Zq?Oj=A?a=jVSSiOlMvhQVT];ha;u_jiUxk[W^MuFEzDmHw^XZXHMen[]", String.Empty, String.Empty, sDecOut) & ex.Message)
            End If
        End Try
    End Sub

    '---------------------------------------------------------------------------------------------------------------

    Friend Sub AccessListUpdate()

        ' Merges queued entries into the working lists and shows each new one as a row in the
        ' dialog. It does nothing unless winAccList is set, since every added row goes into that
        ' form's list views.
        Dim sDecOut As String = Nothing
        Dim sErrDecOut As String = Nothing
        Try
            If winAccList Is Nothing Then Return

            Dim entry As clsAccessList
            Dim entryAdd As ListViewItem
            Dim findList As clsAccessList
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim bFound As Boolean
            Dim sAdd As String
            ' These four Decrypt results label entryOpt values 0 to 3 in the fourth column of each
            ' added row. Any other entryOpt gets an empty label.
            Dim sIP As String = Decrypt("kakEDBDHFBMzKdyD\AubOTZgt=fNIcI[]", String.Empty, String.Empty, sDecOut)
            Dim sHostName As String = Decrypt(">GWmURacyNzAvIZBz<r>DEvRe>[d?R<<KS\TpyD]v[", String.Empty, String.Empty, sDecOut)
            Dim sRange As String = Decrypt("C_\PWNZm>bydR[g?ND]XBSjdpHkioPO;=ZgKVExJuVTA^m@igOK[]", String.Empty, String.Empty, sDecOut)
            Dim sRanArb As String = Decrypt("K>OJBqijb]rkBr[yCYFBY;_Ax\f^ozlvIX=oJtHqbC_`aFf;l]j[", String.Empty, String.Empty, sDecOut)

            'locate additions in dialog boxes and add to prefs
            If Not acceptOnlyList Is Nothing Then
                ' Nothing slots in acceptOnlyList are skipped. After the loop the queue is set to
                ' Nothing, so each queued item is merged only once.
                For i = 0 To acceptOnlyList.Length - 1
                    'for convenience only
                    If Not acceptOnlyList(i) Is Nothing Then
                        'search for the item to add on the accept list
                        bFound = False
                        ' j becomes the current list length, which is also the index the new entry
                        ' will take. With no list yet, j is 0 and ReDim Preserve creates a
                        ' one-element array.
                        If accessPrefs.acceptList Is Nothing Then
                            j = 0
                        Else
                            j = accessPrefs.acceptList.Length
                            ' A queued item counts as a duplicate when entryOpt, frIP and toIP
                            ' match exactly and the host names match ignoring case. A duplicate is
                            ' neither stored nor shown again.
                            For k = 0 To j - 1
                                'for convenience only
                                entry = accessPrefs.acceptList(k)
                                'generic method
                                If acceptOnlyList(i).entryOpt = entry.entryOpt AndAlso
                                String.Equals(acceptOnlyList(i).frIP, entry.frIP) AndAlso
                                String.Equals(acceptOnlyList(i).toIP, entry.toIP) AndAlso
                                String.Equals(acceptOnlyList(i).hostName.ToLower, entry.hostName.ToLower) Then bFound = True : Exit For
                            Next k
                        End If
                        'could not find the item to add in the accept list so add it
                        If Not bFound Then
                            With accessPrefs
                                ' ReDim Preserve grows the array by one and keeps the existing
                                ' entries. For example, a list of 3 becomes 4 and the new entry
                                ' lands at index 3.
                                ReDim Preserve .acceptList(j)
                            End With
                            accessPrefs.acceptList(j) = New clsAccessList With {
                                .frIP = acceptOnlyList(i).frIP,
                                .toIP = acceptOnlyList(i).toIP,
                                .hostName = acceptOnlyList(i).hostName,
                                .entryOpt = acceptOnlyList(i).entryOpt
                            }
                            'for convenience only
                            findList = accessPrefs.acceptList(j)
                            ' A placeholder "..." in either IP field is stored and shown as an
                            ' empty string. This applies only to the stored copy, after the
                            ' duplicate search has compared the queued values as they were.
                            If String.Equals(findList.frIP, "...") Then findList.frIP = String.Empty
                            If String.Equals(findList.toIP, "...") Then findList.toIP = String.Empty
                            'prepare to add to dialog list
                            entryAdd = New ListViewItem(findList.frIP)
                            entryAdd.SubItems.Add(findList.toIP)
                            entryAdd.SubItems.Add(findList.hostName)
                            findList = Nothing
                            'display hostname/ip rule options appropriate to each list item
                            Select Case accessPrefs.acceptList(j).entryOpt
                                Case 0 : sAdd = sIP
                                Case 1 : sAdd = sHostName
                                Case 2 : sAdd = sRange
                                Case 3 : sAdd = sRanArb
                                Case Else : sAdd = String.Empty
                            End Select
                            entryAdd.SubItems.Add(sAdd)
                            With winAccList.lvwAcceptList
                                ' BeginUpdate and EndUpdate wrap the insertion so the list view
                                ' redraws once.
                                .BeginUpdate()
                                .Items.Add(entryAdd)
                                .EndUpdate()
                            End With
                            j += 1
                        End If
                    End If
                Next i
                'done
                acceptOnlyList = Nothing
                'select first item as default if nothing is selected
                If winAccList.lvwAcceptList.Items.Count > 0 Then
                    ' Row 0 is selected only when nothing is selected, which keeps any existing
                    ' choice. The Count test above guards against an empty list.
                    If winAccList.lvwAcceptList.SelectedItems.Count = 0 Then winAccList.lvwAcceptList.Items(0).Selected = True
                End If
            End If

            'locate additions in dialog boxes and add to prefs
            If Not lockOutList Is Nothing Then
                ' The refuse side repeats the same steps with lockOutList, refuseList and
                ' lvwRefuseList. These include skipping Nothing slots, the duplicate test, growing
                ' by one, converting "...", adding the option label and clearing the queue
                ' afterwards.
                For i = 0 To lockOutList.Length - 1
                    'for convenience only
                    If Not lockOutList(i) Is Nothing Then
                        'search for the item to add on the refuse list
                        bFound = False
                        If accessPrefs.refuseList Is Nothing Then
                            j = 0
                        Else
                            j = accessPrefs.refuseList.Length
                            For k = 0 To j - 1
                                'for convenience only
                                entry = accessPrefs.refuseList(k)
                                'generic compare
                                If lockOutList(i).entryOpt = entry.entryOpt AndAlso
                                String.Equals(lockOutList(i).frIP, entry.frIP) AndAlso
                                String.Equals(lockOutList(i).toIP, entry.toIP) AndAlso
                                String.Equals(lockOutList(i).hostName.ToLower, entry.hostName.ToLower) Then bFound = True : Exit For
                            Next k
                        End If
                        'could not find the item to add in the refuse list so add it
                        If Not bFound Then
                            With accessPrefs
                                ' As on the accept side, j is the old length, so the new refuse
                                ' entry lands one past the last existing one.
                                ReDim Preserve .refuseList(j)
                            End With
                            accessPrefs.refuseList(j) = New clsAccessList With {
                                .frIP = lockOutList(i).frIP,
                                .toIP = lockOutList(i).toIP,
                                .hostName = lockOutList(i).hostName,
                                .entryOpt = lockOutList(i).entryOpt
                            }
                            'for convenience only
                            findList = accessPrefs.refuseList(j)
                            If String.Equals(findList.frIP, "...") Then findList.frIP = String.Empty
                            If String.Equals(findList.toIP, "...") Then findList.toIP = String.Empty
                            'prepare to add to dialog list
                            entryAdd = New ListViewItem(findList.frIP)
                            entryAdd.SubItems.Add(findList.toIP)
                            entryAdd.SubItems.Add(findList.hostName)
                            findList = Nothing
                            'display hostname/ip rule options appropriate to each list item
                            Select Case accessPrefs.refuseList(j).entryOpt
                                Case 0 : sAdd = sIP
                                Case 1 : sAdd = sHostName
                                Case 2 : sAdd = sRange
                                Case 3 : sAdd = sRanArb
                                Case Else : sAdd = String.Empty
                            End Select
                            entryAdd.SubItems.Add(sAdd)
                            With winAccList.lvwRefuseList
                                .BeginUpdate()
                                .Items.Add(entryAdd)
                                .EndUpdate()
                            End With
                            j += 1
                        End If
                    End If
                Next i
                'we're done
                lockOutList = Nothing
                'select first item as default if nothing is selected
                If winAccList.lvwRefuseList.Items.Count > 0 Then
                    ' Same selection rule as the accept view: the first row is selected only if
                    ' the refuse view has rows and none is selected.
                    If winAccList.lvwRefuseList.SelectedItems.Count = 0 Then winAccList.lvwRefuseList.Items(0).Selected = True
                End If
            End If

        Catch ex As Exception
            ' If an exception stops a loop partway, entries already added stay in both the working
            ' list and the view. The queue is also not cleared, so on a later call the duplicate
            ' test skips items already stored.
            If errMsgOn Then MessageBox.Show(Decrypt("[]gsy_ammQzgqpB;@c<<^cUyh>=ealBJDaZeZArjt@NU?gR=fe_DqlZKPrnGRttKywC_d<PAW]N[", String.Empty, String.Empty, sErrDecOut) & ex.Message)
        End Try
    End Sub

    '---------------------------------------------------------------------------------------------------------------

    Friend Property accessListBusy As Boolean
    ''' <summary>
    ''' The Preferences that AccessListEdit reads when serverMode is False.
    ''' </summary>
    Friend Property clientPrefs As Preferences
    ''' <summary>
    ''' Working copy of the lists that the dialog edits. AccessListEdit fills it and
    ''' AccessListUpdate extends it, while AccessListCheckOK reads the lists of the Preferences
    ''' passed to it instead.
    ''' </summary>
    Friend Property accessPrefs As clsAccessPrefs
    ''' <summary>
    ''' Queue of accept entries waiting for AccessListUpdate. It may contain Nothing slots and is
    ''' reset to Nothing once merged.
    ''' </summary>
    Friend Property acceptOnlyList As clsAccessList()
    ''' <summary>
    ''' Queue of refuse entries, handled like acceptOnlyList but merged into refuseList and
    ''' lvwRefuseList.
    ''' </summary>
    Friend Property lockOutList As clsAccessList()

End Module
