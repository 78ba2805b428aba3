Option Strict Off
Option Explicit On

Partial Friend Class frmMessenger
	Inherits System.Windows.Forms.Form
	
#Region " Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		'Add any initialization after the InitializeComponent() call
		
	End Sub
	
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
	Friend WithEvents tmrStatusLED As System.Windows.Forms.Timer
	Friend WithEvents rtbMsgDisp As System.Windows.Forms.RichTextBox
	Friend WithEvents gbxMsgDisp As System.Windows.Forms.GroupBox
	Friend WithEvents cbxMsgDispWordWrap As System.Windows.Forms.CheckBox
	Friend WithEvents mniEditUndo As System.Windows.Forms.MenuItem
	Friend WithEvents mniEditRedo As System.Windows.Forms.MenuItem
	Friend WithEvents picStatusLED As System.Windows.Forms.PictureBox
	Friend WithEvents mniEditSeparator1 As System.Windows.Forms.MenuItem
	Friend WithEvents mniEditCut As System.Windows.Forms.MenuItem
	Friend WithEvents mniEditCopy As System.Windows.Forms.MenuItem
	Friend WithEvents mniEditPaste As System.Windows.Forms.MenuItem
	Friend WithEvents mniEditDelete As System.Windows.Forms.MenuItem
	Friend WithEvents tmrMain As System.Windows.Forms.Timer
	Friend WithEvents mniMainPopup As System.Windows.Forms.ContextMenu
	Friend WithEvents mniMainCopy As System.Windows.Forms.MenuItem
	Friend WithEvents mnuListPopup As System.Windows.Forms.ContextMenu
	Friend WithEvents mniListAddToAccept As System.Windows.Forms.MenuItem
	Friend WithEvents mniListAddToRefuse As System.Windows.Forms.MenuItem
	Friend WithEvents mniListSeparator1 As System.Windows.Forms.MenuItem
	Friend WithEvents mniListCopy As System.Windows.Forms.MenuItem
	Friend WithEvents mniListSeparator2 As System.Windows.Forms.MenuItem
	Friend WithEvents mniListSaveAs As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditPopup As System.Windows.Forms.ContextMenu
	Friend WithEvents mniMainSeparator1 As System.Windows.Forms.MenuItem
	Friend WithEvents mniMainSelectAll As System.Windows.Forms.MenuItem
	Friend WithEvents mniMainSeparator2 As System.Windows.Forms.MenuItem
	Friend WithEvents mniMainSaveAs As System.Windows.Forms.MenuItem
	Friend WithEvents mniEditSeparator2 As System.Windows.Forms.MenuItem
	Friend WithEvents mniEditSelectAll As System.Windows.Forms.MenuItem
	Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
	Friend WithEvents mniOptMsgEncrypt As System.Windows.Forms.MenuItem
	Friend WithEvents mniFile As System.Windows.Forms.MenuItem
	Friend WithEvents tipMain As System.Windows.Forms.ToolTip
	Friend WithEvents mniOptions As System.Windows.Forms.MenuItem
	Friend WithEvents mniTooChangeSvrPass As System.Windows.Forms.MenuItem
	Friend WithEvents mniTooSeparator3 As System.Windows.Forms.MenuItem
	Friend WithEvents mniTooConList As System.Windows.Forms.MenuItem
	Friend WithEvents mniTooSeparator2 As System.Windows.Forms.MenuItem
	Friend WithEvents mniTools As System.Windows.Forms.MenuItem
	Friend WithEvents mniTooAccessList As System.Windows.Forms.MenuItem
	Friend WithEvents mniHelp As System.Windows.Forms.MenuItem
	Friend WithEvents mniHlpContents As System.Windows.Forms.MenuItem
	Friend WithEvents mniHlpSeparator1 As System.Windows.Forms.MenuItem
	Friend WithEvents mniHlpAbout As System.Windows.Forms.MenuItem
	Friend WithEvents panMain As System.Windows.Forms.Panel
	Friend WithEvents tmrClock As System.Windows.Forms.Timer
	Friend WithEvents panMsg As System.Windows.Forms.Panel
	Friend WithEvents panSel As System.Windows.Forms.Panel
	Friend WithEvents gbxMsgInput As System.Windows.Forms.GroupBox
	Friend WithEvents labClock As System.Windows.Forms.Label
	Friend WithEvents cbxMsgInputWordWrap As System.Windows.Forms.CheckBox
	Friend WithEvents mniTooSeparator1 As System.Windows.Forms.MenuItem
	Friend WithEvents mniListClear As System.Windows.Forms.MenuItem
	Friend WithEvents labDate As System.Windows.Forms.Label
	Friend WithEvents btnSend As System.Windows.Forms.Button
	Friend WithEvents rtbMsgInput As System.Windows.Forms.RichTextBox
	Friend WithEvents panList As System.Windows.Forms.Panel
	Friend WithEvents mniTooChangeAppPass As System.Windows.Forms.MenuItem
	Friend WithEvents gbxChatList As System.Windows.Forms.GroupBox
	Friend WithEvents lvwChatList As System.Windows.Forms.ListView
	Friend WithEvents btnRemFrChat As System.Windows.Forms.Button
	Friend WithEvents btnChatSelectAll As System.Windows.Forms.Button
	Friend WithEvents gbxOnlineList As System.Windows.Forms.GroupBox
	Friend WithEvents lvwOnlineList As System.Windows.Forms.ListView
	Friend WithEvents btnAddToChat As System.Windows.Forms.Button
	Friend WithEvents btnOnlineSelectAll As System.Windows.Forms.Button
	Friend WithEvents panStatus As System.Windows.Forms.Panel
	Friend WithEvents mniMainSetStatLimit As System.Windows.Forms.MenuItem
	Friend WithEvents gbxStatus As System.Windows.Forms.GroupBox
	Friend WithEvents lvwStatusDisp As System.Windows.Forms.ListView
	Friend WithEvents btnConnect As System.Windows.Forms.Button
	Friend WithEvents btnDisconnect As System.Windows.Forms.Button
	Friend WithEvents gbxServerList As System.Windows.Forms.GroupBox
	Friend WithEvents panServerList As System.Windows.Forms.Panel
	Friend WithEvents labServerInfo As System.Windows.Forms.Label
	Friend WithEvents btnServerListSetup As System.Windows.Forms.Button
	Friend WithEvents ddlSelectServer As System.Windows.Forms.ComboBox
	Friend WithEvents labHostID As System.Windows.Forms.Label
	Friend WithEvents panButtons As System.Windows.Forms.Panel
	Friend WithEvents panPadLeft As System.Windows.Forms.Panel
	Friend WithEvents mniMainSetMsgLimit As System.Windows.Forms.MenuItem
	Friend WithEvents panPadRight As System.Windows.Forms.Panel
	Friend WithEvents staMain As System.Windows.Forms.StatusBar
	Friend WithEvents btnAccessList As System.Windows.Forms.Button
	Friend WithEvents mniHlpReg As System.Windows.Forms.MenuItem
	Friend WithEvents mniHlpSeparator2 As System.Windows.Forms.MenuItem
	Friend WithEvents cbxChatListOnly As System.Windows.Forms.CheckBox
	Friend WithEvents mniListRemove As System.Windows.Forms.MenuItem
	Friend WithEvents mniListRefresh As System.Windows.Forms.MenuItem
	Friend WithEvents mniListSendMsg As System.Windows.Forms.MenuItem
	Friend WithEvents mniListReadMsg As System.Windows.Forms.MenuItem
	Friend WithEvents mniListSeparator3 As System.Windows.Forms.MenuItem
	Friend WithEvents mniFilExit As System.Windows.Forms.MenuItem
	Friend WithEvents mniMainSeparator3 As System.Windows.Forms.MenuItem
	Friend WithEvents mniListClearMsg As System.Windows.Forms.MenuItem
	Friend WithEvents mniMainClear As System.Windows.Forms.MenuItem
	Friend WithEvents mniListSeparator4 As System.Windows.Forms.MenuItem
	Friend WithEvents mniListSeparator5 As System.Windows.Forms.MenuItem
