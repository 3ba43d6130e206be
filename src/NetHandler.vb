Imports System
Imports System.Text
Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' Wraps a TcpClient with a line reader and writer on one NetworkStream. The reader and writer
''' exist only after connect has run. status stays 0 unless creating the client or connecting
''' throws, in which case it becomes -1.
''' </summary>
Public Class netHandler
    Dim tcpClient As TcpClient
    Dim networkStream As NetworkStream
    Dim streamReader As StreamReader
    Dim streamWriter As StreamWriter
    ''' <summary>
    ''' Callers check this after construction: 0 means no error was caught, -1 means creating the
    ''' client or connecting threw.
    ''' </summary>
    Public status As Integer = 0

    Sub New()
        newTcpClient()
    End Sub
    Sub New(ByVal Srv As String, ByVal Port As String)
        newTcpClient(Srv, Port)
    End Sub

    Sub newTcpClient()
        Try
            tcpClient = New TcpClient
        Catch ex As Exception
            status = -1
        End Try
    End Sub
    ''' <summary>
    ''' Connection errors, such as an unreachable host, are caught here and show up only as status =
    ''' -1.
    ''' </summary>
    Sub newTcpClient(ByVal Srv As String, ByVal Port As String)
        Try
            tcpClient = New TcpClient
            connect(Srv, Port)
        Catch ex As Exception
            status = -1
        End Try
    End Sub
    ''' <summary>
    ''' Sends one line and returns the next line read back. Any failure returns "".
    ''' </summary>
    Public Function ask(ByVal sendStr As String) As String
        Try
            send(sendStr)
            Return recieve()
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Sends one line, then gathers reply lines until one begins with stopLabel, such as a tagged
    ''' completion line.
    ''' </summary>
    Public Function ask(ByVal sendStr As String, ByVal stopLabel As String) As String
        Try
            send(sendStr)
            Return recieve(stopLabel)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Every exception is swallowed, including one from a writer that is unset because connect
    ''' never ran, so a failed send gives no sign.
    ''' </summary>
    Sub send(ByVal sendStr As String)
        Try
            streamWriter.WriteLine(sendStr)
        Catch ex As Exception
        End Try
    End Sub
    Public Function recieve() As String
        Try
            ' ReadLine returns Nothing once the peer has closed the stream.
            Return streamReader.ReadLine()
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Each line is added with a trailing vbCr. For example, "* 3 EXISTS" then "cmd OK" gives "* 3
    ''' EXISTS" &amp; vbCr &amp; "cmd OK" &amp; vbCr. The matching line is kept in the result. At
    ''' end of stream, Nothing is concatenated as empty text, so one last vbCr is added before the
    ''' loop stops.
    ''' </summary>
    Public Function recieve(ByVal stopLabel As String) As String
        Try
            Dim readstr As String = ""
            Dim tstr As String = ""
            Do
                readstr = streamReader.ReadLine()
                tstr &= readstr & vbCr
            Loop Until readstr Is Nothing OrElse Mid(readstr, 1, Len(stopLabel)) = stopLabel


            Return tstr
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' AutoFlush sends each WriteLine at once, so a read that follows can see the server's reply.
    ''' The String Port is converted implicitly to the Integer that Connect takes.
    ''' </summary>
    Sub connect(ByVal Srv As String, ByVal Port As String)
        tcpClient.Connect(Srv, Port)
        networkStream = tcpClient.GetStream()
        streamReader = New StreamReader(networkStream)
        streamWriter = New StreamWriter(networkStream)
        streamWriter.AutoFlush = True
    End Sub

    Sub standby()
        tcpClient.Close()
    End Sub
    Sub disconnect()
        tcpClient.Close()

        Finalize()
    End Sub
End Class

''' <summary>
''' Raw Socket version of netHandler using ASCII text. Failures while creating or connecting the
''' socket show a message box instead of setting a status field.
''' </summary>
Public Class netSocketHandler
    Dim socket As Socket
    Sub New()
        newSocket()
    End Sub
    Sub New(ByVal Srv As String, ByVal Port As String)
        newSocket(Srv, Port)
    End Sub
    Sub newSocket()
        Try
            socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, _
            ProtocolType.Tcp)
        Catch ex As Exception
            MsgBox("Leider konnte keine Verbindung aufgebaut werden", MsgBoxStyle.Information, "Fehler:new Socket Create failed")

        End Try

    End Sub
    Sub newSocket(ByVal Srv As String, ByVal Port As String)
        Try
            socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            connect(Srv, Port)
        Catch ex As Exception
            MsgBox("Leider konnte keine Verbindung hergestellt werden", MsgBoxStyle.Information, "Fehler:new Socket Create failed/Connection refused")
        End Try
    End Sub
    Function ask(ByVal sendStr As String) As String
        Try
            send(sendStr)
            Return recieve()
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Sub send(ByVal sendStr As String)
        Try
            ' The appended Environment.NewLine ends the line for the peer. ASCII encoding turns
            ' non-ASCII characters into "?".
            socket.Send(System.Text.ASCIIEncoding.ASCII.GetBytes(sendStr & System.Environment.NewLine))
        Catch ex As Exception
        End Try
    End Sub
    Function recieve() As String
        Try
            ' A VB array bound is its upper index, so this buffer holds ReceiveBufferSize + 1
            ' bytes.
            Dim aBuffer As Byte() = New Byte(socket.ReceiveBufferSize) {}
            Dim Ergebnis As String = ""
            Dim anzahl As Integer
            ' liest, bis nichts mehr ansteht oder die Gegenseite schließt
            Do
                ' Receive blocks until data arrives. A return of 0 means the peer closed. The loop
                ' also ends as soon as Available reports no further buffered bytes.
                anzahl = socket.Receive(aBuffer)
                Ergebnis &= System.Text.ASCIIEncoding.ASCII.GetString(aBuffer, 0, anzahl)
            Loop Until anzahl = 0 OrElse socket.Available = 0
            Return Ergebnis

        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Reads until abbruchStr appears anywhere in the decoded text. Bytes after the marker that
    ''' came in the same Receive stay in the result.
    ''' </summary>
    Function recieve(ByVal abbruchStr) As String
        Try
            Dim aBuffer As Byte() = New Byte(socket.ReceiveBufferSize) {}
            Dim Ergebnis As String = ""
            Dim anzahl As Integer
            ' liest, bis abbruchStr angekommen ist oder die Gegenseite schließt
            Do
                anzahl = socket.Receive(aBuffer)
                Ergebnis &= System.Text.ASCIIEncoding.ASCII.GetString(aBuffer, 0, anzahl)
            Loop Until anzahl = 0 OrElse InStr(Ergebnis, abbruchStr) > 0
            Return Ergebnis
        Catch ex As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' maxTimeOut sets only SendTimeout, in milliseconds, and only when it is positive. The default
    ''' of 0 leaves the socket's timeout unchanged.
    ''' </summary>
    Sub connect(ByVal Srv As String, ByVal Port As String, Optional ByVal maxTimeOut As Integer = 0)
        socket.Connect(Srv, Port)
        If maxTimeOut > 0 Then : socket.SendTimeout = maxTimeOut : End If
    End Sub
    Sub setTimeOut(ByVal maxTimeOut As Integer)
        socket.SendTimeout = maxTimeOut
    End Sub

    ''' <summary>
    ''' Disconnect(True) lets the socket be reused. disconnect below passes False and then closes
    ''' the socket.
    ''' </summary>
    Sub standby()
        socket.Disconnect(True)
    End Sub
    Sub disconnect()
        socket.Disconnect(False)
        socket.Close()

    End Sub


End Class
