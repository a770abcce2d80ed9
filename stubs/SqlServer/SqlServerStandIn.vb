' Stand-in for SQL Server, which this machine can't run: listens on 127.0.0.1 and speaks just
' enough TDS (MS-TDS) for System.Data.SqlClient to log in and call a stored procedure.
' Each procedure is a file in the data folder, named as the procedure without schema and brackets:
' its first line the column names, then one row a line, fields separated by tabs. The file is read
' at each call; an unknown procedure gets SQL Server's error 2812.
' Start: mono SqlServer.exe PORT DATAFOLDER
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class SqlServerStandIn
    Private ReadOnly listener As TcpListener
    Private ReadOnly dataFolder As String

    Public Sub New(ByVal port As Integer, ByVal dataFolder As String)
        listener = New TcpListener(IPAddress.Loopback, port)
        Me.dataFolder = dataFolder
    End Sub

    ''' <summary>
    ''' The port it listens on, once started (the one the system chose for port 0).
    ''' </summary>
    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Shared Sub Main(ByVal args() As String)
        Dim server As New SqlServerStandIn(CInt(args(0)), args(1))
        server.Start()
        Console.WriteLine("SQL Server stand-in listens on 127.0.0.1:" & args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start()
        listener.Start()
        Dim acceptThread As New Thread(AddressOf AcceptClients)
        acceptThread.IsBackground = True
        acceptThread.Start()
    End Sub

    Private Sub AcceptClients()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim clientThread As New Thread(Sub() Serve(client))
            clientThread.IsBackground = True
            clientThread.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Try
                Do
                    Dim messageType As Byte
                    Dim message() As Byte = ReadMessage(stream, messageType)
                    Select Case messageType
                        Case &H12 : Send(stream, PreLoginResponse())
                        Case &H10 : Send(stream, LoginResponse())
                        Case &H3 : Send(stream, CallProcedure(message))
                    End Select
                Loop
            Catch ex As IOException
                ' The client closed the connection.
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads the packets of one message (8-byte header each) up to the one marked last.
    ''' </summary>
    Private Function ReadMessage(ByVal stream As Stream, ByRef messageType As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            ReadFully(stream, header)
            messageType = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            ReadFully(stream, body)
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Sub ReadFully(ByVal stream As Stream, ByVal buffer() As Byte)
        Dim done As Integer = 0
        While done < buffer.Length
            Dim count As Integer = stream.Read(buffer, done, buffer.Length - done)
            If count = 0 Then Throw New IOException("connection closed")
            done += count
        End While
    End Sub

    ''' <summary>
    ''' Sends a reply as tabular-result packets of at most 4096 bytes.
    ''' </summary>
    Private Sub Send(ByVal stream As Stream, ByVal reply() As Byte)
        Dim offset As Integer = 0
        Do
            Dim size As Integer = Math.Min(4088, reply.Length - offset)
            Dim last As Boolean = offset + size = reply.Length
            Dim length As Integer = size + 8
            ' Header: type 4 (tabular result), status (1: last packet), length, SPID, packet ID, window.
            stream.Write(New Byte() {4, If(last, CByte(1), CByte(0)), CByte(length \ 256), CByte(length Mod 256), 0, 0, 1, 0}, 0, 8)
            stream.Write(reply, offset, size)
            offset += size
        Loop Until offset = reply.Length
    End Sub

    ''' <summary>
    ''' Version 15.0.2000 and no encryption.
    ''' </summary>
    Private Function PreLoginResponse() As Byte()
        Return New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2}
    End Function

    ''' <summary>
    ''' LOGINACK for TDS 7.4, then DONE. Any login is taken.
    ''' </summary>
    Private Function LoginResponse() As Byte()
        Dim token As New TokenWriter
        Dim name() As Byte = Encoding.Unicode.GetBytes("Microsoft SQL Server")
        token.Bytes(&HAD)
        token.Word(10 + name.Length)
        token.Bytes(1, &H74, 0, 0, 4, CByte(name.Length \ 2))
        token.Bytes(name)
        token.Bytes(15, 0, 7, &HD0)
        token.Done(&HFD, 0, 0)
        Return token.ToArray()
    End Function

    ''' <summary>
    ''' Answers an RPC request with the rows of the procedure's data file, or with error 2812.
    ''' </summary>
    Private Function CallProcedure(ByVal message() As Byte) As Byte()
        ' The request starts with ALL_HEADERS (its length first), then the procedure name.
        Dim offset As Integer = BitConverter.ToInt32(message, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(message, offset)
        Dim procedure As String = Encoding.Unicode.GetString(message, offset + 2, nameLength * 2)
        Dim fileName As String = procedure.Substring(procedure.LastIndexOf("."c) + 1).Trim("["c, "]"c)
        Dim dataFile As String = Path.Combine(dataFolder, fileName)
        Dim token As New TokenWriter
        If Not File.Exists(dataFile) Then
            token.ErrorToken(2812, 62, 16, "Could not find stored procedure '" & procedure & "'.")
            token.Done(&HFE, 2, 0)
            Return token.ToArray()
        End If
        Dim lines() As String = File.ReadAllLines(dataFile, Encoding.UTF8)
        Dim columns() As String = lines(0).Split(ControlChars.Tab)
        Dim rows() As String = lines.Skip(1).Where(Function(line) line <> "").ToArray()
        token.ColumnMetadata(columns)
        For Each row As String In rows
            token.Row(row.Split(ControlChars.Tab), columns.Length)
        Next
        token.Done(&HFF, &H10, rows.Length)
        token.Bytes(&H79, 0, 0, 0, 0)
        token.Done(&HFE, 0, 0)
        Return token.ToArray()
    End Function

End Class

''' <summary>
''' Writes TDS tokens, little-endian.
''' </summary>
Friend Class TokenWriter
    Private ReadOnly buffer As New MemoryStream

    Public Sub Bytes(ByVal ParamArray values() As Byte)
        buffer.Write(values, 0, values.Length)
    End Sub

    Public Sub Word(ByVal value As Integer)
        Bytes(BitConverter.GetBytes(CUShort(value)))
    End Sub

    ''' <summary>
    ''' A text with its length in characters, in one byte (B_VARCHAR) or two (US_VARCHAR).
    ''' </summary>
    Public Sub Text(ByVal value As String, ByVal lengthBytes As Integer)
        If lengthBytes = 1 Then Bytes(CByte(value.Length)) Else Word(value.Length)
        Bytes(Encoding.Unicode.GetBytes(value))
    End Sub

    ''' <summary>
    ''' DONE (&amp;HFD), DONEPROC (&amp;HFE) or DONEINPROC (&amp;HFF).
    ''' </summary>
    Public Sub Done(ByVal token As Byte, ByVal status As Integer, ByVal rowCount As Long)
        Bytes(token)
        Word(status)
        Word(0)
        Bytes(BitConverter.GetBytes(rowCount))
    End Sub

    Public Sub ErrorToken(ByVal number As Integer, ByVal state As Byte, ByVal severity As Byte, ByVal message As String)
        Const server As String = "SqlServerStandIn"
        Bytes(&HAA)
        Word(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4)
        Bytes(BitConverter.GetBytes(number))
        Bytes(state, severity)
        Text(message, 2)
        Text(server, 1)
        Text("", 1)
        Bytes(BitConverter.GetBytes(1))
    End Sub

    ''' <summary>
    ''' COLMETADATA: every column NVARCHAR(4000), nullable, collation Latin1_General_CI_AS.
    ''' </summary>
    Public Sub ColumnMetadata(ByVal columns() As String)
        Bytes(&H81)
        Word(columns.Length)
        For Each column As String In columns
            Bytes(0, 0, 0, 0, 1, 0, &HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34)
            Text(column, 1)
        Next
    End Sub

    ''' <summary>
    ''' ROW: each field as NVARCHAR, missing fields as empty text.
    ''' </summary>
    Public Sub Row(ByVal fields() As String, ByVal columnCount As Integer)
        Bytes(&HD1)
        For i As Integer = 0 To columnCount - 1
            Dim value() As Byte = Encoding.Unicode.GetBytes(If(i < fields.Length, fields(i), ""))
            Word(value.Length)
            Bytes(value)
        Next
    End Sub

    Public Function ToArray() As Byte()
        Return buffer.ToArray()
    End Function
End Class
