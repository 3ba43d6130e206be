''' <summary>
''' Fills the form's email list with the newest message headers of a user's IMAP mailbox and then
''' shows the form. The overload without a password gets the stored one from pwdLib.getPwd and
''' passes it on. The list is reset first. Then the connection is opened, each header is read by its
''' message number, and the connection is closed before the form appears.
''' </summary>
Public Class accountHandler

    Public Sub showRaldatix(ByVal usr As String, ByRef gmn As TelviMex.hauptFrm)
        showRaldatix(usr, pwdLib.getPwd(usr), gmn)
    End Sub

    Public Sub showRaldatix(ByVal usr As String, ByVal pwd As String, ByRef gmn As TelviMex.hauptFrm)
        Try
            Dim imapHandler As New imapHandler(raldatixMailHandler.getImapServerIp(usr))
            Dim i As Object
            ' ListView.Clear removes the columns as well as the rows, so the four columns are
            ' rebuilt on every call.
            gmn.emailListe.Clear()
            gmn.emailListe.Columns.Add("Nr")
            gmn.emailListe.Columns.Add("Datum")
            gmn.emailListe.Columns.Add("Absender")
            gmn.emailListe.Columns.Add("Betreff")
            Dim mailCount As Integer = raldatixMailHandler.connectImapServer(usr, pwd, imapHandler)
            ' -1: connectImapServer hat den Fehler schon gemeldet und abgemeldet
            If mailCount = -1 Then Exit Sub
            ' Walks newest first over up to 26 message numbers, never below message 1: with 100
            ' messages, i runs 100 down to 75.
            For i = mailCount To Math.Max(1, mailCount - 25) Step -1
                Dim mHead As raldatixMailHandler.raldatixEmail = raldatixMailHandler.getMailHeader(imapHandler, i)
                Dim listItem As New System.Windows.Forms.ListViewItem
                listItem.Text = i
                listItem.SubItems.Add(mHead.datum)
                listItem.SubItems.Add(mHead.von)
                listItem.SubItems.Add(mHead.betreff)
                gmn.emailListe.Items.Add(listItem)
            Next
            raldatixMailHandler.disconnectImapServer(imapHandler)
            gmn.Show()
        Catch ex As Exception
            ' Any failure while connecting or reading headers ends up here, so the form is not
            ' shown.
            MsgBox("Fehler bei der Anmeldung: " & ex.Message, vbInformation)
        End Try
    End Sub

End Class
