Imports System.IO
Imports System.Threading
Imports TelviMex
Imports Xunit

Public Class PosteingangTests
    Private Const Adresse As String = "kunde@mailanbieter.example"
    Private Const Kennwort As String = "mein ""geheimes"" Kennwort"

    ''' <summary>Starts the IMAP stand-in on 127.0.0.1:143, where imap.strato.de points.</summary>
    Private Shared Function StarteServer(ByVal mbox As String) As ImapServer.ImapServer
        Dim server As New ImapServer.ImapServer(Adresse, Kennwort, mbox, 143)
        ' The listener is already started in the constructor, so a client may connect at once.
        ' IsBackground stops a blocked Accept from keeping the test process alive.
        Dim faden As New Thread(AddressOf server.Run) With {.IsBackground = True}
        faden.Start()
        Return server
    End Function

    ''' <summary>Logs in as the program does, against the stand-in serving mbox, and returns the main window.</summary>
    Private Shared Function MeldeAn(ByVal mbox As String) As hauptFrm
        Dim server = StarteServer(mbox)
        Try
            Dim haupt As New hauptFrm()
            Dim konto As New accountHandler()
            ' The callers expect this call to fill emailListe and show haupt.
            konto.showRaldatix(Adresse, Kennwort, haupt)
            Return haupt
        Finally
            ' Stopping in Finally frees port 143 for the next test even when the login throws.
            server.Stop()
        End Try
    End Function

    <Fact>
    Public Sub AnmeldenListetDieNeuesten26Nachrichten()
        Dim haupt As hauptFrm = MeldeAn("inbox.mbox")
        Dim zeilen = haupt.emailListe.Items
        ' The first row is number 30 and the last is 5, so 26 rows means the list runs newest
        ' first: 30 − 25 = 5.
        Assert.Equal(26, zeilen.Count)
        Assert.Equal("30", zeilen(0).Text)
        ' SubItems 1 to 3 are compared as date, sender and subject, each trimmed first.
        Assert.Equal("Wed, 16 Dec 2026 11:35:00 +0100", zeilen(0).SubItems(1).Text.Trim())
        Assert.Equal("Anna Berger <anna.berger@mail.example>", zeilen(0).SubItems(2).Text.Trim())
        Assert.Equal("Re: Treffen am Freitag", zeilen(0).SubItems(3).Text.Trim())
        Assert.Equal("5", zeilen(25).Text)
        Assert.Equal("Neue Telefonliste (5)", zeilen(25).SubItems(3).Text.Trim())
        Assert.True(haupt.Visible)
        haupt.Dispose()
    End Sub

    <Fact>
    Public Sub KleinerPosteingangEndetBeiNachricht1()
        Dim mbox As String = Path.GetTempFileName()
        ' The file holds two messages with LF-only line ends, and each header ends at its blank
        ' line.
        File.WriteAllText(mbox, "From a@mail.example Mon Dec 14 10:00:00 2026" & vbLf & "Subject: eins" & vbLf & vbLf & "x" & vbLf &
                                "From b@mail.example Tue Dec 15 10:00:00 2026" & vbLf & "Subject: zwei" & vbLf & vbLf & "y" & vbLf)
        Dim haupt As hauptFrm
        Try
            haupt = MeldeAn(mbox)
        Finally
            File.Delete(mbox)
        End Try
        Dim zeilen = haupt.emailListe.Items
        Assert.Equal(2, zeilen.Count)
        Assert.Equal("2", zeilen(0).Text)
        Assert.Equal("1", zeilen(1).Text)
        Assert.Equal("eins", zeilen(1).SubItems(3).Text.Trim())
        haupt.Dispose()
    End Sub

    <Fact>
    Public Sub BereichsabrufTrenntDieNachrichten()
        Dim mbox As String = Path.GetTempFileName()
        ' Message 1 has a From header and a subject with a colon; message 2 has no From header at
        ' all.
        File.WriteAllText(mbox, "From a@mail.example Mon Dec 14 10:00:00 2026" & vbLf & "From: Anna <a@mail.example>" & vbLf & "Subject: Termin: Montag" & vbLf & vbLf & "x" & vbLf &
                                "From b@mail.example Tue Dec 15 10:00:00 2026" & vbLf & "Subject: zwei" & vbLf & vbLf & "y" & vbLf)
        Dim server = StarteServer(mbox)
        Try
            Dim imap As New imapHandler("127.0.0.1")
            Assert.True(imap.nHandshake() AndAlso imap.nLogin(Adresse, Kennwort) AndAlso imap.nSelect("inbox"))
            ' Asking for 1 to 2 in one call checks that two literals in a single reply are split
            ' into two headers.
            Dim köpfe = raldatixMailHandler.getMailHeader(imap, 1, 2)
            imap.nLogout()
            Assert.Equal(2, köpfe.Count)
            Assert.Equal("Anna <a@mail.example>", köpfe(0).von.Trim())
            Assert.Equal("Termin: Montag", köpfe(0).betreff.Trim())
            ' A message without a From header leaves von as Nothing rather than an empty string.
            Assert.Null(köpfe(1).von)
            Assert.Equal("zwei", köpfe(1).betreff.Trim())
        Finally
            server.Stop()
            File.Delete(mbox)
        End Try
    End Sub

    <Fact>
    Public Sub SocketHandlerLiestGenauDieAntwort()
        Dim server = StarteServer("inbox.mbox")
        Try
            Dim sock As New netSocketHandler("127.0.0.1", 143)
            ' The greeting must come back with its CRLF, so recieve reads up to and including the
            ' LF it is given.
            Assert.Equal("* OK IMAP4rev1 Stand-in bereit" & vbCrLf, sock.recieve(vbLf))
            ' ask runs on a task with a 5000 ms limit, so a read that waits past the reply fails
            ' the test instead of hanging it.
            Dim antwort = Tasks.Task.Run(Function() sock.ask("a LOGOUT"))
            Assert.True(antwort.Wait(5000))
            Assert.StartsWith("* BYE", antwort.Result)
            sock.disconnect()
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AnhangHatKurzeZeilenUndAlleDaten()
        Dim pfad As String = Path.GetTempFileName()
        ' 10000 zero bytes give 13336 base64 characters, which is 176 lines at 76 characters each.
        Dim daten(9999) As Byte
        File.WriteAllBytes(pfad, daten)
        Dim anhang = raldatixMailHandler.attachFile(pfad)
        File.Delete(pfad)
        ' Every line must be at most 76 characters long. FromBase64String skips the line breaks,
        ' so the decoded bytes must still equal the input.
        Assert.All(Split(anhang.base64, vbNewLine), Sub(zeile) Assert.InRange(zeile.Length, 0, 76))
        Assert.Equal(daten, Convert.FromBase64String(anhang.base64))
    End Sub

    <Fact>
    Public Sub OhneServerOderMitFalschemKennwortScheitertDieAnmeldung()
        Dim ohneServer As New imapHandler("127.0.0.1")
        ' No server is running yet, so the handshake must report False on the refused connection.
        Assert.False(ohneServer.nHandshake())

        Dim server = StarteServer("inbox.mbox")
        Try
            Dim imap As New imapHandler("127.0.0.1")
            Assert.True(imap.nHandshake())
            Assert.False(imap.nLogin(Adresse, "falsch"))
            imap.nLogout()
        Finally
            server.Stop()
        End Try
    End Sub
End Class
