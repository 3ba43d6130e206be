Imports System.IO
Imports System.Convert
Imports System.Text

Module raldatixMailHandler
    ''' <summary>
    ''' Pairs an attachment's file name with its encoded content, which is the form that sendMail
    ''' writes into a MIME part.
    ''' </summary>
    Public Structure raldatixEmailAnhang
        Dim dateiname As String
        ''' <summary>
        ''' Holds the Base64 text with CRLF breaks already inserted by attachFile, so sendMail sends
        ''' it unchanged.
        ''' </summary>
        Dim base64 As String
    End Structure
    ''' <summary>
    ''' Used both for headers read back over IMAP and for messages passed to sendMail; the header
    ''' readers fill only von, betreff and datum.
    ''' </summary>
    Public Structure raldatixEmail
        Dim von As String
        ''' <summary>
        ''' sendMail loops over an, kopie and blindkopie (and anhänge) with For Each, so each must
        ''' be a list, possibly empty, rather than Nothing.
        ''' </summary>
        Dim an As List(Of String)
        Dim kopie As List(Of String)
        Dim blindkopie As List(Of String)
        Dim antwortan As String
        Dim betreff As String
        Dim inhalt As String
        Dim anhänge As List(Of raldatixEmailAnhang)
        ''' <summary>
        ''' After a header read this is the raw Date value with its leading space. sendMail
        ''' overwrites it on its own ByVal copy, so the caller's structure keeps the old value.
        ''' </summary>
        Dim datum As String
    End Structure

    ''' <summary>
    ''' Takes the part after the first "@" as the host key. An address without "@" makes tmp(1)
    ''' throw here, since nothing catches it.
    ''' </summary>
    Public Function getImapServerIp(ByVal usr As String) As String
        Dim tmp() As String = usr.Split("@")
        Dim kennung As String = tmp(1)
        Select Case kennung
            Case "mailanbieter.example"
                Return "imap.strato.de"
            Case Else
                ' Any unknown host asks the user; the third argument is the preset answer, and a
                ' cancelled box yields an empty string.
                Return InputBox("Für eine Emailadresse mit dem Hostnamen " & kennung & " existiert keine IMAP4 Information." & vbCr & "Bitte geben Sie den Namen ihres Imap4 Servers ein (Diese Information bekommen Sie von Ihrem Emailanbieter", "RaldatixMail Konfiguration", "imap.strato.de")
        End Select
    End Function
    Private Function getPOP3ServerIp(ByVal usr) As String
        Return ""
    End Function
    Private Function getSMTPServerIp(ByVal usr) As String
        Return ""
    End Function

    ''' <summary>
    ''' Same as the overload below, with the password looked up through pwdLib.getPwd for this user.
    ''' </summary>
    Public Function connectImapServer(ByVal usr As String, ByRef imaphandle As imapHandler) As Integer
        Return connectImapServer(usr, pwdLib.getPwd(usr), imaphandle)
    End Function
    ''' <summary>
    ''' Runs handshake, login and inbox selection in that order, each needing the one before. The
    ''' first failure shows a message, logs out and returns -1.
    ''' </summary>
    Public Function connectImapServer(ByVal usr As String, ByVal pwd As String, ByRef imaphandle As imapHandler) As Integer
        If imaphandle.nHandshake = False Then
            MsgBox("Server antwortet nicht richtig, beende Verbindung.", vbInformation)
            imaphandle.nLogout()
            Return -1
        End If

        If imaphandle.nLogin(usr, pwd) = False Then
            MsgBox("Benutzername oder Kennwort falsch. Bitte erneut anmelden.", vbInformation)
            imaphandle.nLogout()
            Return -1
        End If

        If imaphandle.nSelect("inbox") = False Then
            MsgBox("Fehler beim auswählen des Posteingangs, beende Verbindung.", vbInformation)
            imaphandle.nLogout()
            Return -1
        End If

        ' On success the connection stays open with the inbox selected, ready for getMailHeader
        ' calls.
        Return imaphandle.getAnzahlEmails
    End Function

    ''' <summary>
    ''' Returns True whatever nLogout did.
    ''' </summary>
    Public Function disconnectImapServer(ByRef imaphandle As imapHandler) As Boolean
        imaphandle.nLogout()

        Return True
    End Function

    ''' <summary>
    ''' Parses the raw header text of one message into von, betreff and datum, each kept with its
    ''' leading space.
    ''' </summary>
    Public Function getMailHeader(ByVal imaphandle As imapHandler, ByVal nr As Integer) As raldatixEmail
        Try
            Dim erg As String = imaphandle.nFetch(nr, "rfc822.header")

            Dim mailheader As raldatixEmail = Nothing

            erg = erg.Replace(vbCr, "°")
            ' nur der erste Doppelpunkt einer Zeile trennt Name und Wert
            erg = RegularExpressions.Regex.Replace(erg, "(^|°)([^°:]*):", "$1$2°")

            ' Example: "Subject: Re: Hi" became "Subject° Re: Hi" because [^°:]* cannot pass a
            ' colon, so the split gives "Subject" and " Re: Hi" and the value keeps its inner
            ' colon.
            Dim tmp() As String = erg.Split("°")

            ' A token is matched as a name case-insensitively and the next token is taken as its
            ' value; a later duplicate overwrites an earlier one.
            For a As Integer = 0 To tmp.Length - 1
                Select Case tmp(a).ToUpper
                    Case "SUBJECT"
                        mailheader.betreff = tmp(a + 1)
                    Case "FROM"
                        mailheader.von = tmp(a + 1)
                    Case "DATE"
                        mailheader.datum = tmp(a + 1)
                End Select
            Next

            Return mailheader
        Catch ex As Exception
            ' raldatixEmail is a structure, so this gives an instance with every field Nothing,
            ' not a null reference. A name token at the very end, where tmp(a + 1) runs past the
            ' array, also ends here.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same parsing as the single-message version, applied to each message of one ranged fetch, one
    ''' list entry per FETCH response in the order received.
    ''' </summary>
    Public Function getMailHeader(ByVal imaphandle As imapHandler, ByVal nrStart As Integer, ByVal nrStop As Integer) As List(Of raldatixEmail)
        Try
            ' Builds an IMAP sequence set such as "3:7", asking for messages 3 to 7 in one round
            ' trip.
            Dim erg As String = imaphandle.nFetch(nrStart & ":" & nrStop, "rfc822.header")
            Dim tmp2 As String

            Dim mailheader As raldatixEmail = Nothing

            Dim erglist As List(Of raldatixEmail) = New List(Of raldatixEmail)

            ' je Nachricht eine Antwort "* n FETCH (...)"; das Stück vor der ersten ist leer
            Dim tmp() As String = RegularExpressions.Regex.Split(erg, "(?:^|\r)\* \d+ FETCH ")

            For Each tmp2 In tmp.Skip(1)
                ' Resets the structure so fields found in the previous message do not carry over
                ' into one whose header lacks them.
                mailheader = Nothing
                tmp2 = tmp2.Replace(vbCr, "°")
                tmp2 = RegularExpressions.Regex.Replace(tmp2, "(^|°)([^°:]*):", "$1$2°")

                Dim tmp3() As String = tmp2.Split("°")

                Dim a As Integer

                For a = 0 To tmp3.Length - 1
                    Select Case tmp3(a).ToUpper
                        Case "SUBJECT"
                            mailheader.betreff = tmp3(a + 1)
                        Case "FROM"
                            mailheader.von = tmp3(a + 1)
                        Case "DATE"
                            mailheader.datum = tmp3(a + 1)
                    End Select
                Next
                erglist.Add(mailheader)
            Next

            Return erglist
        Catch ex As Exception
            ' Unlike the single-message version this returns a null list, since List is a
            ' reference type.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills only betreff: the text after the first "SUBJECT:" up to the next CR.
    ''' </summary>
    Public Function getMailHeaderBCK(ByVal imaphandle As imapHandler, ByVal nr As Integer) As raldatixEmail
        Try
            Dim tmp2 As Integer
            Dim tmp1 As Integer
            Dim erg As String = imaphandle.nFetch(nr, "rfc822.header")
            ' ToUpper keeps the string length, so indexes found in the uppercase copy are valid in
            ' erg, and the subject keeps its original case.
            Dim upperstring As String = erg.ToUpper

            Dim mailheader As raldatixEmail = Nothing

            'suche Anfang
            tmp2 = upperstring.IndexOf("SUBJECT:") + Len("SUBJECT:")
            'suche die Länge
            tmp1 = upperstring.IndexOf(ControlChars.Cr, tmp2) - tmp2
            'Subjekt ausschneiden und speichern
            mailheader.betreff = erg.Substring(tmp2, tmp1)

            Return mailheader
        Catch ex As Exception
            ' If no CR follows the subject, IndexOf gives -1, the length turns negative, Substring
            ' throws, and an empty structure comes back.
            Return Nothing
        End Try
    End Function

    Public Function getMailHeader_null(ByVal imaphandle As imapHandler, ByVal nr As Integer) As raldatixEmail
        Try
            Dim tmp2 As Integer
            Dim erg As String = imaphandle.nFetch(nr, "ENVELOPE")
            Dim tmp As Integer
            Dim a As Object

            Dim mailheader As raldatixEmail = Nothing

            erg = erg.Replace("(", "°")
            erg = erg.Replace(")", "°")

            Dim q() As String = erg.Split("°")

            tmp = 0

            Dim tmp3 As New List(Of Object)

            For tmp2 = 0 To erg.Length - 1
                a = erg.Substring(tmp2, 1)
                If a = "(" Then
                    tmp3.Add(q(tmp))
                    tmp = tmp + 1
                ElseIf a = ")" Then
                    tmp3.Add(q(tmp))
                    tmp = tmp + 1
                End If
            Next

            Return mailheader
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends USER, PASS, LIST and QUIT in that order on port 110; the replies of ask are not
    ''' inspected.
    ''' </summary>
    Private Sub checkPOP3(ByVal usr As String, ByVal pwd As String)
        Dim pop3 As netHandler = New netHandler(getPOP3ServerIp(usr), 110)
        pop3.recieve()
        pop3.ask("USER " & usr)
        pop3.ask("PASS " & pwd)
        pop3.ask("LIST")
        pop3.ask("QUIT")
    End Sub

    ''' <summary>
    ''' Reads a whole file into memory and returns its name and line-broken Base64 text. A missing
    ''' file or a read error gives an empty structure.
    ''' </summary>
    Public Function attachFile(ByVal pfad As String) As raldatixEmailAnhang
        Try
            Dim i As Object
            Dim anhang As raldatixEmailAnhang = Nothing
            If System.IO.File.Exists(pfad) = True Then
                Dim datei As String
                anhang.dateiname = Path.GetFileName(pfad)

                Dim bytBuffer() As Byte
                bytBuffer = File.ReadAllBytes(pfad)
                datei = Convert.ToBase64String(bytBuffer)
                ' jede Einfügung verlängert den Text um zwei Zeichen: alle 63 Zeichen ein Umbruch
                For i = 0 To ((datei.Length - 1) \ 63) * 65 Step 65
                    ' Each CRLF adds two characters, hence the step of 65 for 63 Base64
                    ' characters. With 130 characters the bound is computed once as 130: breaks go
                    ' in at 0, 65 and 130, giving lines of 63, 63 and 4 after a leading CRLF.
                    datei = datei.Insert(i, vbNewLine)
                Next

                anhang.base64 = datei
                Return anhang
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Speaks SMTP step by step and builds a multipart/mixed message: a plain-text part, then one
    ''' part per attachment.
    ''' </summary>
    Public Function sendMail(ByVal usr As String, ByVal pwd As String, ByVal email As raldatixEmail) As Boolean
        Dim i As Object
        Dim tmp As String
        ' The POP3 session runs to completion before the SMTP connection is opened.
        checkPOP3(usr, pwd)

        Dim smtp As netHandler = New netHandler(getSMTPServerIp(usr), 25)
        If smtp.status = -1 Then
            Return False
        End If
        tmp = smtp.recieve
        Dim splitting
        If Mid(tmp, 1, Len("220")) = "220" Then         'Mail Server antwortet richtig und ist bereit
            splitting = Split(tmp, " ")
            ' Greets with the second space-separated word of the 220 reply, e.g. "220 host ESMTP"
            ' gives "HELO host".
            If Mid(smtp.ask("HELO " & splitting(1)), 1, Len("250")) = "250" Then        'akzeptiert
                tmp = smtp.ask("MAIL FROM:" & usr)
                If Mid(tmp, 1, Len("250")) = "250" Then         'akzeptiert
                    ' The RCPT TO replies are not checked, so a refused recipient does not stop
                    ' the message.
                    For Each i In email.an
                        smtp.ask("RCPT TO:" & i)
                    Next
                    For Each i In email.kopie
                        smtp.ask("RCPT TO:" & i)
                    Next
                    ' Blind-copy addresses get only an envelope recipient; below, only To and Cc
                    ' headers are written, so they do not appear in the message.
                    For Each i In email.blindkopie
                        smtp.ask("RCPT TO:" & i)
                    Next

                    ' Headers and body are sent only after the 354 reply to DATA.
                    If Mid(smtp.ask("DATA"), 1, Len("354")) = "354" Then        'header empfangsbereit

                        smtp.send("From: " & email.von)

                        Dim an As String = ""
                        For Each i In email.an
                            ' Example: ["a", "b"] becomes "a; b; ", trailing separator included;
                            ' an empty list gives an empty header value.
                            an = an & i & "; "
                        Next
                        smtp.send("To: " & an)

                        Dim kopie As String = ""
                        For Each i In email.kopie
                            kopie = kopie & i & "; "
                        Next
                        smtp.send("Cc: " & kopie)

                        ' InvariantCulture keeps day and month names in English, and the time is
                        ' UTC, so the zone is written as "+0000".
                        email.datum = Date.UtcNow.ToString("ddd, dd MMM yyyy HH:mm:ss '+0000'", Globalization.CultureInfo.InvariantCulture)
                        smtp.send("Date: " & email.datum)

                        smtp.send("Subject: " & email.betreff)

                        smtp.send("MIME-Version: 1.0")
                        smtp.send("Content-Type: multipart/mixed;")
                        ' The boundary is built from datum with spaces as underscores. datum is
                        ' set once above, so every delimiter line below repeats the same string.
                        smtp.send(vbTab & "boundary=" & ControlChars.Quote & "----=_NaechsterTeil_" & Replace(email.datum, " ", "_") & ControlChars.Quote)

                        smtp.send("X-Priority: 3")
                        smtp.send("X-MSMail-Priority: Normal")
                        smtp.send("X-Mailer: RaldatixMail 1.0")

                        smtp.send("")
                        smtp.send("This is a multi-part message in MIME format.")
                        smtp.send("")
                        smtp.send("----=_NaechsterTeil_" & Replace(email.datum, " ", "_"))
                        smtp.send("Content-Type: text/plain;")
                        smtp.send(vbTab & "format=flowed;")
                        smtp.send(vbTab & "charset=" & ControlChars.Quote & "iso-8859-1" & ControlChars.Quote & ";")
                        smtp.send(vbTab & "reply-type=original")
                        smtp.send("Content-Transfer-Encoding: 8bit")

                        smtp.send("")

                        ' Zeilen, die mit einem Punkt beginnen, bekommen einen zweiten (Ende der Daten ist ".")
                        smtp.send(RegularExpressions.Regex.Replace(email.inhalt, "(?m)^\.", ".."))

                        ' Each attachment is declared application/pdf, with its file name in both
                        ' the name and filename parameters.
                        For Each anh As raldatixEmailAnhang In email.anhänge
                            smtp.send("")
                            smtp.send("----=_NaechsterTeil_" & Replace(email.datum, " ", "_"))
                            smtp.send("Content-Type: application/pdf;")
                            smtp.send(vbTab & "name=" & ControlChars.Quote & anh.dateiname & ControlChars.Quote)
                            smtp.send("Content-Transfer-Encoding: base64")
                            smtp.send("Content-Disposition: attachment;")
                            smtp.send(vbTab & "filename=" & ControlChars.Quote & anh.dateiname & ControlChars.Quote)
                            smtp.send("")
                            smtp.send(anh.base64)
                        Next

                        smtp.send("")
                        ' The trailing "--" closes the multipart body, and the lone "." ends DATA.
                        smtp.send("----=_NaechsterTeil_" & Replace(email.datum, " ", "_") & "--")
                        smtp.send(".")
                    Else
                        smtp.send("")
                        ' A lone "." follows even when DATA got no 354, before QUIT.
                        smtp.send(".")
                    End If
                End If
            End If
        End If

        ' QUIT is sent whichever step above stopped the exchange, and the result depends only on
        ' its 221 reply.
        tmp = smtp.ask("QUIT")

        If Mid(tmp, 1, Len("221")) = "221" Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function sendMail(ByVal usr As String, ByVal pwd As String, ByVal von As String, ByVal an As List(Of String), ByVal kopie As List(Of String), ByVal blindkopie As List(Of String), ByVal antwortan As String, ByVal betreff As String, ByVal inhalt As String) As Boolean

        Dim email As raldatixEmail = Nothing

        email.von = von
        email.an = an
        email.kopie = kopie
        email.blindkopie = blindkopie
        email.antwortan = antwortan
        email.betreff = betreff
        email.inhalt = inhalt
        ' An empty list rather than Nothing, so the attachment loop in sendMail runs zero times.
        email.anhänge = New List(Of raldatixEmailAnhang)

        Return sendMail(usr, pwd, email)


    End Function
    ''' <summary>
    ''' Parameter order differs from the overload above: inhalt comes before betreff here.
    ''' </summary>
    Public Function sendMail(ByVal usr As String, ByVal pwd As String, ByVal von As String, ByVal an As List(Of String), ByVal kopie As List(Of String), ByVal blindkopie As List(Of String), ByVal antwortan As String, ByVal inhalt As String, ByVal betreff As String, ByVal anhänge As List(Of raldatixEmailAnhang)) As Boolean

        Dim email As raldatixEmail = Nothing

        email.von = von
        email.an = an
        email.kopie = kopie
        email.blindkopie = blindkopie
        email.antwortan = antwortan
        email.betreff = betreff
        email.inhalt = inhalt
        email.anhänge = anhänge

        Return sendMail(usr, pwd, email)

    End Function

End Module
