' Preset menu items fill the red, green and blue text boxes with per-channel expression strings.
' The wizard button opens that menu, and each item overwrites all three boxes at once.
Option Strict On
Option Explicit On

Public Class frmColorTone
    Public Centered As Boolean

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Call ShowHelp(0, "colortone", "")
    End Sub

    Private Sub PopupMenuGray_Click(sender As Object, e As EventArgs) Handles PopupMenuGray.Click
        txtRed.Text = "Y = 0.299*R + 0.587*G + 0.114*B"
        txtGreen.Text = "Y"
        txtBlue.Text = "Y"
    End Sub

    Private Sub PopupMenuBinary_Click(sender As Object, e As EventArgs) Handles PopupMenuBinary.Click
        txtRed.Text = "W = (R>0.8)*(G>0.8)*(B>0.8)"
        txtGreen.Text = "W"
        txtBlue.Text = "W"
    End Sub

    Private Sub PopupMenuRed_Click(sender As Object, e As EventArgs) Handles PopupMenuRed.Click
        txtRed.Text = "R"
        txtGreen.Text = "0"
        txtBlue.Text = "0"
    End Sub

    Private Sub PopupMenuLight_Click(sender As Object, e As EventArgs) Handles PopupMenuLight.Click
        txtRed.Text = "0.7 + 0.3*R"
        txtGreen.Text = "0.7 + 0.3*G"
        txtBlue.Text = "0.7 + 0.3*B"
    End Sub

    Private Sub PopupMenuWhite_Click(sender As Object, e As EventArgs) Handles PopupMenuWhite.Click
        ' W is defined only inside the red expression, while the green and blue boxes just name W,
        ' so they rely on that definition.
        txtRed.Text = "(W=(R>0.8)*(G>0.8)*(B>0.8))+R*(W==0)"
        txtGreen.Text = "W+G*(W==0)"
        txtBlue.Text = "W+B*(W==0)"
    End Sub

    Private Sub cmdWizard_Click(sender As Object, e As EventArgs) Handles cmdWizard.Click
        ' Opens the menu at the horizontal middle of the button's top edge; integer division keeps
        ' the point whole.
        PopupMenuWizard.Show(cmdWizard, New Point(cmdWizard.Width \ 2, 0))
    End Sub

    Private Sub PopupMenuRedOnly_Click(sender As Object, e As EventArgs) Handles PopupMenuRedOnly.Click
        txtRed.Text = "R*(G==0)*(B==0)"
        txtGreen.Text = "0"
        txtBlue.Text = "0"
    End Sub

    Private Sub PoupuMenuBlack2Red_Click(sender As Object, e As EventArgs) Handles PoupuMenuBlack2Red.Click
        ' A pixel with all three channels below 0.2 gets red set to 1, and any other pixel keeps
        ' R; green and blue stay unchanged.
        txtRed.Text = "if((R<0.2)*(G<0.2)*(B<0.2),1,R)"
        txtGreen.Text = "G"
        txtBlue.Text = "B"
    End Sub
End Class
