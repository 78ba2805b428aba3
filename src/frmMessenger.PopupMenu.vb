Imports System.io
Imports System.threading
Imports Microsoft.Win32
Imports System.Net.Sockets

Partial Friend Class frmMessenger

        Inherits System.Windows.Forms.Form


''' <summary>
''' Called with a code for the area the menu opens over. Areas share menu items: 1200, 1300, 1400
''' and 1700 use the mniMain items, and 1500 and 1600 use the mniList items. Each case must
''' therefore set every shared item it depends on, because whatever an earlier call left behind
''' stays in place. Any exception is caught and dropped, so items already set before the failure
''' keep their new state.
''' </summary>
Private Sub PopupMenu(ByVal iPopupID As Integer)

        '****************************************************************************************************
        '* The following sub is called each time a sub target area's context menu is requested by the user. *
        '* It can be called when the context menu is manifested via either the main main menu or right      *
        '* mouse button click. The i'Popup' parameter is unique to every sub target which passes to the sub *
        '* on invocation.                                                                                   *
        '*                                                                                                  *
        '* Arguments:                                                                                       *
        '* 1 -- iPopupID         Integer          i'Popup' code identifying sub target area.                *
        '*                                                                                                  *
        '****************************************************************************************************

        Try

            ' Codes outside 1100 to 1700 match no case and leave every menu item unchanged.
            Select Case iPopupID


                Case 1100  'User input text box

                    'Enable or disable 'Undo' command as the rules dictate.  
                    If (msgInputUndoList.currentIndex > 0) Then

                        ' Undo needs currentIndex above 0 and Redo needs it below the last index.
                        ' With length 3 and currentIndex 2, Undo is enabled and Redo is not. With
                        ' currentIndex 0 of length 3 it is the reverse. With length 1 both are
                        ' disabled.
                        If Not (mniEditUndo.Enabled = True) Then mniEditUndo.Enabled = True

                    Else

                        If (mniEditUndo.Enabled = True) Then mniEditUndo.Enabled = False

                    End If

                    'Enable or disable 'Redo' command as the rules dictate.  
                    If (msgInputUndoList.currentIndex < (msgInputUndoList.length -1)) Then

                        ' Redo is enabled while entries remain past currentIndex. With length 0
                        ' the bound is -1, so Redo stays disabled for any index of 0 or more.
                        If Not (mniEditRedo.Enabled = True) Then mniEditRedo.Enabled = True

                    Else

                        If (mniEditRedo.Enabled = True) Then mniEditRedo.Enabled = False

                    End If

                    'Enable or disable 'Cut' command as the rules dictate.  
                    If Not (String.Equals(rtbMsgInput.Text.Trim, String.Empty)) Then

                        'Enable or disable 'Cut' command as the rules dictate.  
                        If (rtbMsgInput.SelectionLength > 0) Then

                            ' This branch runs only when the trimmed input is non-empty. For blank
                            ' or whitespace-only input, Cut, Copy and Delete are disabled in the
                            ' Else branch below.
                            If Not (mniEditCut.Enabled = True) Then mniEditCut.Enabled = True

                        Else

                            If (mniEditCut.Enabled = True) Then mniEditCut.Enabled = False

                        End If

                        'Enable or disable 'Copy' and 'Delete' functions in edit menu at all times since they operate irrespective
                        'of selection length.
                        If Not (mniEditCopy.Enabled = True) Then mniEditCopy.Enabled = True
                        If Not (mniEditDelete.Enabled = True) Then mniEditDelete.Enabled = True

                    Else

                        If (mniEditCut.Enabled = True) Then mniEditCut.Enabled = False
                        If (mniEditCopy.Enabled = True) Then mniEditCopy.Enabled = False
                        If (mniEditDelete.Enabled = True) Then mniEditDelete.Enabled = False

                    End If

                    'Enable or disable 'Paste' command as the rules dictate.  
                    If Not (String.Equals(gsCopyBuffer, String.Empty)) Then

                        ' Paste follows gsCopyBuffer, not the contents of the text box. The buffer
                        ' is compared without Trim, so a whitespace-only buffer still enables
                        ' Paste.
                        If Not (mniEditPaste.Enabled = True) Then mniEditPaste.Enabled = True

                    Else

                        If (mniEditPaste.Enabled = True) Then mniEditPaste.Enabled = False

                    End If

                    'Enable or disable 'Select All' as the rules dictate.  
                    If Not (String.Equals(rtbMsgInput.Text.Trim, String.Empty)) Then

                        ' The test uses trimmed text, so input holding only spaces or line breaks
                        ' counts as empty and disables Select All.
                        If Not (mniEditSelectAll.Enabled = True) Then mniEditSelectAll.Enabled = True

                    Else

                        If (mniEditSelectAll.Enabled = True) Then mniEditSelectAll.Enabled = False

                    End If


                Case 1200   'Message disp text box

                    'When making the visibility of menuitems we have to ensure that we do not do it needlessly
                    'since an occurrence of such a change innvokes an OnPopup event which in turn performs the
                    'same validation. We also need to recall separator menu items merge with the menu items in
                    'their immediate vicinity.
                    If Not (String.Equals(rtbMsgDisp.Text.Trim, String.Empty)) Then

                        If Not (mniMainSelectAll.Visible = True) Then mniMainSelectAll.Visible = True
                        ' Separators 1, 2 and 3 are toggled along with the items around them, so
                        ' the view menu never shows a separator at an edge or two separators in a
                        ' row.
                        If Not (mniMainSeparator1.Visible = True) Then mniMainSeparator1.Visible = True
                        If Not (mniMainCopy.Visible = True) Then mniMainCopy.Visible = True
                        If Not (mniMainCopy.Enabled = True) Then mniMainCopy.Enabled = True
                        If Not (mniMainClear.Visible = True) Then mniMainClear.Visible = True
                        If Not (mniMainSeparator2.Visible = True) Then mniMainSeparator2.Visible = True
                        If Not (mniMainSaveAs.Visible = True) Then mniMainSaveAs.Visible = True
                        If Not (mniMainSeparator3.Visible = True) Then mniMainSeparator3.Visible = True
                    
                    Else

                        If (mniMainSelectAll.Visible = True) Then mniMainSelectAll.Visible = False
                        If (mniMainSeparator1.Visible = True) Then mniMainSeparator1.Visible = False
                        If (mniMainCopy.Visible = True) Then mniMainCopy.Visible = False
                        If (mniMainClear.Visible = True) Then mniMainClear.Visible = False
                        If (mniMainSeparator2.Visible = True) Then mniMainSeparator2.Visible = False
                        If (mniMainSaveAs.Visible = True) Then mniMainSaveAs.Visible = False
                        If (mniMainSeparator3.Visible = True) Then mniMainSeparator3.Visible = False

                    End If

                    ' The message limit item is shown even over an empty display, so the limit can
                    ' be set before any message arrives. The status limit item is hidden so only
                    ' one limit command appears.
                    If Not (mniMainSetMsgLimit.Visible = True) Then mniMainSetMsgLimit.Visible = True
                    ' The status limit item is hidden on every popup over the message view, even
                    ' if the last popup was over the status list.
                    If mniMainSetStatLimit.Visible = True Then mniMainSetStatLimit.Visible = False


                Case 1300 'Status status text box

                    'When making the visibility of menuitems we have to ensure that we do not do it needlessly 
                    'since an occurrence of such a change innvokes an OnPopup event which in turn performs the
                    'same validation. We also need to recall separator menu items merge with the menu items in
                    'their immediate vicinity.
                    If (lvwStatusDisp.Items.Count > 0) Then

                        ' The status view is a ListView, so emptiness is judged by row count
                        ' rather than by trimmed text as in case 1200.
                        If Not (mniMainSelectAll.Visible = True) Then mniMainSelectAll.Visible = True
                        If Not (mniMainSeparator1.Visible = True) Then mniMainSeparator1.Visible = True
                        If Not (mniMainCopy.Visible = True) Then mniMainCopy.Visible = True
                        If Not (mniMainCopy.Enabled = True) Then mniMainCopy.Enabled = True
                        If Not (mniMainClear.Visible = True) Then mniMainClear.Visible = True
                        If Not (mniMainSeparator2.Visible = True) Then mniMainSeparator2.Visible = True
                        If Not (mniMainSaveAs.Visible = True) Then mniMainSaveAs.Visible = True
                        If Not (mniMainSeparator3.Visible = True) Then mniMainSeparator3.Visible = True

                    Else

                        If (mniMainSelectAll.Visible = True) Then mniMainSelectAll.Visible = False
                        If (mniMainSeparator1.Visible = True) Then mniMainSeparator1.Visible = False
                        If (mniMainCopy.Visible = True) Then mniMainCopy.Visible = False
                        If (mniMainClear.Visible = True) Then mniMainClear.Visible = False
                        If (mniMainSeparator2.Visible = True) Then mniMainSeparator2.Visible = False
                        If (mniMainSaveAs.Visible = True) Then mniMainSaveAs.Visible = False
                        If (mniMainSeparator3.Visible = True) Then mniMainSeparator3.Visible = False

                    End If

                    If (mniMainSetMsgLimit.Visible = True) Then mniMainSetMsgLimit.Visible = False
                    ' This mirrors case 1200: the status limit item is shown and the message limit
                    ' item is hidden, whether or not the status list has rows.
                    If Not (mniMainSetStatLimit.Visible = True) Then mniMainSetStatLimit.Visible = True


                ' Cases 1200 and 1300 enable mniMainCopy when their view holds content, so the
                ' value set here, or in case 1700, does not carry over to them.
                Case 1400 'Server disp text box

                    'Enable or disable 'Copy' as the rules dictate.  

                    If Not (String.Equals(labServerInfo.Text.Trim, String.Empty)) Then

                        If Not (mniMainCopy.Enabled = True) Then mniMainCopy.Enabled = True

                    Else

                        If (mniMainCopy.Enabled = True) Then mniMainCopy.Enabled = False

                    End If

                    'When making the visibility of menuitems we have to ensure that we do not do it needlessly
                    'since an occurrence of such a change innvokes an OnPopup event which in turn performs the
                    'same validation. We also need to recall separator menu items merge with the menu items in
                    'their immediate vicinity.
                    If (mniMainSelectAll.Visible = True) Then mniMainSelectAll.Visible = False
                    If (mniMainSeparator1.Visible = True) Then mniMainSeparator1.Visible = False
                    ' Copy stays visible even when the label is blank; it is disabled above
                    ' instead, so the menu never opens with no visible items. Every separator is
                    ' hidden so none sits next to nothing.
                    If Not (mniMainCopy.Visible = True) Then mniMainCopy.Visible = True
                    If (mniMainClear.Visible = True) Then mniMainClear.Visible = False
                    If (mniMainSeparator2.Visible = True) Then mniMainSeparator2.Visible = False
                    If (mniMainSaveAs.Visible = True) Then mniMainSaveAs.Visible = False
                    If (mniMainSeparator3.Visible = True) Then mniMainSeparator3.Visible = False
                    ' Neither limit item applies to the server label, so both are hidden.
                    If (mniMainSetMsgLimit.Visible = True) Then mniMainSetMsgLimit.Visible = False
                    If (mniMainSetStatLimit.Visible = True) Then mniMainSetStatLimit.Visible = False


                Case 1500  'Chat list listview

                    'When making the visibility of menuitems we have to ensure that we do not do it needlessly
                    'since an occurrence of such a change innvokes an OnPopup event which in turn performs the
                    'same validation. We also need to recall separator menu items merge with the menu items in
                    'their immediate vicinity.
                    If (mniListSendMsg.Visible = True) Then mniListSendMsg.Visible = False
                    ' The message commands and Separator1 belong only to the online list, so they
                    ' are hidden for the chat list regardless of its contents.
                    If (mniListReadMsg.Visible = True) Then mniListReadMsg.Visible = False
                    If (mniListClearMsg.Visible = True) Then mniListClearMsg.Visible = False
                    If (mniListSeparator1.Visible = True) Then mniListSeparator1.Visible = False

                    ' Accept, Refuse, Copy, Save As and their separators are shown together only
                    ' when the chat list has rows.
                    If (lvwChatList.Items.Count > 0) Then

                        If Not (mniListAddToAccept.Visible = True) Then mniListAddToAccept.Visible = True
                        If Not (mniListAddToRefuse.Visible = True) Then mniListAddToRefuse.Visible = True
                        If Not (mniListSeparator2.Visible = True) Then mniListSeparator2.Visible = True
                        If Not (mniListCopy.Visible = True) Then mniListCopy.Visible = True
                        If Not (mniListSeparator3.Visible = True) Then mniListSeparator3.Visible = True
                        If Not (mniListSaveAs.Visible = True) Then mniListSaveAs.Visible = True

                        ' Whether activeChatList is Nothing decides if Clear is shown. This
                        ' applies whether or not the chat list has items, so Clear can be visible
                        ' over an empty list.
                        If activeChatList Is Nothing Then

                            'Because there's no selected word for the user to remove all we need to do is hide 'Clear' or 'Remove',
                            'as appropriate. The visibility state of 'Refresh' will remain unchanged at all times since it operates 
                            'in this instance irrespective of selection length. Enable the 'Remove' command in all references as per 
                            'the Enabled status in the equivalent 'Clear' command.

                            If (mniListSeparator4.Visible = True) Then mniListSeparator4.Visible = False
                            If (mniListClear.Visible = True) Then mniListClear.Visible = False

                        Else

                            'With a component of the list selected all three commands are at times available for selection with their
                            'individual status a function of their selection state.
                            If Not (mniListSeparator4.Visible = True) Then mniListSeparator4.Visible = True
                            If Not (mniListClear.Visible = True) Then mniListClear.Visible = True

                        End If


                    Else

                        'With no components to work with here every command except for 'Refresh' must be disabled. Any
                        'selection at the time of popup is irrelevant.

                        If (mniListAddToAccept.Visible = True) Then mniListAddToAccept.Visible = False
                        If (mniListAddToRefuse.Visible = True) Then mniListAddToRefuse.Visible = False
                        If (mniListSeparator2.Visible = True) Then mniListSeparator2.Visible = False
                        If (mniListCopy.Visible = True) Then mniListCopy.Visible = False
                        If (mniListSeparator3.Visible = True) Then mniListSeparator3.Visible = False
                        If (mniListSaveAs.Visible = True) Then mniListSaveAs.Visible = False

                        ' An empty list hides Separator4 whatever activeChatList holds.
                        If (mniListSeparator4.Visible = True) Then mniListSeparator4.Visible = False

                        If activeChatList Is Nothing Then

                            'Because there's no selected word for the user to remove all we need to do is hide 'Clear' or 'Remove',
                            'as appropriate. The visibility state of 'Refresh' will remain unchanged at all times since it operates 
                            'in this instance irrespective of selection length. Enable the 'Remove' command in all references as per 
                            'the Enabled status in the equivalent 'Clear' command.

                            If (mniListClear.Visible = True) Then mniListClear.Visible = False

                        Else

                            ' This is the empty-list path with activeChatList set. Clear is shown
                            ' here while Separator4 was already hidden above, so no separator
                            ' precedes it.
                            If Not (mniListClear.Visible = True) Then mniListClear.Visible = True

                        End If

                    End If

                    ' Remove, Separator5 and Refresh are hidden for the chat list in every state.
                    ' Only case 1600 shows them.
                    If (mniListRemove.Visible = True) Then mniListRemove.Visible = False

                    If (mniListSeparator5.Visible = True) Then mniListSeparator5.Visible = False
                    If (mniListRefresh.Visible = True) Then mniListRefresh.Visible = False


                Case 1600 'Message list listview

                    ' The online list menu is driven by lvwOnlineList row count alone. Selection
                    ' is not checked, so all commands appear once any row exists.
                    If (lvwOnlineList.Items.Count > 0) Then

                        If Not (mniListSendMsg.Visible = True) Then mniListSendMsg.Visible = True
                        If Not (mniListReadMsg.Visible = True) Then mniListReadMsg.Visible = True
                        If Not (mniListClearMsg.Visible = True) Then mniListClearMsg.Visible = True
                        If Not (mniListSeparator1.Visible = True) Then mniListSeparator1.Visible = True

                        If Not (mniListAddToAccept.Visible = True) Then mniListAddToAccept.Visible = True
                        If Not (mniListAddToRefuse.Visible = True) Then mniListAddToRefuse.Visible = True
                        If Not (mniListSeparator2.Visible = True) Then mniListSeparator2.Visible = True
                        If Not (mniListCopy.Visible = True) Then mniListCopy.Visible = True
                        If Not (mniListSeparator3.Visible = True) Then mniListSeparator3.Visible = True
                        If Not (mniListSaveAs.Visible = True) Then mniListSaveAs.Visible = True

                        If Not (mniListSeparator4.Visible = True) Then mniListSeparator4.Visible = True
                        ' Remove and its separator appear only with rows present, and are hidden
                        ' again in the empty branch below.
                        If Not (mniListRemove.Visible = True) Then mniListRemove.Visible = True

                        If Not (mniListSeparator5.Visible = True) Then mniListSeparator5.Visible = True

                    Else

                        'If userlist empty, disable all commands except 'Refresh'.

                        If (mniListSendMsg.Visible = True) Then mniListSendMsg.Visible = False
                        If (mniListReadMsg.Visible = True) Then mniListReadMsg.Visible = False
                        If (mniListClearMsg.Visible = True) Then mniListClearMsg.Visible = False
                        If (mniListSeparator1.Visible = True) Then mniListSeparator1.Visible = False

                        If (mniListAddToAccept.Visible = True) Then mniListAddToAccept.Visible = False
                        If (mniListAddToRefuse.Visible = True) Then mniListAddToRefuse.Visible = False
                        If (mniListSeparator2.Visible = True) Then mniListSeparator2.Visible = False
                        If (mniListCopy.Visible = True) Then mniListCopy.Visible = False
                        If (mniListSeparator3.Visible = True) Then mniListSeparator3.Visible = False
                        If (mniListSaveAs.Visible = True) Then mniListSaveAs.Visible = False

                        If (mniListSeparator4.Visible = True) Then mniListSeparator4.Visible = False
                        If (mniListRemove.Visible = True) Then mniListRemove.Visible = False

                        If (mniListSeparator5.Visible = True) Then mniListSeparator5.Visible = False

                    End If

                    ' Refresh is shown in both branches, so the online list menu always offers at
                    ' least one command. Clear is always hidden here because only the chat list
                    ' uses it.
                    If Not (mniListRefresh.Visible = True) Then mniListRefresh.Visible = True
                    If (mniListClear.Visible = True) Then mniListClear.Visible = False


                Case 1700 'Host ID display text box 

                    If Not (String.Equals(labHostID.Text.Trim, String.Empty)) Then

                        If Not (mniMainCopy.Enabled = True) Then mniMainCopy.Enabled = True

                    Else

                        ' A blank or whitespace-only host label disables Copy. The other mniMain
                        ' areas set their own Enabled state for Copy.
                        If (mniMainCopy.Enabled = True) Then mniMainCopy.Enabled = False

                    End If

                    If (mniMainSelectAll.Visible = True) Then mniMainSelectAll.Visible = False
                    If (mniMainSeparator1.Visible = True) Then mniMainSeparator1.Visible = False
                    ' This is the same layout as case 1400, driven by labHostID instead of
                    ' labServerInfo.
                    If Not (mniMainCopy.Visible = True) Then mniMainCopy.Visible = True
                    If (mniMainClear.Visible = True) Then mniMainClear.Visible = False
                    If (mniMainSeparator2.Visible = True) Then mniMainSeparator2.Visible = False
                    If (mniMainSaveAs.Visible = True) Then mniMainSaveAs.Visible = False
                    If (mniMainSeparator3.Visible = True) Then mniMainSeparator3.Visible = False
                    If (mniMainSetMsgLimit.Visible = True) Then mniMainSetMsgLimit.Visible = False
                    ' Neither limit item applies to the host label, so both are hidden.
                    If (mniMainSetStatLimit.Visible = True) Then mniMainSetStatLimit.Visible = False


            End Select

        Catch e As Exception


        End Try


    End Sub

End Class
