' Holds window and panel layout values as module-level state: integer positions, sizes and
' indexes, plus Boolean flags, each exposed as a Friend property over its own private field.
' Because a Module's members exist once per process and Friend makes them visible across the
' assembly, a value written by one form is what every later reader sees. No property computes,
' converts or checks anything: a getter returns the last value set, and a value never set reads as
' 0 or False. Values are grouped by name prefix (svr, cli, acc, ref, con, about, reg, selSvr,
' msgDisp), and the order in which they are filled and read is left entirely to callers.
Imports VB = Microsoft.VisualBasic
Friend Module modPosVars

    ''' <summary>
    ''' leftPos and topPos are one free-standing pair. Nothing links them to the per-window Left/Top
    ''' fields further down, so writing leftPos leaves svrLeft, cliLeft, accListLeft and the rest
    ''' unchanged.
    ''' </summary>
    Friend Property leftPos() As Integer
        Get
            ' Returns its result by assigning to the property name, the older VB idiom. When End
            ' Get is reached, whatever was last assigned to the name is what the caller receives.
            leftPos = mLeftPos
        End Get
        Set(ByVal Value As Integer)
            ' Stored exactly as given. A call such as leftPos = -5 keeps -5, and the next read
            ' returns -5, because no range check or clamping runs in any setter here.
            mLeftPos = Value
        End Set
    End Property
    ''' <summary>
    ''' Declaring the field after its property has no effect, since VB resolves module members
    ''' regardless of order. As an Integer the field starts at 0 before any setter runs.
    ''' </summary>
    Private mLeftPos As Integer

    ''' <summary>
    ''' A read before any write returns 0, which cannot be told apart from a position that was
    ''' deliberately set to 0. Callers that need to know whether a value was ever stored must track
    ''' that themselves.
    ''' </summary>
    Friend Property topPos() As Integer
        Get
            topPos = mTopPos
        End Get
        Set(ByVal Value As Integer)
            mTopPos = Value
        End Set
    End Property
    Private mTopPos As Integer

    ''' <summary>
    ''' appPosX/appPosY and appX/appY are two separate pairs of fields. Setting one pair never
    ''' updates the other, so code that wants them to agree has to write all four.
    ''' </summary>
    Friend Property appPosX() As Integer
        Get
            appPosX = mAppPosX
        End Get
        Set(ByVal Value As Integer)
            mAppPosX = Value
        End Set
    End Property
    Private mAppPosX As Integer

    ''' <summary>
    ''' Independent of appPosX. Nothing here requires the two to be set together, so a caller can
    ''' change one coordinate and leave the other at its previous or default value.
    ''' </summary>
    Friend Property appPosY() As Integer
        Get
            appPosY = mAppPosY
        End Get
        Set(ByVal Value As Integer)
            mAppPosY = Value
        End Set
    End Property
    Private mAppPosY As Integer

    ''' <summary>
    ''' appX keeps no relation to appPosX in this module. For example, after appPosX = 10 and appX =
    ''' 200, each still reads back its own number, and nothing adds or compares them.
    ''' </summary>
    Friend Property appX() As Integer
        Get
            appX = mAppX
        End Get
        Set(ByVal Value As Integer)
            mAppX = Value
        End Set
    End Property
    Private mAppX As Integer

    ''' <summary>
    ''' Pairs by name with appX but is stored in a separate field. Reading it before any write gives
    ''' 0.
    ''' </summary>
    Friend Property appY() As Integer
        Get
            appY = mAppY
        End Get
        Set(ByVal Value As Integer)
            mAppY = Value
        End Set
    End Property
    Private mAppY As Integer

    'main Window
    Friend Property panMainX() As Integer
        Get
            ' The pan*X/pan*Y pairs below are plain integers that are never derived from the
            ' window sizes. panMainX, for instance, has no tie to svrPanMainWidth or
            ' cliPanMainWidth.
            panMainX = mPanMainX
        End Get
        Set(ByVal Value As Integer)
            mPanMainX = Value
        End Set
    End Property

    Private mPanMainX As Integer

    ''' <summary>
    ''' Set and read on its own; writing panMainX does not touch this value.
    ''' </summary>
    Friend Property panMainY() As Integer
        Get
            panMainY = mPanMainY
        End Get
        Set(ByVal Value As Integer)
            mPanMainY = Value
        End Set
    End Property
    Private mPanMainY As Integer

    'message window
    Friend Property panMsgX() As Integer
        Get
            ' Holds whatever integer was last written for the message panel's X. Values are not
            ' checked against the other panels, so overlapping or negative numbers are kept as
            ' they are.
            panMsgX = mPanMsgX
        End Get
        Set(ByVal Value As Integer)
            mPanMsgX = Value
        End Set
    End Property

    Private mPanMsgX As Integer

    Friend Property panMsgY() As Integer
        Get
            ' Separate from panMsgX, and 0 until a caller writes it.
            panMsgY = mPanMsgY
        End Get
        Set(ByVal Value As Integer)
            mPanMsgY = Value
        End Set
    End Property
    Private mPanMsgY As Integer

    'selection window
    Friend Property panSelX() As Integer
        Get
            ' Like the other pan*X values, kept without checks and shared by every form that reads
            ' it.
            panSelX = mPanSelX
        End Get
        Set(ByVal Value As Integer)
            mPanSelX = Value
        End Set
    End Property

    Private mPanSelX As Integer

    Friend Property panSelY() As Integer
        Get
            ' Its own field. Reading it never triggers a change elsewhere.
            panSelY = mPanSelY
        End Get
        Set(ByVal Value As Integer)
            mPanSelY = Value
        End Set
    End Property
    Private mPanSelY As Integer

    'status window
    Friend Property panStatusX() As Integer
        Get
            ' The status panel's X is another stand-alone integer and is not computed from the
            ' main or message panel values.
            panStatusX = mPanStatusX
        End Get
        Set(ByVal Value As Integer)
            mPanStatusX = Value
        End Set
    End Property

    Private mPanStatusX As Integer
    ''' <summary>
    ''' Declared directly after mPanStatusX without a blank line. That spacing has no meaning, and
    ''' the pair works like the others.
    ''' </summary>
    Friend Property panStatusY() As Integer
        Get
            panStatusY = mPanStatusY
        End Get
        Set(ByVal Value As Integer)
            mPanStatusY = Value
        End Set
    End Property

    Private mPanStatusY As Integer

    'List Window
    Friend Property panListX() As Integer
        Get
            ' Stored unchanged. No relation is enforced with svrListIndex or cliListIndex.
            panListX = mPanListX
        End Get
        Set(ByVal Value As Integer)
            mPanListX = Value
        End Set
    End Property

    Private mPanListX As Integer
    ''' <summary>
    ''' Independent of panListX, and 0 until first set.
    ''' </summary>
    Friend Property panListY() As Integer
        Get
            panListY = mPanListY
        End Get
        Set(ByVal Value As Integer)
            mPanListY = Value
        End Set
    End Property

    Private mPanListY As Integer
    'Chat group box
    Friend Property gbxChatListX() As Integer
        Get
            ' The gbx*X/Y pairs follow the same pass-through pattern. Writing a chat value leaves
            ' the online group's values untouched, and the reverse also holds.
            gbxChatListX = mGbxChatListX
        End Get
        Set(ByVal Value As Integer)
            mGbxChatListX = Value
        End Set
    End Property

    Private mGbxChatListX As Integer
    ''' <summary>
    ''' Default 0. It is read back exactly as written.
    ''' </summary>
    Friend Property gbxChatListY() As Integer
        Get
            gbxChatListY = mGbxChatListY
        End Get
        Set(ByVal Value As Integer)
            mGbxChatListY = Value
        End Set
    End Property

    Private mGbxChatListY As Integer
    'Online group Box
    Friend Property gbxOnlineListX() As Integer
        Get
            ' Separate field from gbxChatListX. The two group boxes can hold equal or overlapping
            ' coordinates, because nothing compares them.
            gbxOnlineListX = mGbxOnlineListX
        End Get
        Set(ByVal Value As Integer)
            mGbxOnlineListX = Value
        End Set
    End Property

    Private mGbxOnlineListX As Integer
    ''' <summary>
    ''' Plain storage with no validation.
    ''' </summary>
    Friend Property gbxOnlineListY() As Integer
        Get
            gbxOnlineListY = mGbxOnlineListY
        End Get
        Set(ByVal Value As Integer)
            mGbxOnlineListY = Value
        End Set
    End Property

    Private mGbxOnlineListY As Integer

    'server window, left top width height
    Friend Property svrMaxWin() As Boolean
        Get
            ' This flag lives apart from svrLeft, svrTop, svrWidth and svrHeight. Setting it to
            ' True leaves those four integers as they were, so the last bounds stay readable
            ' alongside the flag. As a Boolean field it starts False.
            svrMaxWin = mSvrMaxWin
        End Get
        Set(ByVal Value As Boolean)
            mSvrMaxWin = Value
        End Set
    End Property

    Private mSvrMaxWin As Boolean
    ''' <summary>
    ''' Any Integer is accepted, including negatives and values beyond any screen size.
    ''' </summary>
    Friend Property svrLeft() As Integer
        Get
            svrLeft = mSvrLeft
        End Get
        Set(ByVal Value As Integer)
            mSvrLeft = Value
        End Set
    End Property

    Private mSvrLeft As Integer

    ''' <summary>
    ''' Independent of svrLeft. Writing one never adjusts the other.
    ''' </summary>
    Friend Property svrTop() As Integer
        Get
            svrTop = mSvrTop
        End Get
        Set(ByVal Value As Integer)
            mSvrTop = Value
        End Set
    End Property

    Private mSvrTop As Integer

    ''' <summary>
    ''' No minimum is enforced, so 0 or a negative width is stored and returned as is. For example,
    ''' with svrLeft = 100 and svrWidth = 800, no right edge of 900 is computed here; callers must
    ''' add the two themselves.
    ''' </summary>
    Friend Property svrWidth() As Integer
        Get
            svrWidth = mSvrWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrWidth = Value
        End Set
    End Property

    Private mSvrWidth As Integer

    ''' <summary>
    ''' Like svrWidth, accepts any Integer and derives nothing from the other bounds.
    ''' </summary>
    Friend Property svrHeight() As Integer
        Get
            svrHeight = mSvrHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrHeight = Value
        End Set
    End Property

    Private mSvrHeight As Integer

    'panmain width height
    Friend Property svrPanMainWidth() As Integer
        Get
            ' Kept apart from the window width above. Nothing checks that a panel fits inside
            ' svrWidth, so a panel width larger than the window is stored without complaint.
            svrPanMainWidth = mSvrPanMainWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrPanMainWidth = Value
        End Set
    End Property

    Private mSvrPanMainWidth As Integer

    ''' <summary>
    ''' Reads 0 until set, and is not recomputed when svrHeight changes.
    ''' </summary>
    Friend Property svrPanMainHeight() As Integer
        Get
            svrPanMainHeight = mSvrPanMainHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrPanMainHeight = Value
        End Set
    End Property

    Private mSvrPanMainHeight As Integer

    'panmsg width height
    Friend Property svrPanMsgWidth() As Integer
        Get
            ' Stored independently of svrPanMainWidth. The sum of panel widths is never checked
            ' against the window.
            svrPanMsgWidth = mSvrPanMsgWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrPanMsgWidth = Value
        End Set
    End Property

    Private mSvrPanMsgWidth As Integer

    ''' <summary>
    ''' Plain integer with no link to svrPanMsgWidth.
    ''' </summary>
    Friend Property svrPanMsgHeight() As Integer
        Get
            svrPanMsgHeight = mSvrPanMsgHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrPanMsgHeight = Value
        End Set
    End Property

    Private mSvrPanMsgHeight As Integer

    ''' <summary>
    ''' A separate pair from svrPanMsgWidth/Height. Writing the panel size does not resize this
    ''' value, or the reverse.
    ''' </summary>
    Friend Property svrMsgDispWidth() As Integer
        Get
            svrMsgDispWidth = mSvrMsgDispWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrMsgDispWidth = Value
        End Set
    End Property

    Private mSvrMsgDispWidth As Integer

    ''' <summary>
    ''' Default 0. It is returned unchanged.
    ''' </summary>
    Friend Property svrMsgDispHeight() As Integer
        Get
            svrMsgDispHeight = mSvrMsgDispHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrMsgDispHeight = Value
        End Set
    End Property

    Private mSvrMsgDispHeight As Integer

    ''' <summary>
    ''' A Boolean pass-through that starts False, has no side effect when set, and is independent of
    ''' the display width and height.
    ''' </summary>
    Friend Property svrMsgDispWW() As Boolean
        Get
            svrMsgDispWW = mSvrMsgDispWW
        End Get
        Set(ByVal Value As Boolean)
            mSvrMsgDispWW = Value
        End Set
    End Property

    Private mSvrMsgDispWW As Boolean

    ''' <summary>
    ''' Another stand-alone width. Nothing keeps it in step with svrMsgDispWidth.
    ''' </summary>
    Friend Property svrMsgInputWidth() As Integer
        Get
            svrMsgInputWidth = mSvrMsgInputWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrMsgInputWidth = Value
        End Set
    End Property

    Private mSvrMsgInputWidth As Integer

    ''' <summary>
    ''' Holds any Integer and is read back exactly.
    ''' </summary>
    Friend Property svrMsgInputHeight() As Integer
        Get
            svrMsgInputHeight = mSvrMsgInputHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrMsgInputHeight = Value
        End Set
    End Property

    Private mSvrMsgInputHeight As Integer

    ''' <summary>
    ''' A separate flag from svrMsgDispWW. The two can hold different values, and setting one leaves
    ''' the other alone.
    ''' </summary>
    Friend Property svrMsgInputWW() As Boolean
        Get
            svrMsgInputWW = mSvrMsgInputWW
        End Get
        Set(ByVal Value As Boolean)
            mSvrMsgInputWW = Value
        End Set
    End Property

    Private mSvrMsgInputWW As Boolean

    'Selection panel width heights
    Friend Property svrPanSelWidth() As Integer
        Get
            ' Not linked to panSelX/panSelY. Position and size are stored in unrelated fields, so
            ' both must be written to describe the panel.
            svrPanSelWidth = mSvrPanSelWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrPanSelWidth = Value
        End Set
    End Property

    Private mSvrPanSelWidth As Integer

    ''' <summary>
    ''' Independent height, 0 until written.
    ''' </summary>
    Friend Property svrPanSelHeight() As Integer
        Get
            svrPanSelHeight = mSvrPanSelHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrPanSelHeight = Value
        End Set
    End Property

    Private mSvrPanSelHeight As Integer

    'status panel widths heights
    Friend Property svrPanStatWidth() As Integer
        Get
            ' The status panel's stored width, with no check against the window's width.
            svrPanStatWidth = mSvrPanStatWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrPanStatWidth = Value
        End Set
    End Property

    Private mSvrPanStatWidth As Integer

    ''' <summary>
    ''' Plain integer, accepted without limits.
    ''' </summary>
    Friend Property svrPanStatHeight() As Integer
        Get
            svrPanStatHeight = mSvrPanStatHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrPanStatHeight = Value
        End Set
    End Property

    Private mSvrPanStatHeight As Integer

    'panlist position widths heights
    Friend Property svrListIndex() As Integer
        Get
            ' An integer index with no bounds check. A negative or very large number is stored,
            ' and a read before any write returns 0.
            svrListIndex = mSvrListIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrListIndex = Value
        End Set
    End Property

    Private mSvrListIndex As Integer

    ''' <summary>
    ''' Width for the list panel, unrelated to svrListIndex above it.
    ''' </summary>
    Friend Property svrPanListWidth() As Integer
        Get
            svrPanListWidth = mSvrPanListWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrPanListWidth = Value
        End Set
    End Property

    Private mSvrPanListWidth As Integer

    ''' <summary>
    ''' Stored independently of svrPanListWidth.
    ''' </summary>
    Friend Property svrPanListHeight() As Integer
        Get
            svrPanListHeight = mSvrPanListHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrPanListHeight = Value
        End Set
    End Property

    Private mSvrPanListHeight As Integer

    ''' <summary>
    ''' svrChatWidth/Height and svrOnlineWidth/Height are separate pairs. Resizing one pair leaves
    ''' the other as it was.
    ''' </summary>
    Friend Property svrChatWidth() As Integer
        Get
            svrChatWidth = mSvrChatWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrChatWidth = Value
        End Set
    End Property

    Private mSvrChatWidth As Integer

    ''' <summary>
    ''' Default 0, returned exactly as last set.
    ''' </summary>
    Friend Property svrChatHeight() As Integer
        Get
            svrChatHeight = mSvrChatHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrChatHeight = Value
        End Set
    End Property

    Private mSvrChatHeight As Integer

    ''' <summary>
    ''' Holds the online area's width with no relation enforced to svrChatWidth.
    ''' </summary>
    Friend Property svrOnlineWidth() As Integer
        Get
            svrOnlineWidth = mSvrOnlineWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineWidth = Value
        End Set
    End Property

    Private mSvrOnlineWidth As Integer

    ''' <summary>
    ''' Plain storage; it has no side effects.
    ''' </summary>
    Friend Property svrOnlineHeight() As Integer
        Get
            svrOnlineHeight = mSvrOnlineHeight
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineHeight = Value
        End Set
    End Property

    Private mSvrOnlineHeight As Integer

    'stat msg time date index widths 
    Friend Property svrStatMsgIndex() As Integer
        Get
            ' The three index values (Msg, Time, Date) are separate fields, and nothing keeps them
            ' distinct. Before any writes all three read 0, so they are equal until callers assign
            ' them.
            svrStatMsgIndex = mSvrStatMsgIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrStatMsgIndex = Value
        End Set
    End Property

    Private mSvrStatMsgIndex As Integer

    ''' <summary>
    ''' Accepts any Integer. Duplicating svrStatMsgIndex is not rejected.
    ''' </summary>
    Friend Property svrStatTimeIndex() As Integer
        Get
            svrStatTimeIndex = mSvrStatTimeIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrStatTimeIndex = Value
        End Set
    End Property

    Private mSvrStatTimeIndex As Integer

    ''' <summary>
    ''' The third index of the group, stored with the same lack of checks.
    ''' </summary>
    Friend Property svrStatDateIndex() As Integer
        Get
            svrStatDateIndex = mSvrStatDateIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrStatDateIndex = Value
        End Set
    End Property

    Private mSvrStatDateIndex As Integer

    ''' <summary>
    ''' The widths pair with the indexes by name only. Writing svrStatMsgIndex does not move or
    ''' reset this width.
    ''' </summary>
    Friend Property svrStatMsgWidth() As Integer
        Get
            svrStatMsgWidth = mSvrStatMsgWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrStatMsgWidth = Value
        End Set
    End Property

    Private mSvrStatMsgWidth As Integer

    ''' <summary>
    ''' Stand-alone integer, 0 until set.
    ''' </summary>
    Friend Property svrStatTimeWidth() As Integer
        Get
            svrStatTimeWidth = mSvrStatTimeWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrStatTimeWidth = Value
        End Set
    End Property

    Private mSvrStatTimeWidth As Integer

    ''' <summary>
    ''' Independent of the other two widths. Their sum is not compared with svrPanStatWidth.
    ''' </summary>
    Friend Property svrStatDateWidth() As Integer
        Get
            svrStatDateWidth = mSvrStatDateWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrStatDateWidth = Value
        End Set
    End Property

    Private mSvrStatDateWidth As Integer

    'chat tab indexes
    Friend Property svrChatUsrNameIndex() As Integer
        Get
            ' Six index fields follow (user name, host, IP, and server name, host, IP). Each is
            ' written and read alone, so the set may contain gaps or repeats, such as two fields
            ' both holding 2.
            svrChatUsrNameIndex = mSvrChatUsrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrChatUsrNameIndex = Value
        End Set
    End Property

    Private mSvrChatUsrNameIndex As Integer

    ''' <summary>
    ''' Stored unchanged, with no relation checked against svrChatUsrNameIndex.
    ''' </summary>
    Friend Property svrChatUsrHostIndex() As Integer
        Get
            svrChatUsrHostIndex = mSvrChatUsrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrChatUsrHostIndex = Value
        End Set
    End Property

    Private mSvrChatUsrHostIndex As Integer

    ''' <summary>
    ''' Any Integer is kept, including values equal to another index in this group.
    ''' </summary>
    Friend Property svrChatUsrIPIndex() As Integer
        Get
            svrChatUsrIPIndex = mSvrChatUsrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrChatUsrIPIndex = Value
        End Set
    End Property

    Private mSvrChatUsrIPIndex As Integer

    ''' <summary>
    ''' The server-side indexes in this group are separate from the user-side ones above.
    ''' </summary>
    Friend Property svrChatSvrNameIndex() As Integer
        Get
            svrChatSvrNameIndex = mSvrChatSvrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrChatSvrNameIndex = Value
        End Set
    End Property

    Private mSvrChatSvrNameIndex As Integer

    ''' <summary>
    ''' Plain pass-through. Nothing keeps it unique.
    ''' </summary>
    Friend Property svrChatSvrHostIndex() As Integer
        Get
            svrChatSvrHostIndex = mSvrChatSvrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrChatSvrHostIndex = Value
        End Set
    End Property

    Private mSvrChatSvrHostIndex As Integer

    ''' <summary>
    ''' Last of the six chat indexes, and 0 until set.
    ''' </summary>
    Friend Property svrChatSvrIPIndex() As Integer
        Get
            svrChatSvrIPIndex = mSvrChatSvrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrChatSvrIPIndex = Value
        End Set
    End Property

    Private mSvrChatSvrIPIndex As Integer

    'chat tab widths
    Friend Property svrChatUsrNameWidth() As Integer
        Get
            ' Six widths mirror the six indexes by name. A width is kept even if its matching
            ' index is never written.
            svrChatUsrNameWidth = mSvrChatUsrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrChatUsrNameWidth = Value
        End Set
    End Property

    Private mSvrChatUsrNameWidth As Integer

    ''' <summary>
    ''' No minimum is enforced, so 0 or a negative value is returned as stored.
    ''' </summary>
    Friend Property svrChatUsrHostWidth() As Integer
        Get
            svrChatUsrHostWidth = mSvrChatUsrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrChatUsrHostWidth = Value
        End Set
    End Property

    Private mSvrChatUsrHostWidth As Integer

    ''' <summary>
    ''' Independent of the IP index above it.
    ''' </summary>
    Friend Property svrChatUsrIPWidth() As Integer
        Get
            svrChatUsrIPWidth = mSvrChatUsrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrChatUsrIPWidth = Value
        End Set
    End Property

    Private mSvrChatUsrIPWidth As Integer

    ''' <summary>
    ''' Separate field from svrChatUsrNameWidth.
    ''' </summary>
    Friend Property svrChatSvrNameWidth() As Integer
        Get
            svrChatSvrNameWidth = mSvrChatSvrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrChatSvrNameWidth = Value
        End Set
    End Property

    Private mSvrChatSvrNameWidth As Integer

    ''' <summary>
    ''' Stored as given and read back exactly.
    ''' </summary>
    Friend Property svrChatSvrHostWidth() As Integer
        Get
            svrChatSvrHostWidth = mSvrChatSvrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrChatSvrHostWidth = Value
        End Set
    End Property

    Private mSvrChatSvrHostWidth As Integer

    ''' <summary>
    ''' Last chat width. Totals across the six are never compared with svrChatWidth.
    ''' </summary>
    Friend Property svrChatSvrIPWidth() As Integer
        Get
            svrChatSvrIPWidth = mSvrChatSvrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrChatSvrIPWidth = Value
        End Set
    End Property

    Private mSvrChatSvrIPWidth As Integer

    'online tab indexes
    Friend Property svrOnlineFlagIndex() As Integer
        Get
            ' This group has seven indexes: a Flag index plus the same six suffixes as the chat
            ' group. The width group that follows has only six, with no Flag width.
            svrOnlineFlagIndex = mSvrOnlineFlagIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineFlagIndex = Value
        End Set
    End Property

    Private mSvrOnlineFlagIndex As Integer

    Friend Property svrOnlineUsrNameIndex() As Integer
        Get
            ' Accepts any Integer. It may equal svrOnlineFlagIndex, since nothing compares them.
            svrOnlineUsrNameIndex = mSvrOnlineUsrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineUsrNameIndex = Value
        End Set
    End Property

    Private mSvrOnlineUsrNameIndex As Integer

    Friend Property svrOnlineUsrHostIndex() As Integer
        Get
            ' Stored independently and 0 until set.
            svrOnlineUsrHostIndex = mSvrOnlineUsrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineUsrHostIndex = Value
        End Set
    End Property

    Private mSvrOnlineUsrHostIndex As Integer

    Friend Property svrOnlineUsrIPIndex() As Integer
        Get
            ' Plain integer, kept exactly.
            svrOnlineUsrIPIndex = mSvrOnlineUsrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineUsrIPIndex = Value
        End Set
    End Property

    Private mSvrOnlineUsrIPIndex As Integer

    Friend Property svrOnlineSvrNameIndex() As Integer
        Get
            ' Separate from the matching chat-group field svrChatSvrNameIndex, so the two groups
            ' can order their entries differently.
            svrOnlineSvrNameIndex = mSvrOnlineSvrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineSvrNameIndex = Value
        End Set
    End Property

    Private mSvrOnlineSvrNameIndex As Integer

    Friend Property svrOnlineSvrHostIndex() As Integer
        Get
            ' Pass-through with no bounds.
            svrOnlineSvrHostIndex = mSvrOnlineSvrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineSvrHostIndex = Value
        End Set
    End Property

    Private mSvrOnlineSvrHostIndex As Integer

    Friend Property svrOnlineSvrIPIndex() As Integer
        Get
            ' Last online index.
            svrOnlineSvrIPIndex = mSvrOnlineSvrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineSvrIPIndex = Value
        End Set
    End Property

    Private mSvrOnlineSvrIPIndex As Integer

    'online tab widths
    Friend Property svrOnlineUsrNameWidth() As Integer
        Get
            ' Six widths. There is no counterpart here for svrOnlineFlagIndex.
            svrOnlineUsrNameWidth = mSvrOnlineUsrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineUsrNameWidth = Value
        End Set
    End Property

    Private mSvrOnlineUsrNameWidth As Integer

    Friend Property svrOnlineUsrHostWidth() As Integer
        Get
            ' Stored without checks.
            svrOnlineUsrHostWidth = mSvrOnlineUsrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineUsrHostWidth = Value
        End Set
    End Property

    Private mSvrOnlineUsrHostWidth As Integer

    Friend Property svrOnlineUsrIPWidth() As Integer
        Get
            ' Independent of svrOnlineUsrIPIndex.
            svrOnlineUsrIPWidth = mSvrOnlineUsrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineUsrIPWidth = Value
        End Set
    End Property

    Private mSvrOnlineUsrIPWidth As Integer

    Friend Property svrOnlineSvrNameWidth() As Integer
        Get
            ' Kept separate from svrChatSvrNameWidth even though the suffix matches.
            svrOnlineSvrNameWidth = mSvrOnlineSvrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineSvrNameWidth = Value
        End Set
    End Property

    Private mSvrOnlineSvrNameWidth As Integer

    Friend Property svrOnlineSvrHostWidth() As Integer
        Get
            ' Plain storage; it starts at 0.
            svrOnlineSvrHostWidth = mSvrOnlineSvrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineSvrHostWidth = Value
        End Set
    End Property

    Private mSvrOnlineSvrHostWidth As Integer

    Friend Property svrOnlineSvrIPWidth() As Integer
        Get
            ' Last server-side width. It is read back exactly as written.
            svrOnlineSvrIPWidth = mSvrOnlineSvrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mSvrOnlineSvrIPWidth = Value
        End Set
    End Property

    Private mSvrOnlineSvrIPWidth As Integer

    ' client vars
    'client window, left top width height
    Friend Property cliMaxWin() As Boolean
        Get
            ' The cli group mirrors the svr group one field for one field under a different
            ' prefix. The fields are distinct, so writing svrChatWidth leaves cliChatWidth
            ' unchanged, and the reverse. This flag also starts False and is independent of
            ' cliLeft..cliHeight.
            cliMaxWin = mCliMaxWin
        End Get
        Set(ByVal Value As Boolean)
            mCliMaxWin = Value
        End Set
    End Property

    Private mCliMaxWin As Boolean
    ''' <summary>
    ''' Any Integer is accepted, with no screen or range check.
    ''' </summary>
    Friend Property cliLeft() As Integer
        Get
            cliLeft = mCliLeft
        End Get
        Set(ByVal Value As Integer)
            mCliLeft = Value
        End Set
    End Property

    Private mCliLeft As Integer

    ''' <summary>
    ''' Independent of cliLeft.
    ''' </summary>
    Friend Property cliTop() As Integer
        Get
            cliTop = mCliTop
        End Get
        Set(ByVal Value As Integer)
            mCliTop = Value
        End Set
    End Property

    Private mCliTop As Integer

    ''' <summary>
    ''' No minimum is enforced. For example, cliLeft = 50 with cliWidth = 600 is stored as two
    ''' numbers, and no right edge is derived.
    ''' </summary>
    Friend Property cliWidth() As Integer
        Get
            cliWidth = mCliWidth
        End Get
        Set(ByVal Value As Integer)
            mCliWidth = Value
        End Set
    End Property

    Private mCliWidth As Integer

    ''' <summary>
    ''' Accepts 0 or negatives unchanged.
    ''' </summary>
    Friend Property cliHeight() As Integer
        Get
            cliHeight = mCliHeight
        End Get
        Set(ByVal Value As Integer)
            mCliHeight = Value
        End Set
    End Property

    Private mCliHeight As Integer

    'panmain width height
    Friend Property cliPanMainWidth() As Integer
        Get
            ' Not checked against cliWidth, so a panel wider than the window is kept as is.
            cliPanMainWidth = mCliPanMainWidth
        End Get
        Set(ByVal Value As Integer)
            mCliPanMainWidth = Value
        End Set
    End Property

    Private mCliPanMainWidth As Integer

    Friend Property cliPanMainHeight() As Integer
        Get
            ' 0 until set, and not recalculated from cliHeight.
            cliPanMainHeight = mCliPanMainHeight
        End Get
        Set(ByVal Value As Integer)
            mCliPanMainHeight = Value
        End Set
    End Property

    Private mCliPanMainHeight As Integer

    'panmsg width height
    Friend Property cliPanMsgWidth() As Integer
        Get
            ' Independent of cliPanMainWidth.
            cliPanMsgWidth = mCliPanMsgWidth
        End Get
        Set(ByVal Value As Integer)
            mCliPanMsgWidth = Value
        End Set
    End Property

    Private mCliPanMsgWidth As Integer

    Friend Property cliPanMsgHeight() As Integer
        Get
            ' Plain integer pass-through.
            cliPanMsgHeight = mCliPanMsgHeight
        End Get
        Set(ByVal Value As Integer)
            mCliPanMsgHeight = Value
        End Set
    End Property

    Private mCliPanMsgHeight As Integer

    Friend Property cliMsgDispWidth() As Integer
        Get
            ' A separate pair from cliPanMsgWidth/Height. Neither pair updates the other.
            cliMsgDispWidth = mCliMsgDispWidth
        End Get
        Set(ByVal Value As Integer)
            mCliMsgDispWidth = Value
        End Set
    End Property

    Private mCliMsgDispWidth As Integer

    Friend Property cliMsgDispHeight() As Integer
        Get
            ' Returned exactly as stored.
            cliMsgDispHeight = mCliMsgDispHeight
        End Get
        Set(ByVal Value As Integer)
            mCliMsgDispHeight = Value
        End Set
    End Property

    Private mCliMsgDispHeight As Integer

    Friend Property cliMsgDispWW() As Boolean
        Get
            ' Boolean that starts False. Setting it changes nothing else.
            cliMsgDispWW = mCliMsgDispWW
        End Get
        Set(ByVal Value As Boolean)
            mCliMsgDispWW = Value
        End Set
    End Property

    Private mCliMsgDispWW As Boolean

    Friend Property cliMsgInputWidth() As Integer
        Get
            ' Stand-alone width with no tie to cliMsgDispWidth.
            cliMsgInputWidth = mCliMsgInputWidth
        End Get
        Set(ByVal Value As Integer)
            mCliMsgInputWidth = Value
        End Set
    End Property

    Private mCliMsgInputWidth As Integer

    Friend Property cliMsgInputHeight() As Integer
        Get
            ' Stored without limits.
            cliMsgInputHeight = mCliMsgInputHeight
        End Get
        Set(ByVal Value As Integer)
            mCliMsgInputHeight = Value
        End Set
    End Property

    Private mCliMsgInputHeight As Integer

    Friend Property cliMsgInputWW() As Boolean
        Get
            ' Separate from cliMsgDispWW, so the two may differ.
            cliMsgInputWW = mCliMsgInputWW
        End Get
        Set(ByVal Value As Boolean)
            mCliMsgInputWW = Value
        End Set
    End Property

    Private mCliMsgInputWW As Boolean

    'Selection panel width heights
    Friend Property cliPanSelWidth() As Integer
        Get
            ' Size only. Nothing here links it to panSelX/panSelY, which are shared with the
            ' server fields by name.
            cliPanSelWidth = mCliPanSelWidth
        End Get
        Set(ByVal Value As Integer)
            mCliPanSelWidth = Value
        End Set
    End Property

    Private mCliPanSelWidth As Integer

    Friend Property cliPanSelHeight() As Integer
        Get
            ' 0 until written.
            cliPanSelHeight = mCliPanSelHeight
        End Get
        Set(ByVal Value As Integer)
            mCliPanSelHeight = Value
        End Set
    End Property

    Private mCliPanSelHeight As Integer

    'status panel widths heights
    Friend Property cliPanStatWidth() As Integer
        Get
            ' Independent status panel width for the client group.
            cliPanStatWidth = mCliPanStatWidth
        End Get
        Set(ByVal Value As Integer)
            mCliPanStatWidth = Value
        End Set
    End Property

    Private mCliPanStatWidth As Integer

    Friend Property cliPanStatHeight() As Integer
        Get
            ' Stored unchanged.
            cliPanStatHeight = mCliPanStatHeight
        End Get
        Set(ByVal Value As Integer)
            mCliPanStatHeight = Value
        End Set
    End Property

    Private mCliPanStatHeight As Integer

    'panlist position widths heights
    Friend Property cliListIndex() As Integer
        Get
            ' An index with no bounds check, separate from svrListIndex.
            cliListIndex = mCliListIndex
        End Get
        Set(ByVal Value As Integer)
            mCliListIndex = Value
        End Set
    End Property

    Private mCliListIndex As Integer

    Friend Property cliPanListWidth() As Integer
        Get
            ' Unrelated to cliListIndex above it.
            cliPanListWidth = mCliPanListWidth
        End Get
        Set(ByVal Value As Integer)
            mCliPanListWidth = Value
        End Set
    End Property

    Private mCliPanListWidth As Integer

    Friend Property cliPanListHeight() As Integer
        Get
            ' Plain integer.
            cliPanListHeight = mCliPanListHeight
        End Get
        Set(ByVal Value As Integer)
            mCliPanListHeight = Value
        End Set
    End Property

    Private mCliPanListHeight As Integer

    Friend Property cliChatWidth() As Integer
        Get
            ' The chat and online size pairs are independent of each other.
            cliChatWidth = mCliChatWidth
        End Get
        Set(ByVal Value As Integer)
            mCliChatWidth = Value
        End Set
    End Property

    Private mCliChatWidth As Integer

    Friend Property cliChatHeight() As Integer
        Get
            ' Returned exactly.
            cliChatHeight = mCliChatHeight
        End Get
        Set(ByVal Value As Integer)
            mCliChatHeight = Value
        End Set
    End Property

    Private mCliChatHeight As Integer

    Friend Property cliOnlineWidth() As Integer
        Get
            ' Separate from cliChatWidth.
            cliOnlineWidth = mCliOnlineWidth
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineWidth = Value
        End Set
    End Property

    Private mCliOnlineWidth As Integer

    Friend Property cliOnlineHeight() As Integer
        Get
            ' 0 until set.
            cliOnlineHeight = mCliOnlineHeight
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineHeight = Value
        End Set
    End Property

    Private mCliOnlineHeight As Integer

    'stat msg time date index widths 
    Friend Property cliStatMsgIndex() As Integer
        Get
            ' Three separate indexes. Nothing prevents duplicates, and all three read 0 before
            ' assignment.
            cliStatMsgIndex = mCliStatMsgIndex
        End Get
        Set(ByVal Value As Integer)
            mCliStatMsgIndex = Value
        End Set
    End Property

    Private mCliStatMsgIndex As Integer

    Friend Property cliStatTimeIndex() As Integer
        Get
            ' Accepts any Integer.
            cliStatTimeIndex = mCliStatTimeIndex
        End Get
        Set(ByVal Value As Integer)
            mCliStatTimeIndex = Value
        End Set
    End Property

    Private mCliStatTimeIndex As Integer

    Friend Property cliStatDateIndex() As Integer
        Get
            ' Third status index, stored alone.
            cliStatDateIndex = mCliStatDateIndex
        End Get
        Set(ByVal Value As Integer)
            mCliStatDateIndex = Value
        End Set
    End Property

    Private mCliStatDateIndex As Integer

    Friend Property cliStatMsgWidth() As Integer
        Get
            ' Matches an index by name only; writing the index does not touch this width.
            cliStatMsgWidth = mCliStatMsgWidth
        End Get
        Set(ByVal Value As Integer)
            mCliStatMsgWidth = Value
        End Set
    End Property

    Private mCliStatMsgWidth As Integer

    Friend Property cliStatTimeWidth() As Integer
        Get
            ' Stand-alone, with no checks.
            cliStatTimeWidth = mCliStatTimeWidth
        End Get
        Set(ByVal Value As Integer)
            mCliStatTimeWidth = Value
        End Set
    End Property

    Private mCliStatTimeWidth As Integer

    Friend Property cliStatDateWidth() As Integer
        Get
            ' The sum of the three widths is never compared with cliPanStatWidth.
            cliStatDateWidth = mCliStatDateWidth
        End Get
        Set(ByVal Value As Integer)
            mCliStatDateWidth = Value
        End Set
    End Property

    Private mCliStatDateWidth As Integer

    'chat tab indexes
    Friend Property cliChatUsrNameIndex() As Integer
        Get
            ' Six chat indexes, each kept on its own. Repeats and gaps are accepted.
            cliChatUsrNameIndex = mCliChatUsrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mCliChatUsrNameIndex = Value
        End Set
    End Property

    Private mCliChatUsrNameIndex As Integer

    Friend Property cliChatUsrHostIndex() As Integer
        Get
            ' Not compared with cliChatUsrNameIndex.
            cliChatUsrHostIndex = mCliChatUsrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mCliChatUsrHostIndex = Value
        End Set
    End Property

    Private mCliChatUsrHostIndex As Integer

    Friend Property cliChatUsrIPIndex() As Integer
        Get
            ' Stored exactly as given.
            cliChatUsrIPIndex = mCliChatUsrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mCliChatUsrIPIndex = Value
        End Set
    End Property

    Private mCliChatUsrIPIndex As Integer

    Friend Property cliChatSvrNameIndex() As Integer
        Get
            ' The server-side indexes start here and are separate from the user-side ones.
            cliChatSvrNameIndex = mCliChatSvrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mCliChatSvrNameIndex = Value
        End Set
    End Property

    Private mCliChatSvrNameIndex As Integer

    Friend Property cliChatSvrHostIndex() As Integer
        Get
            ' Plain pass-through.
            cliChatSvrHostIndex = mCliChatSvrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mCliChatSvrHostIndex = Value
        End Set
    End Property

    Private mCliChatSvrHostIndex As Integer

    Friend Property cliChatSvrIPIndex() As Integer
        Get
            ' Last chat index for the client group.
            cliChatSvrIPIndex = mCliChatSvrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mCliChatSvrIPIndex = Value
        End Set
    End Property

    Private mCliChatSvrIPIndex As Integer

    'chat tab widths
    Friend Property cliChatUsrNameWidth() As Integer
        Get
            ' Six widths paired by name with the indexes above.
            cliChatUsrNameWidth = mCliChatUsrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mCliChatUsrNameWidth = Value
        End Set
    End Property

    Private mCliChatUsrNameWidth As Integer

    Friend Property cliChatUsrHostWidth() As Integer
        Get
            ' No minimum is enforced.
            cliChatUsrHostWidth = mCliChatUsrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mCliChatUsrHostWidth = Value
        End Set
    End Property

    Private mCliChatUsrHostWidth As Integer

    Friend Property cliChatUsrIPWidth() As Integer
        Get
            ' Independent field.
            cliChatUsrIPWidth = mCliChatUsrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mCliChatUsrIPWidth = Value
        End Set
    End Property

    Private mCliChatUsrIPWidth As Integer

    Friend Property cliChatSvrNameWidth() As Integer
        Get
            ' Separate from svrChatSvrNameWidth despite the shared suffix.
            cliChatSvrNameWidth = mCliChatSvrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mCliChatSvrNameWidth = Value
        End Set
    End Property

    Private mCliChatSvrNameWidth As Integer

    Friend Property cliChatSvrHostWidth() As Integer
        Get
            ' 0 until set.
            cliChatSvrHostWidth = mCliChatSvrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mCliChatSvrHostWidth = Value
        End Set
    End Property

    Private mCliChatSvrHostWidth As Integer

    Friend Property cliChatSvrIPWidth() As Integer
        Get
            ' Last chat width. It is not compared with cliChatWidth.
            cliChatSvrIPWidth = mCliChatSvrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mCliChatSvrIPWidth = Value
        End Set
    End Property

    Private mCliChatSvrIPWidth As Integer

    'online tab indexes
    Friend Property cliOnlineFlagIndex() As Integer
        Get
            ' As in the server group, seven indexes including Flag, while the width group below
            ' has six.
            cliOnlineFlagIndex = mCliOnlineFlagIndex
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineFlagIndex = Value
        End Set
    End Property

    Private mCliOnlineFlagIndex As Integer

    Friend Property cliOnlineUsrNameIndex() As Integer
        Get
            ' May equal cliOnlineFlagIndex, because nothing compares them.
            cliOnlineUsrNameIndex = mCliOnlineUsrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineUsrNameIndex = Value
        End Set
    End Property

    Private mCliOnlineUsrNameIndex As Integer

    Friend Property cliOnlineUsrHostIndex() As Integer
        Get
            ' Stored independently.
            cliOnlineUsrHostIndex = mCliOnlineUsrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineUsrHostIndex = Value
        End Set
    End Property

    Private mCliOnlineUsrHostIndex As Integer

    Friend Property cliOnlineUsrIPIndex() As Integer
        Get
            ' Plain integer.
            cliOnlineUsrIPIndex = mCliOnlineUsrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineUsrIPIndex = Value
        End Set
    End Property

    Private mCliOnlineUsrIPIndex As Integer

    Friend Property cliOnlineSvrNameIndex() As Integer
        Get
            ' Separate from the chat-group name index.
            cliOnlineSvrNameIndex = mCliOnlineSvrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineSvrNameIndex = Value
        End Set
    End Property

    Private mCliOnlineSvrNameIndex As Integer

    Friend Property cliOnlineSvrHostIndex() As Integer
        Get
            ' Pass-through with no bounds.
            cliOnlineSvrHostIndex = mCliOnlineSvrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineSvrHostIndex = Value
        End Set
    End Property

    Private mCliOnlineSvrHostIndex As Integer

    Friend Property cliOnlineSvrIPIndex() As Integer
        Get
            ' Last online index for the client group.
            cliOnlineSvrIPIndex = mCliOnlineSvrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineSvrIPIndex = Value
        End Set
    End Property

    Private mCliOnlineSvrIPIndex As Integer

    'online tab widths
    Friend Property cliOnlineUsrNameWidth() As Integer
        Get
            ' Six widths. No Flag width exists in this group.
            cliOnlineUsrNameWidth = mCliOnlineUsrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineUsrNameWidth = Value
        End Set
    End Property

    Private mCliOnlineUsrNameWidth As Integer

    Friend Property cliOnlineUsrHostWidth() As Integer
        Get
            ' Stored without checks.
            cliOnlineUsrHostWidth = mCliOnlineUsrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineUsrHostWidth = Value
        End Set
    End Property

    Private mCliOnlineUsrHostWidth As Integer

    Friend Property cliOnlineUsrIPWidth() As Integer
        Get
            ' Independent of the matching index.
            cliOnlineUsrIPWidth = mCliOnlineUsrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineUsrIPWidth = Value
        End Set
    End Property

    Private mCliOnlineUsrIPWidth As Integer

    Friend Property cliOnlineSvrNameWidth() As Integer
        Get
            ' Kept as written.
            cliOnlineSvrNameWidth = mCliOnlineSvrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineSvrNameWidth = Value
        End Set
    End Property

    Private mCliOnlineSvrNameWidth As Integer

    Friend Property cliOnlineSvrHostWidth() As Integer
        Get
            ' 0 until set.
            cliOnlineSvrHostWidth = mCliOnlineSvrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineSvrHostWidth = Value
        End Set
    End Property

    Private mCliOnlineSvrHostWidth As Integer

    Friend Property cliOnlineSvrIPWidth() As Integer
        Get
            ' Last width in the client group.
            cliOnlineSvrIPWidth = mCliOnlineSvrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mCliOnlineSvrIPWidth = Value
        End Set
    End Property

    Private mCliOnlineSvrIPWidth As Integer

    'accesslist window, left top width height
    Friend Property accListMaxWin() As Boolean
        Get
            ' The accList window group holds a flag and four bounds like the svr and cli groups,
            ' and this flag likewise starts False and leaves the bounds untouched.
            accListMaxWin = mAccListMaxWin
        End Get
        Set(ByVal Value As Boolean)
            mAccListMaxWin = Value
        End Set
    End Property

    Private mAccListMaxWin As Boolean
    Friend Property accListLeft() As Integer
        Get
            ' Any Integer is kept.
            accListLeft = mAccListLeft
        End Get
        Set(ByVal Value As Integer)
            mAccListLeft = Value
        End Set
    End Property

    Private mAccListLeft As Integer

    Friend Property accListTop() As Integer
        Get
            ' Independent of accListLeft.
            accListTop = mAccListTop
        End Get
        Set(ByVal Value As Integer)
            mAccListTop = Value
        End Set
    End Property

    Private mAccListTop As Integer

    Friend Property accListWidth() As Integer
        Get
            ' Distinct from accessListWidth further down. The two similarly named fields hold
            ' separate values, and writing one never changes the other.
            accListWidth = mAccListWidth
        End Get
        Set(ByVal Value As Integer)
            mAccListWidth = Value
        End Set
    End Property

    Private mAccListWidth As Integer

    Friend Property accListHeight() As Integer
        Get
            ' Stored unchanged with no minimum.
            accListHeight = mAccListHeight
        End Get
        Set(ByVal Value As Integer)
            mAccListHeight = Value
        End Set
    End Property

    Private mAccListHeight As Integer

    'accesslist tab indexes
    Friend Property accFrIPIndex() As Integer
        Get
            ' Four indexes (FrIP, ToIP, Host, Type) followed by four widths. Each is a separate
            ' field, so duplicate index numbers are accepted.
            accFrIPIndex = mAccFrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mAccFrIPIndex = Value
        End Set
    End Property

    Private mAccFrIPIndex As Integer

    Friend Property accToIPIndex() As Integer
        Get
            ' Not compared with accFrIPIndex.
            accToIPIndex = mAccToIPIndex
        End Get
        Set(ByVal Value As Integer)
            mAccToIPIndex = Value
        End Set
    End Property

    Private mAccToIPIndex As Integer

    Friend Property accHostIndex() As Integer
        Get
            ' Plain integer pass-through.
            accHostIndex = mAccHostIndex
        End Get
        Set(ByVal Value As Integer)
            mAccHostIndex = Value
        End Set
    End Property

    Private mAccHostIndex As Integer

    Friend Property accTypeIndex() As Integer
        Get
            ' Last of the four acc indexes.
            accTypeIndex = mAccTypeIndex
        End Get
        Set(ByVal Value As Integer)
            mAccTypeIndex = Value
        End Set
    End Property

    Private mAccTypeIndex As Integer

    'accesslist tab widths
    Friend Property accFrIPWidth() As Integer
        Get
            ' Paired with accFrIPIndex by name only.
            accFrIPWidth = mAccFrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mAccFrIPWidth = Value
        End Set
    End Property

    Private mAccFrIPWidth As Integer

    Friend Property accToIPWidth() As Integer
        Get
            ' Stored without checks.
            accToIPWidth = mAccToIPWidth
        End Get
        Set(ByVal Value As Integer)
            mAccToIPWidth = Value
        End Set
    End Property

    Private mAccToIPWidth As Integer

    Friend Property accHostWidth() As Integer
        Get
            ' Independent width.
            accHostWidth = mAccHostWidth
        End Get
        Set(ByVal Value As Integer)
            mAccHostWidth = Value
        End Set
    End Property

    Private mAccHostWidth As Integer

    Friend Property accTypeWidth() As Integer
        Get
            ' Last acc width, and 0 until set.
            accTypeWidth = mAccTypeWidth
        End Get
        Set(ByVal Value As Integer)
            mAccTypeWidth = Value
        End Set
    End Property

    Private mAccTypeWidth As Integer
    'refusedlist tab indexes
    Friend Property refFrIPIndex() As Integer
        Get
            ' The ref fields reuse the acc suffixes but are separate storage. For example, setting
            ' accHostIndex = 3 leaves refHostIndex at whatever it held.
            refFrIPIndex = mRefFrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mRefFrIPIndex = Value
        End Set
    End Property

    Private mRefFrIPIndex As Integer

    Friend Property refToIPIndex() As Integer
        Get
            ' Accepts any Integer.
            refToIPIndex = mRefToIPIndex
        End Get
        Set(ByVal Value As Integer)
            mRefToIPIndex = Value
        End Set
    End Property

    Private mRefToIPIndex As Integer

    Friend Property refHostIndex() As Integer
        Get
            ' Stored alone.
            refHostIndex = mRefHostIndex
        End Get
        Set(ByVal Value As Integer)
            mRefHostIndex = Value
        End Set
    End Property

    Private mRefHostIndex As Integer

    Friend Property refTypeIndex() As Integer
        Get
            ' Last ref index.
            refTypeIndex = mRefTypeIndex
        End Get
        Set(ByVal Value As Integer)
            mRefTypeIndex = Value
        End Set
    End Property

    Private mRefTypeIndex As Integer

    'refusedlist tab widths
    Friend Property refFrIPWidth() As Integer
        Get
            ' The ref widths mirror the acc widths by name only.
            refFrIPWidth = mRefFrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mRefFrIPWidth = Value
        End Set
    End Property

    Private mRefFrIPWidth As Integer

    Friend Property refToIPWidth() As Integer
        Get
            ' Plain pass-through.
            refToIPWidth = mRefToIPWidth
        End Get
        Set(ByVal Value As Integer)
            mRefToIPWidth = Value
        End Set
    End Property

    Private mRefToIPWidth As Integer

    Friend Property refHostWidth() As Integer
        Get
            ' Independent of accHostWidth.
            refHostWidth = mRefHostWidth
        End Get
        Set(ByVal Value As Integer)
            mRefHostWidth = Value
        End Set
    End Property

    Private mRefHostWidth As Integer

    Friend Property refTypeWidth() As Integer
        Get
            ' Last ref width.
            refTypeWidth = mRefTypeWidth
        End Get
        Set(ByVal Value As Integer)
            mRefTypeWidth = Value
        End Set
    End Property

    Private mRefTypeWidth As Integer

    'AccessList window
    Friend Property panAccListX() As Integer
        Get
            ' Position values for the access list panel, unrelated to accListLeft/accListTop,
            ' which are stored separately.
            panAccListX = mPanAccListX
        End Get
        Set(ByVal Value As Integer)
            mPanAccListX = Value
        End Set
    End Property

    Private mPanAccListX As Integer

    Friend Property panAccListY() As Integer
        Get
            ' 0 until written.
            panAccListY = mPanAccListY
        End Get
        Set(ByVal Value As Integer)
            mPanAccListY = Value
        End Set
    End Property

    Private mPanAccListY As Integer

    Friend Property accessListWidth() As Integer
        Get
            ' Not the same field as accListWidth. Code reading one will not see changes made to
            ' the other.
            accessListWidth = mAccessListWidth
        End Get
        Set(ByVal Value As Integer)
            mAccessListWidth = Value
        End Set
    End Property

    Private mAccessListWidth As Integer
    ' Connected list
    Friend Property conListMaxWin() As Boolean
        Get
            ' The con group holds a flag, four bounds, five indexes (Type, Name, Host, IP, RunAs)
            ' and five matching widths. The flag starts False and is independent of the bounds.
            conListMaxWin = mConListMaxWin
        End Get
        Set(ByVal Value As Boolean)
            mConListMaxWin = Value
        End Set
    End Property
    Private mConListMaxWin As Boolean

    Friend Property conListLeft() As Integer
        Get
            ' Any Integer is accepted.
            conListLeft = mConListLeft
        End Get
        Set(ByVal Value As Integer)
            mConListLeft = Value
        End Set
    End Property
    Private mConListLeft As Integer

    Friend Property conListTop() As Integer
        Get
            ' Independent of conListLeft.
            conListTop = mConListTop
        End Get
        Set(ByVal Value As Integer)
            mConListTop = Value
        End Set
    End Property
    Private mConListTop As Integer

    Friend Property conListWidth() As Integer
        Get
            ' No minimum width is enforced.
            conListWidth = mConListWidth
        End Get
        Set(ByVal Value As Integer)
            mConListWidth = Value
        End Set
    End Property
    Private mConListWidth As Integer

    Friend Property conListHeight() As Integer
        Get
            ' Stored unchanged.
            conListHeight = mConListHeight
        End Get
        Set(ByVal Value As Integer)
            mConListHeight = Value
        End Set
    End Property
    Private mConListHeight As Integer

    Friend Property conListTypeIndex() As Integer
        Get
            ' First of five indexes. Duplicates are not rejected.
            conListTypeIndex = mConListTypeIndex
        End Get
        Set(ByVal Value As Integer)
            mConListTypeIndex = Value
        End Set
    End Property
    Private mConListTypeIndex As Integer

    Friend Property conListNameIndex() As Integer
        Get
            ' Not compared with conListTypeIndex.
            conListNameIndex = mConListNameIndex
        End Get
        Set(ByVal Value As Integer)
            mConListNameIndex = Value
        End Set
    End Property
    Private mConListNameIndex As Integer

    Friend Property conListHostIndex() As Integer
        Get
            ' Plain integer.
            conListHostIndex = mConListHostIndex
        End Get
        Set(ByVal Value As Integer)
            mConListHostIndex = Value
        End Set
    End Property
    Private mConListHostIndex As Integer

    Friend Property conListIPIndex() As Integer
        Get
            ' Stored alone.
            conListIPIndex = mConListIPIndex
        End Get
        Set(ByVal Value As Integer)
            mConListIPIndex = Value
        End Set
    End Property
    Private mConListIPIndex As Integer

    Friend Property conListRunAsIndex() As Integer
        Get
            ' Last con index.
            conListRunAsIndex = mConListRunAsIndex
        End Get
        Set(ByVal Value As Integer)
            mConListRunAsIndex = Value
        End Set
    End Property
    Private mConListRunAsIndex As Integer

    Friend Property conListTypeWidth() As Integer
        Get
            ' Matches conListTypeIndex by name only.
            conListTypeWidth = mConListTypeWidth
        End Get
        Set(ByVal Value As Integer)
            mConListTypeWidth = Value
        End Set
    End Property
    Private mConListTypeWidth As Integer

    Friend Property conListNameWidth() As Integer
        Get
            ' Independent width.
            conListNameWidth = mConListNameWidth
        End Get
        Set(ByVal Value As Integer)
            mConListNameWidth = Value
        End Set
    End Property
    Private mConListNameWidth As Integer

    Friend Property conListHostWidth() As Integer
        Get
            ' Stored without checks.
            conListHostWidth = mConListHostWidth
        End Get
        Set(ByVal Value As Integer)
            mConListHostWidth = Value
        End Set
    End Property
    Private mConListHostWidth As Integer

    Friend Property conListIPWidth() As Integer
        Get
            ' 0 until set.
            conListIPWidth = mConListIPWidth
        End Get
        Set(ByVal Value As Integer)
            mConListIPWidth = Value
        End Set
    End Property
    Private mConListIPWidth As Integer

    Friend Property conListRunAsWidth() As Integer
        Get
            ' Last con width. The total across the five is never compared with conListWidth.
            conListRunAsWidth = mConListRunAsWidth
        End Get
        Set(ByVal Value As Integer)
            mConListRunAsWidth = Value
        End Set
    End Property
    Private mConListRunAsWidth As Integer

    Friend Property aboutLeft() As Integer
        Get
            ' The about group stores only Left and Top, with no size or flag fields.
            aboutLeft = mAboutLeft
        End Get
        Set(ByVal Value As Integer)
            mAboutLeft = Value
        End Set
    End Property
    Private mAboutLeft As Integer

    Friend Property aboutTop() As Integer
        Get
            ' Independent of aboutLeft.
            aboutTop = mAboutTop
        End Get
        Set(ByVal Value As Integer)
            mAboutTop = Value
        End Set
    End Property
    Private mAboutTop As Integer

    Friend Property regLeft() As Integer
        Get
            ' Like the about group, reg has just a position pair.
            regLeft = mRegLeft
        End Get
        Set(ByVal Value As Integer)
            mRegLeft = Value
        End Set
    End Property
    Private mRegLeft As Integer

    Friend Property regTop() As Integer
        Get
            ' Stored unchanged, 0 until written.
            regTop = mRegTop
        End Get
        Set(ByVal Value As Integer)
            mRegTop = Value
        End Set
    End Property
    Private mRegTop As Integer

    ' IP Sendmessage

    Friend Property selSvrMaxWin() As Boolean
        Get
            ' Begins the selSvr group: a flag, four bounds, one list width and an edit panel
            ' position. The flag starts False and leaves the bounds untouched.
            selSvrMaxWin = mSelSvrMaxWin
        End Get
        Set(ByVal Value As Boolean)
            mSelSvrMaxWin = Value
        End Set
    End Property
    Private mSelSvrMaxWin As Boolean


    Friend Property selSvrLeft() As Integer
        Get
            ' Any Integer is kept.
            selSvrLeft = mSelSvrLeft
        End Get
        Set(ByVal Value As Integer)
            mSelSvrLeft = Value
        End Set
    End Property
    Private mSelSvrLeft As Integer

    Friend Property selSvrTop() As Integer
        Get
            ' Independent of selSvrLeft.
            selSvrTop = mSelSvrTop
        End Get
        Set(ByVal Value As Integer)
            mSelSvrTop = Value
        End Set
    End Property
    Private mSelSvrTop As Integer

    Friend Property selSvrWidth() As Integer
        Get
            ' No minimum is enforced.
            selSvrWidth = mSelSvrWidth
        End Get
        Set(ByVal Value As Integer)
            mSelSvrWidth = Value
        End Set
    End Property
    Private mSelSvrWidth As Integer

    Friend Property selSvrHeight() As Integer
        Get
            ' Stored unchanged.
            selSvrHeight = mSelSvrHeight
        End Get
        Set(ByVal Value As Integer)
            mSelSvrHeight = Value
        End Set
    End Property
    Private mSelSvrHeight As Integer

    Friend Property selSvrListWidth() As Integer
        Get
            ' Not checked against selSvrWidth, so a list wider than the window is stored as is.
            selSvrListWidth = mSelSvrListWidth
        End Get
        Set(ByVal Value As Integer)
            mSelSvrListWidth = Value
        End Set
    End Property
    Private mSelSvrListWidth As Integer

    Friend Property panSvrListEditX() As Integer
        Get
            ' Position pair separate from the panList and panAccList pairs.
            panSvrListEditX = mPanSvrListEditX
        End Get
        Set(ByVal Value As Integer)
            mPanSvrListEditX = Value
        End Set
    End Property
    Private mPanSvrListEditX As Integer


    Friend Property panSvrListEditY() As Integer
        Get
            ' 0 until written.
            panSvrListEditY = mPanSvrListEditY
        End Get
        Set(ByVal Value As Integer)
            mPanSvrListEditY = Value
        End Set
    End Property
    Private mPanSvrListEditY As Integer

    ' Message Display position

    Friend Property msgDispMaxWin() As Boolean
        Get
            ' The msgDisp group holds a flag, four bounds, panel positions and sizes, two
            ' Booleans, six indexes and six widths. This flag starts False and does not alter the
            ' bounds.
            msgDispMaxWin = mMsgDispMaxWin
        End Get
        Set(ByVal Value As Boolean)
            mMsgDispMaxWin = Value
        End Set
    End Property
    Private mMsgDispMaxWin As Boolean

    Friend Property msgDispLeft() As Integer
        Get
            ' Any Integer is accepted.
            msgDispLeft = mMsgDispLeft
        End Get
        Set(ByVal Value As Integer)
            mMsgDispLeft = Value
        End Set
    End Property
    Private mMsgDispLeft As Integer

    Friend Property msgDispTop() As Integer
        Get
            ' Independent of msgDispLeft.
            msgDispTop = mMsgDispTop
        End Get
        Set(ByVal Value As Integer)
            mMsgDispTop = Value
        End Set
    End Property

    Private mMsgDispTop As Integer

    Friend Property msgDispWidth() As Integer
        Get
            ' Stored without a minimum.
            msgDispWidth = mMsgDispWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispWidth = Value
        End Set
    End Property
    Private mMsgDispWidth As Integer

    Friend Property msgDispHeight() As Integer
        Get
            ' Returned exactly as set.
            msgDispHeight = mMsgDispHeight
        End Get
        Set(ByVal Value As Integer)
            mMsgDispHeight = Value
        End Set
    End Property

    Private mMsgDispHeight As Integer


    Friend Property msgDispPanListX() As Integer
        Get
            ' Separate from panListX, even though it describes a list panel position by name.
            msgDispPanListX = mMsgDispPanListX
        End Get
        Set(ByVal Value As Integer)
            mMsgDispPanListX = Value
        End Set
    End Property
    Private mMsgDispPanListX As Integer


    Friend Property msgDispPanListY() As Integer
        Get
            ' Plain integer.
            msgDispPanListY = mMsgDispPanListY
        End Get
        Set(ByVal Value As Integer)
            mMsgDispPanListY = Value
        End Set
    End Property

    Private mMsgDispPanListY As Integer


    Friend Property msgDispPanListWidth() As Integer
        Get
            ' Not checked against msgDispWidth.
            msgDispPanListWidth = mMsgDispPanListWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispPanListWidth = Value
        End Set
    End Property
    Private mMsgDispPanListWidth As Integer

    Friend Property msgDispPanListHeight() As Integer
        Get
            ' 0 until set.
            msgDispPanListHeight = mMsgDispPanListHeight
        End Get
        Set(ByVal Value As Integer)
            mMsgDispPanListHeight = Value
        End Set
    End Property
    Private mMsgDispPanListHeight As Integer


    Friend Property msgDispPanSelWidth() As Integer
        Get
            ' Size for the selection panel, stored apart from msgDispPanSelX/Y further down.
            msgDispPanSelWidth = mMsgDispPanSelWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispPanSelWidth = Value
        End Set
    End Property
    Private mMsgDispPanSelWidth As Integer

    Friend Property msgDispPanSelHeight() As Integer
        Get
            ' Independent height.
            msgDispPanSelHeight = mMsgDispPanSelHeight
        End Get
        Set(ByVal Value As Integer)
            mMsgDispPanSelHeight = Value
        End Set
    End Property
    Private mMsgDispPanSelHeight As Integer

    Friend Property msgDispSenderWidth() As Integer
        Get
            ' Sender and Display size pairs are separate, and nothing checks that they fit
            ' together inside the window.
            msgDispSenderWidth = mMsgDispSenderWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispSenderWidth = Value
        End Set
    End Property
    Private mMsgDispSenderWidth As Integer

    Friend Property msgDispSenderHeight() As Integer
        Get
            ' Stored unchanged.
            msgDispSenderHeight = mMsgDispSenderHeight
        End Get
        Set(ByVal Value As Integer)
            mMsgDispSenderHeight = Value
        End Set
    End Property
    Private mMsgDispSenderHeight As Integer

    Friend Property msgDispDisplayWidth() As Integer
        Get
            ' Independent of msgDispSenderWidth.
            msgDispDisplayWidth = mMsgDispDisplayWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispDisplayWidth = Value
        End Set
    End Property
    Private mMsgDispDisplayWidth As Integer

    Friend Property msgDispDisplayHeight() As Integer
        Get
            ' Plain pass-through.
            msgDispDisplayHeight = mMsgDispDisplayHeight
        End Get
        Set(ByVal Value As Integer)
            mMsgDispDisplayHeight = Value
        End Set
    End Property
    Private mMsgDispDisplayHeight As Integer

    Friend Property msgDispSelMsgWW() As Boolean
        Get
            ' Two independent Booleans, both False until set. Writing one leaves the other as it
            ' was.
            msgDispSelMsgWW = mMsgDispSelMsgWW
        End Get
        Set(ByVal Value As Boolean)
            mMsgDispSelMsgWW = Value
        End Set
    End Property
    Private mMsgDispSelMsgWW As Boolean

    Friend Property msgDispReplyWW() As Boolean
        Get
            ' Separate from msgDispSelMsgWW.
            msgDispReplyWW = mMsgDispReplyWW
        End Get
        Set(ByVal Value As Boolean)
            mMsgDispReplyWW = Value
        End Set
    End Property
    Private mMsgDispReplyWW As Boolean

    Friend Property msgDispPanSelX() As Integer
        Get
            ' Position for the selection panel, unrelated to msgDispPanSelWidth/Height.
            msgDispPanSelX = mMsgDispPanSelX
        End Get
        Set(ByVal Value As Integer)
            mMsgDispPanSelX = Value
        End Set
    End Property
    Private mMsgDispPanSelX As Integer

    Friend Property msgDispPanSelY() As Integer
        Get
            ' 0 until written.
            msgDispPanSelY = mMsgDispPanSelY
        End Get
        Set(ByVal Value As Integer)
            mMsgDispPanSelY = Value
        End Set
    End Property
    Private mMsgDispPanSelY As Integer

    Friend Property msgDispUsrNameIndex() As Integer
        Get
            ' Six indexes without a Flag entry, unlike the online groups. Repeats are accepted.
            msgDispUsrNameIndex = mMsgDispUsrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mMsgDispUsrNameIndex = Value
        End Set
    End Property
    Private mMsgDispUsrNameIndex As Integer

    Friend Property msgDispUsrHostIndex() As Integer
        Get
            ' Not compared with the user name index.
            msgDispUsrHostIndex = mMsgDispUsrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mMsgDispUsrHostIndex = Value
        End Set
    End Property
    Private mMsgDispUsrHostIndex As Integer

    Friend Property msgDispUsrIPIndex() As Integer
        Get
            ' Stored alone.
            msgDispUsrIPIndex = mMsgDispUsrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mMsgDispUsrIPIndex = Value
        End Set
    End Property
    Private mMsgDispUsrIPIndex As Integer

    Friend Property msgDispSvrNameIndex() As Integer
        Get
            ' Server-side indexes begin here, separate from the svr and cli chat fields with the
            ' same suffixes.
            msgDispSvrNameIndex = mMsgDispSvrNameIndex
        End Get
        Set(ByVal Value As Integer)
            mMsgDispSvrNameIndex = Value
        End Set
    End Property
    Private mMsgDispSvrNameIndex As Integer

    Friend Property msgDispSvrHostIndex() As Integer
        Get
            ' Plain integer.
            msgDispSvrHostIndex = mMsgDispSvrHostIndex
        End Get
        Set(ByVal Value As Integer)
            mMsgDispSvrHostIndex = Value
        End Set
    End Property
    Private mMsgDispSvrHostIndex As Integer

    Friend Property msgDispSvrIPIndex() As Integer
        Get
            ' Last msgDisp index.
            msgDispSvrIPIndex = mMsgDispSvrIPIndex
        End Get
        Set(ByVal Value As Integer)
            mMsgDispSvrIPIndex = Value
        End Set
    End Property
    Private mMsgDispSvrIPIndex As Integer


    Friend Property msgDispUsrNameWidth() As Integer
        Get
            ' Six widths paired with the indexes by name only.
            msgDispUsrNameWidth = mMsgDispUsrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispUsrNameWidth = Value
        End Set
    End Property
    Private mMsgDispUsrNameWidth As Integer

    Friend Property msgDispUsrHostWidth() As Integer
        Get
            ' No minimum is enforced.
            msgDispUsrHostWidth = mMsgDispUsrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispUsrHostWidth = Value
        End Set
    End Property
    Private mMsgDispUsrHostWidth As Integer

    Friend Property msgDispUsrIPWidth() As Integer
        Get
            ' Independent of msgDispUsrIPIndex.
            msgDispUsrIPWidth = mMsgDispUsrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispUsrIPWidth = Value
        End Set
    End Property
    Private mMsgDispUsrIPWidth As Integer

    Friend Property msgDispSvrNameWidth() As Integer
        Get
            ' Stored unchanged.
            msgDispSvrNameWidth = mMsgDispSvrNameWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispSvrNameWidth = Value
        End Set
    End Property
    Private mMsgDispSvrNameWidth As Integer

    Friend Property msgDispSvrHostWidth() As Integer
        Get
            ' 0 until set.
            msgDispSvrHostWidth = mMsgDispSvrHostWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispSvrHostWidth = Value
        End Set
    End Property
    Private mMsgDispSvrHostWidth As Integer

    Friend Property msgDispSvrIPWidth() As Integer
        Get
            ' Last width in the module. Like every other value here, it is read back exactly as
            ' last written.
            msgDispSvrIPWidth = mMsgDispSvrIPWidth
        End Get
        Set(ByVal Value As Integer)
            mMsgDispSvrIPWidth = Value
        End Set
    End Property
    Private mMsgDispSvrIPWidth As Integer

End Module
