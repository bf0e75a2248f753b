Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' FTP client over one control connection (RFC 959): log in, change into folders, list, get,
''' put and delete files. Each transfer opens its data connection in the mode chosen at
''' connecting: passive (PASV, the client connects) or active (PORT, the server connects back).
''' A failed step returns False, or Nothing for the list.
''' </summary>
Public Class KFTP

    ''' <summary>
    ''' Active mode makes the client listen and send PORT; Passive mode sends PASV and then connects
    ''' to the address the server replies with.
    ''' </summary>
    Public Enum ConnectionModes
        Active
        Passive
    End Enum

    ''' <summary>
    ''' Each entry holds one non-empty line of the NLST listing.
    ''' </summary>
    Public Structure SouborInfo
        ''' <summary>
        ''' The file's name as the server lists it.
        ''' </summary>
        Public Cesta As String
    End Structure

    ''' <summary>
    ''' The value is in milliseconds (30 s). It applies to control-connection sends and receives and
    ''' to data-connection receives.
    ''' </summary>
    Private Const Timeout As Integer = 30000
    ''' <summary>
    ''' Nothing means no session; Send, Transfer and CloseConnection test for it before touching the
    ''' socket.
    ''' </summary>
    Private Control As TcpClient
    ''' <summary>
    ''' Created once per connection and reads replies as UTF-8 lines; it must persist between calls
    ''' so buffered reply lines are not lost.
    ''' </summary>
    Private Reader As StreamReader
    Private Mode As ConnectionModes
    ''' <summary>
    ''' Holds the last reply line, or the message of the last exception. Transfer parses the PASV
    ''' address from it.
    ''' </summary>
    Private LastReply As String = ""

    Public Function ConnectToServer(ByVal server As String, ByVal port As Integer, ByVal connMode As ConnectionModes, _
            ByVal user As String, ByVal password As String) As Boolean
        ' Any earlier session is ended before Mode and Control are replaced.
        CloseConnection()
        Mode = connMode
        Try
            Control = New TcpClient()
            Control.Connect(server, port)
            Control.ReceiveTimeout = Timeout
            Control.SendTimeout = Timeout
            Reader = New StreamReader(Control.GetStream(), Encoding.UTF8)
            ' The server must greet with code 220 before anything is sent.
            If ReadReply() <> 220 Then Return False
            Dim code As Integer = SendCommand("USER " & user)
            ' Code 331 asks for a password; a server that answers USER with 230 directly is
            ' accepted without PASS.
            If code = 331 Then code = SendCommand("PASS " & password)
            ' Binary type makes transfers byte for byte. Because of AndAlso, TYPE is only sent
            ' after a successful login.
            Return code = 230 AndAlso SendCommand("TYPE I") = 200
        Catch ex As Exception
            LastReply = ex.Message
            Return False
        End Try
    End Function

    Public Function SetWorkingDir(ByVal folder As String) As Boolean
        ' Code 250 is the success reply to CWD.
        Return Send("CWD " & folder) = 250
    End Function

    Public Function GetFileList() As SouborInfo()
        Dim data As New MemoryStream()
        ' The listing is collected in memory through a data connection. A failure returns Nothing,
        ' unlike an empty folder, which returns an empty array.
        If Not Transfer("NLST", data, False) Then Return Nothing
        Dim names As New List(Of SouborInfo)
        ' Splitting on CRLF before LF keeps carriage returns out of names, and dropping empty
        ' entries ignores the trailing line break.
        For Each line As String In Encoding.UTF8.GetString(data.ToArray()).Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            names.Add(New SouborInfo With {.Cesta = line})
        Next
        Return names.ToArray()
    End Function

    Public Function GetFile(ByVal localFile As String, ByVal remoteName As String) As Boolean
        Try
            ' FileMode.Create truncates an existing local file.
            Using target As New FileStream(localFile, FileMode.Create, FileAccess.Write)
                ' Returning inside Using still closes the file stream.
                If Transfer("RETR " & remoteName, target, False) Then Return True
            End Using
            ' This is reached only after a failed transfer, once the stream is closed, and removes
            ' the incomplete local file.
            File.Delete(localFile)
        Catch ex As IOException
            LastReply = ex.Message
        End Try
        Return False
    End Function

    Public Function PutFile(ByVal localFile As String, ByVal remoteName As String) As Boolean
        Try
            Using source As New FileStream(localFile, FileMode.Open, FileAccess.Read)
                Return Transfer("STOR " & remoteName, source, True)
            End Using
        Catch ex As IOException
            LastReply = ex.Message
            Return False
        End Try
    End Function

    Public Function DeleteFile(ByVal remoteName As String) As Boolean
        ' Code 250 is the success reply to DELE.
        Return Send("DELE " & remoteName) = 250
    End Function

    Public Sub CloseConnection()
        If Control Is Nothing Then Exit Sub
        ' QUIT goes through Send, so a dead connection only yields 0 and the socket is still
        ' closed below.
        Send("QUIT")
        Control.Close()
        Control = Nothing
    End Sub

    ''' <summary>
    ''' Sends a command and returns the reply code, or 0 when the connection fails.
    ''' </summary>
    Private Function Send(ByVal command As String) As Integer
        If Control Is Nothing Then Return 0
        Try
            Return SendCommand(command)
        Catch ex As Exception
            LastReply = ex.Message
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Unlike Send, this throws on network failure; its callers catch the exception.
    ''' </summary>
    Private Function SendCommand(ByVal command As String) As Integer
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(command & vbCrLf)
        Control.GetStream().Write(bytes, 0, bytes.Length)
        Return ReadReply()
    End Function

    ''' <summary>
    ''' Reads one reply, also one of several lines ("150-" up to "150 "), and returns its code.
    ''' </summary>
    Private Function ReadReply() As Integer
        ' A multi-line reply starts with, for example, "150-text" and ends with the first line
        ' that begins "150 "; the lines in between are skipped.
        Dim line As String = Reader.ReadLine()
        ' A missing or too-short line is treated as a closed connection.
        If line Is Nothing OrElse line.Length < 3 Then Throw New IOException("The FTP server closed the connection.")
        If line.Length > 3 AndAlso line(3) = "-"c Then
            Dim last As String = line.Substring(0, 3) & " "
            Do
                line = Reader.ReadLine()
                If line Is Nothing Then Throw New IOException("The FTP server closed the connection.")
            Loop Until line.StartsWith(last)
        End If
        LastReply = line
        ' CInt throws if the first three characters are not digits; every caller catches this.
        Return CInt(line.Substring(0, 3))
    End Function

    ''' <summary>
    ''' Runs a command with a data connection: uploads from data when upload is True, downloads into
    ''' it otherwise. True when the server confirms the transfer.
    ''' </summary>
    Private Function Transfer(ByVal command As String, ByVal data As Stream, ByVal upload As Boolean) As Boolean
        If Control Is Nothing Then Return False
        Dim listener As TcpListener = Nothing
        Dim channel As TcpClient = Nothing
        Try
            If Mode = ConnectionModes.Passive Then
                If SendCommand("PASV") <> 227 Then Return False
                Dim numbers() As String = LastReply.Substring(LastReply.IndexOf("(") + 1).Split(")"c)(0).Split(","c)
                channel = New TcpClient()
                channel.Connect(String.Join(".", numbers, 0, 4), CInt(numbers(4)) * 256 + CInt(numbers(5)))
            Else
                ' The listener uses the same local address as the control connection, and port 0
                ' lets the system choose a free port.
                Dim local As IPEndPoint = CType(Control.Client.LocalEndPoint, IPEndPoint)
                listener = New TcpListener(local.Address, 0)
                listener.Start()
                Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
                ' The address has its dots turned into commas, and the port is split into high and
                ' low byte: port 50000 gives 50000 \ 256 = 195 and 50000 Mod 256 = 80, so the
                ' argument ends ",195,80".
                If SendCommand("PORT " & local.Address.ToString().Replace(".", ",") & "," & (port \ 256) & "," & (port Mod 256)) <> 200 Then Return False
            End If
            Dim code As Integer = SendCommand(command)
            ' Code 125 or 150 announces that the data connection is open or opening.
            If code <> 125 AndAlso code <> 150 Then Return False
            ' In active mode the server connects only after the command, so accepting has to wait
            ' until now.
            If listener IsNot Nothing Then channel = listener.AcceptTcpClient()
            channel.ReceiveTimeout = Timeout
            Using stream As NetworkStream = channel.GetStream()
                ' Closing the stream at End Using tells the server that an upload has ended.
                If upload Then data.CopyTo(stream) Else stream.CopyTo(data)
            End Using
            ' The data connection is closed before reading the final reply, because the server
            ' confirms with 226 or 250 once the data has ended.
            channel.Close()
            code = ReadReply()
            Return code = 226 OrElse code = 250
        Catch ex As Exception
            LastReply = ex.Message
            Return False
        Finally
            ' Finally releases the socket and listener on every path, including the early Return
            ' False exits.
            If channel IsNot Nothing Then channel.Close()
            If listener IsNot Nothing Then listener.Stop()
        End Try
    End Function

End Class
