' Declares the fields of a Windows Forms window: image lists, a sender list view, two rich text
' boxes with word-wrap check boxes, buttons, panels, group boxes, three context menus with their
' items, and a timer. The constructor builds the base form before InitializeComponent runs, and
' Dispose releases the component container.
Imports System.Xml.XPath

Partial Friend Class frmMessageDisplay
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Boolean fields start as False, and nothing in this class sets it.
    ''' </summary>
    Dim clearAfterSend As Boolean
#Region " Windows Form Designer generated code "
    
    Public Sub New()
        ' The base Form is constructed before InitializeComponent, so the child controls are added
        ' to a fully initialised form.
        MyBase.New()
        
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        
        'Add any initialization after the InitializeComponent call
        
    End Sub
    
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is released only on an explicit Dispose, when disposing is True,
        ' and not from the finalizer.
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own resources are released even when
        ' components is Nothing.
        MyBase.Dispose(disposing)
    End Sub
    
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    
    ''' <summary>
    ''' These image lists are created at declaration, so they exist before InitializeComponent runs.
    ''' imgLED is Friend and can be read elsewhere in the assembly, while the btn lists are Private.
    ''' </summary>
    Friend imgLED As New System.Windows.Forms.ImageList
    Private btn52x20 As New System.Windows.Forms.ImageList
    Private btn58x20 As New System.Windows.Forms.ImageList
    ''' <summary>
    ''' WithEvents lets methods attach to these controls with Handles clauses, and assigning a new
    ''' object moves those handlers to it.
    ''' </summary>
    Friend WithEvents labSim As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Private btn68x20 As New System.Windows.Forms.ImageList
    Friend WithEvents panListSelection As System.Windows.Forms.Panel
    Friend WithEvents panSelection As System.Windows.Forms.Panel
    Friend WithEvents gbxSenderList As System.Windows.Forms.GroupBox
    Friend WithEvents rtbMsgDisp As System.Windows.Forms.RichTextBox
    Friend WithEvents btnReply As System.Windows.Forms.Button
    Friend WithEvents gbxMsgDisp As System.Windows.Forms.GroupBox
    Friend WithEvents gbxReply As System.Windows.Forms.GroupBox
    Friend WithEvents cbxReplyWordWrap As System.Windows.Forms.CheckBox
    Friend WithEvents rtbReply As System.Windows.Forms.RichTextBox
    Friend WithEvents lvwSenderList As System.Windows.Forms.ListView
    Friend WithEvents mniEditSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents cbxMsgDispWordWrap As System.Windows.Forms.CheckBox
    Friend WithEvents panMsgDisp As System.Windows.Forms.Panel
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents mniEditUndo As System.Windows.Forms.MenuItem
    Friend WithEvents mniEditRedo As System.Windows.Forms.MenuItem
    Friend WithEvents mniEditSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniEditSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mniEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents mniMainSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mniMainSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mniMainSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents mniMainSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniEditCopy As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Each ContextMenu collects the MenuItem fields declared around it and appears on right-click
    ''' of the control it is assigned to.
    ''' </summary>
    Friend WithEvents mnuEditPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents mniListSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mniListSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mniListCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mniEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mniListSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniListAddToRefuse As System.Windows.Forms.MenuItem
    Friend WithEvents mniListAddToAccept As System.Windows.Forms.MenuItem
    Friend WithEvents mnuListPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents mniEditDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mniMainCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mniMainPopup As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' The timer raises Tick on the UI thread only while it is enabled.
    ''' </summary>
    Friend WithEvents tmrMain As System.Windows.Forms.Timer
#End Region
End Class
