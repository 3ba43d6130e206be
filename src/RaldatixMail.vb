''' <summary>
''' Login form with a tray icon that toggles hauptFrm's visibility. It rejects empty credentials
''' before passing them, along with hauptFrm, to an accountHandler. Two controls end the program.
''' </summary>
Public Class RaldatixMail
    Private Sub RaldatixMail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub gogliIcon_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles raldatixIcon.MouseClick
        ' Only left clicks toggle the main form; other buttons do nothing here.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If hauptFrm.Visible = False Then
                hauptFrm.specialShow()
            Else
                hauptFrm.specialHide()
            End If
        End If

    End Sub

    ''' <summary>
    ''' End stops the process at once, so closing events of open forms are not raised.
    ''' </summary>
    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        End
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim login As New accountHandler
        ' The user name is checked first, so only one empty field is marked per click. The red
        ' colour is never reset here.
        If usr.Text = "" Then
            usr.BackColor = Color.Red
            Beep()
            Exit Sub
        End If

        If pwd.Text = "" Then
            pwd.BackColor = Color.Red
            Beep()
            Exit Sub
        End If
        ' Whitespace-only text passes both checks and reaches showRaldatix.
        login.showRaldatix(usr.Text, pwd.Text, hauptFrm)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        End
    End Sub
End Class
