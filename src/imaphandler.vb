Imports System.Net.Sockets
''' <summary>
''' Runs an IMAP session over netHandler on port 143. The expected order is nHandshake for the
''' greeting, nLogin, nSelect, and nFetch, ending with nLogout or Close. Every command carries the
''' fixed tag "cmd", and ask keeps reading until a line begins with that tag.
''' </summary>
Public Class imapHandler
    Dim netHandle As netHandler
    Dim anzMails As Integer = 0
    Dim anzNeueMails As Integer = 0
    Private tag = "cmd"
    Public status = 0

    Sub New(ByVal mailSrv)
        netHandle = New netHandler(mailSrv, 143)
        ' Copies the connection outcome, so -1 here means connecting failed.
        status = netHandle.status
    End Sub
    Public Function nHandshake() As Boolean
        Try
            ' The greeting must contain "* OK", compared without regard to case.
            If isNotInStr(netHandle.recieve, "* OK") Then : Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function nLogin(ByVal usr As String, ByVal pwd As String) As Boolean
        Try
            ' Both credentials go through imapString. Success requires "cmd OK" somewhere in the
            ' collected reply.
            If isNotInStr(netHandle.ask(tag & " login " & imapString(usr) & " " & imapString(pwd), tag), tag & " OK") Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function nIdle() As Boolean
        Try
            netHandle.send(tag & " IDLE")
            netHandle.recieve()
            ' The first line read after IDLE is discarded. The result is True only if the next
            ' line is non-empty.
            If netHandle.recieve <> "" Then : Return True : Else : Return False : End If
        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Function nSelect(ByVal mailBoxName As String) As Boolean

        Try
            Dim tstr = netHandle.ask(tag & " select " & mailBoxName, tag)

            If isNotInStr(tstr, "EXISTS") Then
                Return False
            End If
            Try
                ' Worked case "* 12 EXISTS": bInd is the position of the space before EXISTS.
                ' InStrRev finds the "* " before it, aInd moves past it onto "1", and Mid takes
                ' "12".
                Dim bInd = InStr(UCase(tstr), " EXISTS")
                Dim aInd = InStrRev(UCase(tstr), "* ", bInd) + Len("* ")
                Me.anzMails = Int(Mid(tstr, aInd, bInd - aInd))

                ' Worked case "[UNSEEN 4]": aInd lands on "4" and bInd on "]", giving 4. If Int
                ' cannot parse the slice, anzNeueMails becomes 0, yet the select still returns
                ' True.
                aInd = InStr(UCase(tstr), "[UNSEEN ") + Len("[UNSEEN ")
                bInd = InStr(aInd, UCase(tstr), "]")
                Try
                    Me.anzNeueMails = Int(Mid(tstr, aInd, bInd - aInd))
                Catch ex As Exception
                    Me.anzNeueMails = 0
                End Try
                Return True
            Catch ex As Exception
                Me.anzMails = 0 : Me.anzNeueMails = 0
                Return False
            End Try
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function nLogout() As Boolean
        Try
            netHandle.send(tag & " logout")
            netHandle.disconnect()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function nFetch(ByVal nr As String, ByVal format As String) As String
        Try
            ' Assigning to the function name sets the return value: every reply line plus the
            ' tagged completion line, each ending in vbCr.
            nFetch = netHandle.ask(tag & " fetch " & nr & " " & format, tag)

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Function getAnzahlEmails() As Integer
        Return Me.anzMails
    End Function
    Public Function getAnzahlNeueEmails() As Integer
        Return Me.anzNeueMails
    End Function


    ' IMAP quoted string: Leerzeichen, " und \ bleiben Teil des Arguments
    Private Function imapString(ByVal str As String) As String
        ' Backslashes are doubled first, so the backslash added before each quote is not doubled
        ' again. For example, a"b\c becomes "a\"b\\c".
        Return """" & str.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    Private Function isInStr(ByVal str As String, ByVal substr As String) As Boolean
        Try
            If InStr(UCase(str), UCase(substr)) > 0 Then : Return True : Else : Return False : End If
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Any exception counts as not found, so the callers treat it as failure.
    ''' </summary>
    Private Function isNotInStr(ByVal str As String, ByVal substr As String) As Boolean
        Try
            If InStr(UCase(str), UCase(substr)) > 0 Then : Return False : Else : Return True : End If
        Catch ex As Exception
            Return True
        End Try

    End Function

    Public Sub Close()
        netHandle.disconnect()

        Finalize()
    End Sub


End Class
