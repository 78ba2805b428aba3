Option Strict On
Option Explicit On

' Which control of frmMessenger a popup menu is for (giObjectID, set in frmMessenger.MouseAndKeys.vb).
Friend Enum elementID
    msgInputRichTextBox = 1100
    msgDispRichTextBox = 1200
    statusListView = 1300
    serverInfoStatusLabel = 1400
    chatListView = 1500
    onlineListView = 1600
    hostNameStatusLabel = 1700
End Enum

' How an access-list entry is matched: the entryOpt values 0 to 3 kept in the access lists.
Friend Enum EntryMode
    UseIPOnly = 0
    UseHostNameOnly = 1
    UseEitherIPOrHostName = 2
    UseBothIPAndhostName = 3
End Enum

' MsgWin button choices: both styles add up to 0, an OK button.
Friend Enum MsgWinStyle
    CenterFormCursor = 0
    BreakAfter20 = 0
End Enum

' MsgWin start positions (FormStartPosition values).
Friend Enum MsgWinIcons
    Exclamation = FormStartPosition.CenterScreen
End Enum