#End Region
	
	Friend dlmMessageDisplay As dleMessageDisplay = New dleMessageDisplay(AddressOf MessageDisplay)
	Friend dlmStatusDisplay As dleTextDisplay = New dleTextDisplay(AddressOf StatusDisplay)
	Friend dlmOnlineListDisplay As dleOnlineListDisplay = New dleOnlineListDisplay(AddressOf OnlineListDisplay)
	Private mLocalEndPoint As System.Net.IPEndPoint
	Private mMsgLogName As String
	Private mFsMsgLog As System.IO.FileStream
	Private mSwMsgLog As System.IO.StreamWriter
	Private mStatLogName As String
	Private mFsStatLog As System.IO.FileStream
	Private mSwStatLog As System.IO.StreamWriter
	Private mListenerSocket As System.Net.Sockets.Socket
	Private mActiveConnector As Connector
	Private clearAfterSend As Boolean
	Private iTrialTimeCount As Integer
	Friend imgLED As System.Windows.Forms.ImageList = New System.Windows.Forms.ImageList
	Private btn52x20 As System.Windows.Forms.ImageList = New System.Windows.Forms.ImageList
	Private btn58x20 As System.Windows.Forms.ImageList = New System.Windows.Forms.ImageList
	Private btn68x20 As System.Windows.Forms.ImageList = New System.Windows.Forms.ImageList
	Private btn75x20 As System.Windows.Forms.ImageList = New System.Windows.Forms.ImageList
End Class
