' Stand-in for the account's IMAP server, which can't be had here: a small IMAP4 server on
' 127.0.0.1 for one account and one mailbox file in mbox form. It answers LOGIN, SELECT,
' FETCH n or n:m RFC822.HEADER and LOGOUT, with the count and the headers read from the file.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class ImapServer
    Private ReadOnly adresse As String
    Private ReadOnly kennwort As String
    Private ReadOnly mboxPfad As String
    Private ReadOnly listener As TcpListener

    Public Shared Sub Main(ByVal args As String())
        If args.Length < 3 Then
            Console.WriteLine("ImapServer adresse kennwort mailbox.mbox [port]")
            Return
        End If
        Dim port As Integer = If(args.Length > 3, Integer.Parse(args(3)), 143)
        Dim server As New ImapServer(args(0), args(1), args(2), port)
        Console.WriteLine("IMAP-Stand-in auf 127.0.0.1:" & port)
        server.Run()
    End Sub

    ''' <summary>Listens on 127.0.0.1 at once; Run serves the connections.</summary>
    Public Sub New(ByVal adresse As String, ByVal kennwort As String, ByVal mboxPfad As String, Optional ByVal port As Integer = 143)
        Me.adresse = adresse
        Me.kennwort = kennwort
        Me.mboxPfad = mboxPfad
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
    End Sub

    ''' <summary>Serves one connection after another until Stop is called.</summary>
    Public Sub Run()
        ' Connections are served one at a time, so a second client waits until the first ends; a
        ' real IMAP server serves them side by side.
        Do
            Dim client As TcpClient
            Try
                client = listener.AcceptTcpClient()
            Catch ex As Exception
                Return
            End Try
            Try
                Serve(client.GetStream())
            Catch ex As IOException
                ' the client closed its side: go on with the next one
            Finally
                client.Close()
            End Try
        Loop
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Sub Serve(ByVal stream As NetworkStream)
        Dim reader As New StreamReader(stream, Encoding.UTF8)
        Dim writer As New StreamWriter(stream, New UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbCrLf}
        Dim angemeldet As Boolean = False
        Dim köpfe As List(Of String) = Nothing
        writer.WriteLine("* OK IMAP4rev1 Stand-in bereit")
        Do
            Dim zeile As String = reader.ReadLine()
            If zeile Is Nothing Then Return
            ' Argumente sind Atome oder "quoted strings" mit \" und \\
            Dim teile() As String = RegularExpressions.Regex.Matches(zeile, """((?:\\.|[^""\\])*)""|\S+").Cast(Of RegularExpressions.Match)().
                Select(Function(m) If(m.Groups(1).Success, RegularExpressions.Regex.Replace(m.Groups(1).Value, "\\(.)", "$1"), m.Value)).ToArray()
            Dim tag As String = teile(0)
            Dim befehl As String = If(teile.Length > 1, teile(1).ToUpperInvariant(), "")
            Dim von, bis As Integer
            Select Case befehl
                Case "LOGIN"
                    angemeldet = teile.Length = 4 AndAlso teile(2) = adresse AndAlso teile(3) = kennwort
                    writer.WriteLine(tag & If(angemeldet, " OK angemeldet", " NO LOGIN failed"))
                Case "SELECT"
                    If Not angemeldet Then
                        writer.WriteLine(tag & " NO not logged in")
                    ElseIf teile.Length <> 3 OrElse teile(2).ToUpperInvariant() <> "INBOX" Then
                        writer.WriteLine(tag & " NO no such mailbox")
                    Else
                        köpfe = LeseKöpfe()
                        writer.WriteLine("* FLAGS (\Answered \Flagged \Deleted \Seen \Draft)")
                        writer.WriteLine("* " & köpfe.Count & " EXISTS")
                        ' SELECT sends only FLAGS and EXISTS here, while an IMAP4rev1 server also
                        ' sends RECENT and UIDVALIDITY.
                        writer.WriteLine(tag & " OK [READ-WRITE] SELECT completed")
                    End If
                Case "FETCH"
                    If köpfe Is Nothing Then
                        writer.WriteLine(tag & " NO no mailbox selected")
                    ElseIf teile.Length <> 4 OrElse teile(3).ToUpperInvariant() <> "RFC822.HEADER" OrElse
                           Not Integer.TryParse(teile(2).Split(":"c).First(), von) OrElse Not Integer.TryParse(teile(2).Split(":"c).Last(), bis) OrElse
                           von < 1 OrElse bis < von OrElse bis > köpfe.Count Then
                        ' A reversed range such as 4:2, a * or a comma list gets BAD here, though
                        ' IMAP accepts them.
                        writer.WriteLine(tag & " BAD invalid FETCH")
                    Else
                        For nr As Integer = von To bis
                            Dim kopf As String = köpfe(nr - 1)
                            writer.WriteLine("* " & nr & " FETCH (RFC822.HEADER {" & Encoding.UTF8.GetByteCount(kopf) & "}")
                            writer.Write(kopf)
                            writer.WriteLine(")")
                        Next
                        writer.WriteLine(tag & " OK FETCH completed")
                    End If
                Case "LOGOUT"
                    writer.WriteLine("* BYE IMAP4rev1 Stand-in meldet sich ab")
                    writer.WriteLine(tag & " OK LOGOUT completed")
                    Return
                ' Other commands, CAPABILITY and NOOP among them, get BAD here, unlike IMAP4rev1
                ' servers, which must support them.
                Case Else
                    writer.WriteLine(tag & " BAD unknown command")
            End Select
        Loop
    End Sub

    ''' <summary>The header of each message in the file, its lines up to and with its blank line.</summary>
    Private Function LeseKöpfe() As List(Of String)
        Dim köpfe As New List(Of String)
        Dim imKopf As Boolean = False
        For Each zeile As String In File.ReadAllLines(mboxPfad)
            If zeile.StartsWith("From ") Then
                köpfe.Add("")
                imKopf = True
            ElseIf imKopf Then
                köpfe(köpfe.Count - 1) &= zeile & vbCrLf
                imKopf = zeile <> ""
            End If
        Next
        Return köpfe
    End Function
End Class
