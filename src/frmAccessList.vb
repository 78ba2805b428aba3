' Declares the designer-side fields of a Windows Forms dialog with two mirrored groups, an accept
' side and a refuse side. Each side has a ListView, two sets of four text boxes separated by dot
' labels, a host text box, and four matching-option radio buttons. Each side also has an enable
' check box and buttons to add, delete, clear and select all, with copy and move buttons between
' the sides. The constructor builds the controls through InitializeComponent, and Dispose releases
' the components container before handing off to the base Form.
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The two ImageList fields are created by field initializers, which VB runs right after
    ''' MyBase.New and before the rest of this constructor. So both lists already exist when
    ''' InitializeComponent sets up the controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose( ByVal disposing As Boolean )
        ' disposing is True only on an explicit Dispose call. On the finalizer path, managed
        ' children are left alone because they may already have been finalized.
        If disposing Then
            ' components stays Nothing when the designer created nothing that needs the container,
            ' and this check avoids a NullReferenceException in that case.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether disposing is True or False, so the Form always gets to
        ' release its own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new instance to one
    ''' of these fields moves its handlers to the new object automatically. Friend makes them
    ''' reachable from any code in the same assembly.
    ''' </summary>
    Friend WithEvents panAccessList As System.Windows.Forms.Panel
    Friend WithEvents gbxRefuseList As System.Windows.Forms.GroupBox
    Friend WithEvents labRefuseList As System.Windows.Forms.Label
    Friend WithEvents tbxRefuseToIP4 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRefuseToIP3 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRefuseToIP2 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRefuseToIP1 As System.Windows.Forms.TextBox
    Friend WithEvents panAccept As System.Windows.Forms.Panel
    Friend WithEvents labRefuseToIPdot3 As System.Windows.Forms.Label
    Friend WithEvents labRefuseToIPdot2 As System.Windows.Forms.Label
    Friend WithEvents labRefuseToIPdot1 As System.Windows.Forms.Label
    Friend WithEvents labRefuseToIP As System.Windows.Forms.Label
    Friend WithEvents labRefuseFrIPdot3 As System.Windows.Forms.Label
    Friend WithEvents labRefuseFrIPdot2 As System.Windows.Forms.Label
    Friend WithEvents labRefuseFrIPdot1 As System.Windows.Forms.Label
    Friend WithEvents tbxRefuseFrIP4 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRefuseFrIP3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Each side offers four radio options: IP, Host, IPAndHost and IPOrHost. The accept side's set
    ''' is radAcceptIP, radAcceptHost, radAcceptIPAndHost and radAcceptIPOrHost, declared further
    ''' down.
    ''' </summary>
    Friend WithEvents radRefuseHost As System.Windows.Forms.RadioButton
    Friend WithEvents tbxRefuseFrIP2 As System.Windows.Forms.TextBox
    Friend WithEvents radAcceptHost As System.Windows.Forms.RadioButton
    Friend WithEvents labAcceptOption As System.Windows.Forms.Label
    Friend WithEvents labRefuseOption As System.Windows.Forms.Label
    Friend WithEvents labRefuseFrIP As System.Windows.Forms.Label
    Friend WithEvents tbxRefuseFrIP1 As System.Windows.Forms.TextBox
    Friend WithEvents mniFilClose As System.Windows.Forms.MenuItem
    Friend WithEvents radAcceptIPAndHost As System.Windows.Forms.RadioButton
    Friend WithEvents radRefuseIPAndHost As System.Windows.Forms.RadioButton
    Friend WithEvents mnuSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents btnRefuseDel As System.Windows.Forms.Button
    Friend WithEvents mnuFilSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents btnRefuseNew As System.Windows.Forms.Button
    Friend WithEvents lvwRefuseList As System.Windows.Forms.ListView
    Friend WithEvents mnuFilOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mniFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents radAcceptIPOrHost As System.Windows.Forms.RadioButton
    Friend WithEvents btnRefuseSelectAll As System.Windows.Forms.Button
    Friend WithEvents gbxAcceptList As System.Windows.Forms.GroupBox
    Friend WithEvents btnAcceptSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnCopyToAccept As System.Windows.Forms.Button
    Friend WithEvents radAcceptIP As System.Windows.Forms.RadioButton
    Friend WithEvents labAcceptList As System.Windows.Forms.Label
    Friend WithEvents btnMoveToAccept As System.Windows.Forms.Button
    Friend WithEvents labAcceptToIPdot3 As System.Windows.Forms.Label
    Friend WithEvents radRefuseIPOrHost As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' btnCopyToLock and btnMoveToLock pair with btnCopyToAccept and btnMoveToAccept, giving one
    ''' copy button and one move button for each direction between the two lists.
    ''' </summary>
    Friend WithEvents btnCopyToLock As System.Windows.Forms.Button
    Friend WithEvents labAcceptToIPdot2 As System.Windows.Forms.Label
    Friend WithEvents btnAcceptClear As System.Windows.Forms.Button
    Friend WithEvents labAcceptToIPdot1 As System.Windows.Forms.Label
    Friend WithEvents btnMoveToLock As System.Windows.Forms.Button
    Friend WithEvents tbxAcceptToIP4 As System.Windows.Forms.TextBox
    Friend WithEvents tbxAcceptToIP3 As System.Windows.Forms.TextBox
    Friend WithEvents tbxAcceptToIP2 As System.Windows.Forms.TextBox
    Friend WithEvents panRefuse As System.Windows.Forms.Panel
    Friend WithEvents tbxAcceptToIP1 As System.Windows.Forms.TextBox
    Friend WithEvents radRefuseIP As System.Windows.Forms.RadioButton
    Friend WithEvents labAcceptToIP As System.Windows.Forms.Label
    Friend WithEvents cbxEnableAccept As System.Windows.Forms.CheckBox
    Friend WithEvents labAcceptFrIPdot3 As System.Windows.Forms.Label
    Friend WithEvents labAcceptFrIPdot2 As System.Windows.Forms.Label
    Friend WithEvents labAcceptFrIPdot1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tbxAcceptFrIP4 As System.Windows.Forms.TextBox
    Friend WithEvents tbxAcceptFrIP3 As System.Windows.Forms.TextBox
    Friend WithEvents tbxAcceptFrIP2 As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tbxAcceptFrIP1 As System.Windows.Forms.TextBox
    Friend WithEvents labAcceptFrIP As System.Windows.Forms.Label
    Friend WithEvents btnAcceptDel As System.Windows.Forms.Button
    Friend WithEvents labAcceptHost As System.Windows.Forms.Label
    Friend WithEvents btnAcceptNew As System.Windows.Forms.Button
    Friend WithEvents lvwAcceptList As System.Windows.Forms.ListView
    Friend WithEvents labRefuseHost As System.Windows.Forms.Label
    Friend WithEvents tbxAcceptHost As System.Windows.Forms.TextBox
    Friend WithEvents tbxRefuseHost As System.Windows.Forms.TextBox
    Friend WithEvents btnRefuseClear As System.Windows.Forms.Button
    Friend WithEvents cbxEnableRefuse As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Unlike the controls above, these ImageList fields are plain Private, without WithEvents, and
    ''' are created at declaration. They are therefore never Nothing, and no Handles clause can bind
    ''' to them.
    ''' </summary>
    Private btn52x20 As New System.Windows.Forms.ImageList
    Private btn58x20 As New System.Windows.Forms.ImageList
#End Region

End Class
