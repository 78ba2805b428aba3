' Declares the fields and lifetime methods of a Windows Forms dialog. The constructor builds the
' controls. The Dispose override releases the designer's component container. WithEvents fields
' give each label, text box, button, panel and menu item a handle that event handlers can bind to.
' Two private fields hold an index and an array of ServerID beside the controls.
Option Strict On
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.CompilerServices

Partial Friend Class frmSelectServerList
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run before any other setup, because every WithEvents control field
    ''' stays Nothing until that call creates and assigns it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose call, where disposing is True, releases the component
        ' container. During finalization the managed objects it holds may already be collected, so
        ' only the base class cleanup runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both cases so the form's window handle and child controls are
        ' still released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class attach to control events with Handles clauses.
    ''' Assigning a new object to one of these fields moves those handlers to it.
    ''' </summary>
    Friend WithEvents labSim As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents panServerListSetup As System.Windows.Forms.Panel
    Friend WithEvents labConnectionError As System.Windows.Forms.Label
    Friend WithEvents labServerCount As System.Windows.Forms.Label
    Friend WithEvents panServerListEdit As System.Windows.Forms.Panel
    Friend WithEvents gbxServerList As System.Windows.Forms.GroupBox
    Friend WithEvents btnCheck As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents lbxServerList As System.Windows.Forms.ListBox
    Friend WithEvents gbxSelectedServer As System.Windows.Forms.GroupBox
    Friend WithEvents labLoginName As System.Windows.Forms.Label
    Friend WithEvents tbxLoginName As System.Windows.Forms.TextBox
    Friend WithEvents labServerPort As System.Windows.Forms.Label
    Friend WithEvents tbxServerPort As System.Windows.Forms.TextBox
    Friend WithEvents rtbInstruction As System.Windows.Forms.RichTextBox
    Friend WithEvents labServerIP As System.Windows.Forms.Label
    Friend WithEvents labLoginPass As System.Windows.Forms.Label
    Friend WithEvents labServerName As System.Windows.Forms.Label
    Friend WithEvents tbxIP4 As System.Windows.Forms.TextBox

#End Region

    Friend WithEvents labIPdot1 As System.Windows.Forms.Label
    Friend WithEvents labIPdot2 As System.Windows.Forms.Label
    Friend WithEvents tbxLoginPass As System.Windows.Forms.TextBox
    Friend WithEvents labIPdot3 As System.Windows.Forms.Label
    Friend WithEvents tbxServerName As System.Windows.Forms.TextBox
    Friend WithEvents labListCount As System.Windows.Forms.Label
    Friend WithEvents tbxIP1 As System.Windows.Forms.TextBox
    Friend WithEvents tbxIP2 As System.Windows.Forms.TextBox
    Friend WithEvents mniFilClose As System.Windows.Forms.MenuItem
    Friend WithEvents tbxIP3 As System.Windows.Forms.TextBox
    Friend WithEvents mnuSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mniFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' This field initializer runs after MyBase.New and before InitializeComponent, so the image
    ''' list already exists when the controls are built.
    ''' </summary>
    Private btn52x20 As New System.Windows.Forms.ImageList

    Private miTempIndex As Integer
    ''' <summary>
    ''' The array has no size and is Nothing until something assigns or ReDims it, so any code that
    ''' reads it must check for Nothing first. miTempIndex starts at 0.
    ''' </summary>
    Private mTempList() As ServerID

End Class
