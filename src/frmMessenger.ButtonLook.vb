Partial Friend Class frmMessenger : Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " ButtonLookMakeover Support "

    ''' <summary>
    ''' This button takes its images from btn52x20. The other buttons use btn58x20, btn68x20 or
    ''' btn75x20 with the same index order.
    ''' </summary>
    Private Sub btnServerListSetup_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServerListSetup.MouseLeave
        ' Index 1 is the resting image, and it is restored on every leave, whatever image was
        ' showing. With indexes counted from 0, btn52x20 must hold at least three images for this
        ' handler and the next one to work, because ImageList throws on an index outside its
        ' range.
        CType(btnServerListSetup, Control).BackgroundImage = btn52x20.Images(1)
    End Sub

    ''' <summary>
    ''' Entering swaps in the hover image at index 2. MouseUp below uses the same index, so a
    ''' released button and a hovered button look the same.
    ''' </summary>
    Private Sub btnServerListSetup_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServerListSetup.MouseEnter
        CType(btnServerListSetup, Control).BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' On MouseUp the pointer is normally still over the button, so the hover image is shown rather
    ''' than the resting one. MouseLeave puts back index 1 once the pointer moves away.
    ''' </summary>
    Private Sub btnServerListSetup_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnServerListSetup.MouseUp
        CType(btnServerListSetup, Control).BackgroundImage = btn52x20.Images(2)
    End Sub

    ''' <summary>
    ''' The send, remove, add and two select-all buttons all share btn58x20, so an image changed
    ''' there changes on all five buttons.
    ''' </summary>
    Private Sub btnSend_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSend.MouseDown
        ' Index 0 is the pressed image and stays until MouseUp or MouseLeave replaces it. For a
        ' full click the trace runs: enter shows 2, down shows 0, up shows 2, leave shows 1.
        CType(btnSend, Control).BackgroundImage = btn58x20.Images(0)
    End Sub

    ''' <summary>
    ''' Leaving restores resting index 1 even if the button was still showing the pressed image, so
    ''' a press dragged off the button does not leave it looking held down.
    ''' </summary>
    Private Sub btnSend_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.MouseLeave
        CType(btnSend, Control).BackgroundImage = btn58x20.Images(1)
    End Sub

    ''' <summary>
    ''' This sets hover index 2 on entry. The button keeps showing it until a press or a leave
    ''' changes it.
    ''' </summary>
    Private Sub btnSend_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.MouseEnter
        CType(btnSend, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    ''' <summary>
    ''' Release goes back to hover index 2 rather than resting index 1, for the reason given on the
    ''' server list setup handler.
    ''' </summary>
    Private Sub btnSend_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSend.MouseUp
        CType(btnSend, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    ''' <summary>
    ''' This button follows the same 0, 1, 2 cycle as btnSend and reads from the same btn58x20 list,
    ''' so reordering that list changes the pressed, resting and hover looks of all five buttons at
    ''' once.
    ''' </summary>
    Private Sub btnRemFrChat_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRemFrChat.MouseDown
        CType(btnRemFrChat, Control).BackgroundImage = btn58x20.Images(0)
    End Sub

    Private Sub btnRemFrChat_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemFrChat.MouseLeave
        CType(btnRemFrChat, Control).BackgroundImage = btn58x20.Images(1)
    End Sub

    ''' <summary>
    ''' This shows hover index 2 on entry, matching btnSend's enter handler.
    ''' </summary>
    Private Sub btnRemFrChat_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemFrChat.MouseEnter
        CType(btnRemFrChat, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    Private Sub btnRemFrChat_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRemFrChat.MouseUp
        CType(btnRemFrChat, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    ''' <summary>
    ''' Pressed index 0 from the shared btn58x20 list. Only the Handles clause ties this handler to
    ''' its button, so it must name btnChatSelectAll.
    ''' </summary>
    Private Sub btnChatSelectAll_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnChatSelectAll.MouseDown
        CType(btnChatSelectAll, Control).BackgroundImage = btn58x20.Images(0)
    End Sub

    Private Sub btnChatSelectAll_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChatSelectAll.MouseLeave
        CType(btnChatSelectAll, Control).BackgroundImage = btn58x20.Images(1)
    End Sub

    ''' <summary>
    ''' Hover index 2, the same slot the MouseUp handler below uses.
    ''' </summary>
    Private Sub btnChatSelectAll_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChatSelectAll.MouseEnter
        CType(btnChatSelectAll, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    Private Sub btnChatSelectAll_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnChatSelectAll.MouseUp
        CType(btnChatSelectAll, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    ''' <summary>
    ''' This button has the same four-handler pattern: down sets 0, leave sets 1, enter and up set
    ''' 2, all from btn58x20.
    ''' </summary>
    Private Sub btnAddToChat_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAddToChat.MouseDown
        CType(btnAddToChat, Control).BackgroundImage = btn58x20.Images(0)
    End Sub

    Private Sub btnAddToChat_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddToChat.MouseLeave
        CType(btnAddToChat, Control).BackgroundImage = btn58x20.Images(1)
    End Sub

    ''' <summary>
    ''' Hover index 2 on entry, as for the other btn58x20 buttons.
    ''' </summary>
    Private Sub btnAddToChat_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddToChat.MouseEnter
        CType(btnAddToChat, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    Private Sub btnAddToChat_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAddToChat.MouseUp
        CType(btnAddToChat, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    ''' <summary>
    ''' This is the last of the five btn58x20 buttons. Each one repeats the 0, 1, 2 index meaning,
    ''' so that meaning has to hold for the whole list.
    ''' </summary>
    Private Sub btnOnlineSelectAll_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOnlineSelectAll.MouseDown
        CType(btnOnlineSelectAll, Control).BackgroundImage = btn58x20.Images(0)
    End Sub

    Private Sub btnOnlineSelectAll_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnlineSelectAll.MouseLeave
        CType(btnOnlineSelectAll, Control).BackgroundImage = btn58x20.Images(1)
    End Sub

    Private Sub btnOnlineSelectAll_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnlineSelectAll.MouseEnter
        CType(btnOnlineSelectAll, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    ''' <summary>
    ''' Release shows hover index 2. Resting index 1 only comes back through MouseLeave.
    ''' </summary>
    Private Sub btnOnlineSelectAll_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOnlineSelectAll.MouseUp
        CType(btnOnlineSelectAll, Control).BackgroundImage = btn58x20.Images(2)
    End Sub

    ''' <summary>
    ''' Connect and Disconnect share btn68x20, so an image changed there shows on both.
    ''' </summary>
    Private Sub btnDisconnect_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDisconnect.MouseDown
        ' Pressed index 0, taken from btn68x20 instead of btn58x20. Each list holds images at one
        ' button size, so a button must read from the list whose images fit it.
        CType(btnDisconnect, Control).BackgroundImage = btn68x20.Images(0)
    End Sub

    ''' <summary>
    ''' Resting index 1 from btn68x20. The list needs at least three images, since indexes 0 to 2
    ''' are all read.
    ''' </summary>
    Private Sub btnDisconnect_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnect.MouseLeave
        CType(btnDisconnect, Control).BackgroundImage = btn68x20.Images(1)
    End Sub

    Private Sub btnDisconnect_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnect.MouseEnter
        CType(btnDisconnect, Control).BackgroundImage = btn68x20.Images(2)
    End Sub

    ''' <summary>
    ''' Release shows hover index 2, as with every other button in this region.
    ''' </summary>
    Private Sub btnDisconnect_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDisconnect.MouseUp
        CType(btnDisconnect, Control).BackgroundImage = btn68x20.Images(2)
    End Sub

    Private Sub btnConnect_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnConnect.MouseDown
        ' Pressing Connect also starts the status LED timer. MouseDown is raised before Click, so
        ' the timer is already running when the connect click is handled. This handler only turns
        ' the timer on, and the check leaves an enabled timer as it is.
        If Not tmrStatusLED.Enabled Then tmrStatusLED.Enabled = True
        ' The pressed image is set after the timer check, so the LED timer starts whether or not
        ' the image change succeeds.
        CType(btnConnect, Control).BackgroundImage = btn68x20.Images(0)
    End Sub

    ''' <summary>
    ''' Leaving restores resting index 1. It does not touch tmrStatusLED, so the timer started on
    ''' MouseDown keeps running after the pointer leaves.
    ''' </summary>
    Private Sub btnConnect_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.MouseLeave
        CType(btnConnect, Control).BackgroundImage = btn68x20.Images(1)
    End Sub

    Private Sub btnConnect_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.MouseEnter
        CType(btnConnect, Control).BackgroundImage = btn68x20.Images(2)
    End Sub

    ''' <summary>
    ''' Release shows hover index 2. The timer is left untouched here as well.
    ''' </summary>
    Private Sub btnConnect_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnConnect.MouseUp
        CType(btnConnect, Control).BackgroundImage = btn68x20.Images(2)
    End Sub

    ''' <summary>
    ''' The access list button reads its three looks from btn75x20.
    ''' </summary>
    Private Sub btnAccessList_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAccessList.MouseDown
        ' Pressed index 0 from btn75x20, the list used by this one button in this region.
        CType(btnAccessList, Control).BackgroundImage = btn75x20.Images(0)
    End Sub

    Private Sub btnAccessList_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccessList.MouseLeave
        ' Resting index 1 from btn75x20, restored on every leave.
        CType(btnAccessList, Control).BackgroundImage = btn75x20.Images(1)
    End Sub

    Private Sub btnAccessList_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccessList.MouseEnter
        ' Hover index 2 on entry. btn75x20 must hold at least three images for these handlers.
        CType(btnAccessList, Control).BackgroundImage = btn75x20.Images(2)
    End Sub

    Private Sub btnAccessList_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAccessList.MouseUp
        ' Release shows hover index 2 until the pointer leaves.
        CType(btnAccessList, Control).BackgroundImage = btn75x20.Images(2)
    End Sub

#End Region

#Region " Delegates "

    ''' <summary>
    ''' Being Friend, this delegate type can be used anywhere in the assembly. An instance wraps any
    ''' Sub that takes a single DispMessage and returns nothing.
    ''' </summary>
    Friend Delegate Sub dleMessageDisplay(ByVal Message As DispMessage)
    ''' <summary>
    ''' This wraps a Sub that takes an array of ID. Callers may pass Nothing or an empty array, and
    ''' how either case is handled is up to the Sub bound to the delegate.
    ''' </summary>
    Friend Delegate Sub dleOnlineListDisplay(ByVal idList() As ID)
    ''' <summary>
    ''' This wraps a Sub that takes one String. It adds no checks of its own, so an empty or Nothing
    ''' string reaches the bound Sub unchanged.
    ''' </summary>
    Friend Delegate Sub dleTextDisplay(ByVal sText As String)

#End Region

End Class
