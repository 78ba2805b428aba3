Imports System
Imports System.Drawing
Imports System.Windows.Forms

Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

    'ImageLists

#Region "Copy Or Move Button"
    ''' <summary>
    ''' Leaving the button restores the normal picture, index 1.
    ''' </summary>
    Private Sub btnCopyToLock_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyToLock.MouseLeave
        ' Each handler in this region only sets BackgroundImage from an image list by a fixed
        ' index, so a button's look depends only on the last mouse event it received; no flag or
        ' other state is kept.
        btnCopyToLock.BackgroundImage = btn52x20.Images.Item(1)
    End Sub

    Private Sub btnCopyToLock_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyToLock.MouseEnter
        ' Index 2 is read by both enter and release, and all four 52x20 buttons share the same
        ' btn52x20 entries, so reordering that list changes every one of them at once.
        btnCopyToLock.BackgroundImage = btn52x20.Images.Item(2)
    End Sub

    Private Sub btnCopyToLock_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCopyToLock.MouseUp
        ' A release shows the hover picture rather than the normal one, because the pointer is
        ' usually still over the button. MouseLeave resets it to normal once the pointer moves
        ' off.
        btnCopyToLock.BackgroundImage = btn52x20.Images.Item(2)
    End Sub

    ''' <summary>
    ''' Pressing shows picture 0 until the matching MouseUp switches back to hover.
    ''' </summary>
    Private Sub btnCopyToAccept_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCopyToAccept.MouseDown
        btnCopyToAccept.BackgroundImage = btn52x20.Images.Item(0)
    End Sub

    Private Sub btnCopyToAccept_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyToAccept.MouseLeave
        ' As with the lock button, leaving always ends on index 1, whatever picture was showing
        ' before.
        btnCopyToAccept.BackgroundImage = btn52x20.Images.Item(1)
    End Sub

    Private Sub btnCopyToAccept_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyToAccept.MouseEnter
        btnCopyToAccept.BackgroundImage = btn52x20.Images.Item(2)
    End Sub

    Private Sub btnCopyToAccept_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCopyToAccept.MouseUp
        ' A full click traces enter, down, up, then leave as pictures 2, 0, 2 and 1, ending on the
        ' normal picture once the pointer moves away.
        btnCopyToAccept.BackgroundImage = btn52x20.Images.Item(2)
    End Sub

    Private Sub btnMoveToLock_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMoveToLock.MouseDown
        ' Move-to-lock repeats the copy-to-accept handlers exactly, with index 0 as the pressed
        ' picture.
        btnMoveToLock.BackgroundImage = btn52x20.Images.Item(0)
    End Sub

    Private Sub btnMoveToLock_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveToLock.MouseLeave
        btnMoveToLock.BackgroundImage = btn52x20.Images.Item(1)
    End Sub

    Private Sub btnMoveToLock_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveToLock.MouseEnter
        btnMoveToLock.BackgroundImage = btn52x20.Images.Item(2)
    End Sub

    Private Sub btnMoveToLock_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMoveToLock.MouseUp
        ' Release returns to 2 instead of 1 so the button still looks hovered while the pointer
        ' rests on it.
        btnMoveToLock.BackgroundImage = btn52x20.Images.Item(2)
    End Sub

    Private Sub btnMoveToAccept_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMoveToAccept.MouseDown
        ' Move-to-accept uses the same three indices as the other 52x20 buttons, so all four stay
        ' visually in step.
        btnMoveToAccept.BackgroundImage = btn52x20.Images.Item(0)
    End Sub

    Private Sub btnMoveToAccept_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveToAccept.MouseLeave
        btnMoveToAccept.BackgroundImage = btn52x20.Images.Item(1)
    End Sub

    Private Sub btnMoveToAccept_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveToAccept.MouseEnter
        btnMoveToAccept.BackgroundImage = btn52x20.Images.Item(2)
    End Sub

    Private Sub btnMoveToAccept_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMoveToAccept.MouseUp
        ' This is the last 52x20 handler; the handlers after it read btn58x20 instead.
        btnMoveToAccept.BackgroundImage = btn52x20.Images.Item(2)
    End Sub
    ''' <summary>
    ''' The select-all buttons follow the same press, leave, enter and release pattern using the
    ''' wider 58x20 pictures. Pointing them at btn52x20 instead would draw an image sized for the
    ''' narrower buttons.
    ''' </summary>
    Private Sub btnAcceptSelectAll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAcceptSelectAll.MouseDown
        ' Indices 0, 1 and 2 keep the same pressed, normal and hover roles in btn58x20, so the
        ' same index means the same state in both lists.
        btnAcceptSelectAll.BackgroundImage = btn58x20.Images.Item(0)
    End Sub
    Private Sub btnAcceptSelectAll_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAcceptSelectAll.MouseLeave
        btnAcceptSelectAll.BackgroundImage = btn58x20.Images.Item(1)
    End Sub
    Private Sub btnAcceptSelectAll_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAcceptSelectAll.MouseEnter
        btnAcceptSelectAll.BackgroundImage = btn58x20.Images.Item(2)
    End Sub
    Private Sub btnAcceptSelectAll_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAcceptSelectAll.MouseUp
        ' The release shows hover picture 2 here too, matching the 52x20 buttons.
        btnAcceptSelectAll.BackgroundImage = btn58x20.Images.Item(2)
    End Sub
    Private Sub btnRefuseSelectAll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefuseSelectAll.MouseDown
        ' Refuse-select-all mirrors accept-select-all handler for handler, so a change to one
        ' pair's indices needs the same change in the other.
        btnRefuseSelectAll.BackgroundImage = btn58x20.Images.Item(0)
    End Sub
    Private Sub btnRefuseSelectAll_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefuseSelectAll.MouseLeave
        btnRefuseSelectAll.BackgroundImage = btn58x20.Images.Item(1)
    End Sub
    Private Sub btnRefuseSelectAll_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefuseSelectAll.MouseEnter
        btnRefuseSelectAll.BackgroundImage = btn58x20.Images.Item(2)
    End Sub
    Private Sub btnRefuseSelectAll_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRefuseSelectAll.MouseUp
        ' Like every release handler in this region, this sets picture 2, and the later MouseLeave
        ' is what brings back picture 1.
        btnRefuseSelectAll.BackgroundImage = btn58x20.Images.Item(2)
    End Sub
#End Region

End Class
