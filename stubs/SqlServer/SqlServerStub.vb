' A stand-in for SQL Server (not SQL Server), for running SPCCMD where no SQL Server can be had.
' It listens on 127.0.0.1 and speaks the part of TDS 7.4 that System.Data.SqlClient uses: PRELOGIN
' without encryption, LOGIN7 with SQL Server authentication for one user and one database, and the
' RPC sp_executesql, whose statement it evaluates over the tables of a schema script (Catalog.vb).
' Windows authentication is not taken.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Every packet header carries SPID 51 and window 0, whatever the session; SQL Server puts the
''' session's own SPID there.
''' </summary>
Module Program

    ' SqlServerStub <port> <database> <user> <password> <schema script>
    Public Function Main(ByVal args() As String) As Integer
        If args.Length <> 5 Then
            Console.WriteLine("usage: SqlServerStub <port> <database> <user> <password> <schema script>")
            Return 1
        End If
        Dim server As New TdsServer(New Catalog(File.ReadAllText(args(4))), args(1), args(2), args(3))
        server.Start(CInt(args(0)))
        Console.WriteLine("SQL Server stand-in: database " & args(1) & " on 127.0.0.1," & server.Port)
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

End Module

Public Class TdsServer

    Private Const TypeResult As Byte = &H4
    Private Const TypeBatch As Byte = &H1
    Private Const TypeRpc As Byte = &H3
    Private Const TypeLogin7 As Byte = &H10
    Private Const TypePrelogin As Byte = &H12
    Private Const DoneError As Integer = &H2
    Private Const DoneCount As Integer = &H10

    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly Catalog As Catalog
    Private ReadOnly Database As String
    Private ReadOnly User As String
    Private ReadOnly Password As String
    Private Listener As TcpListener

    Public Sub New(ByVal objCatalog As Catalog, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String)
        Catalog = objCatalog
        Database = strDatabase
        User = strUser
        Password = strPassword
    End Sub

    ''' <summary>The port listened on (the one given, or the one taken for port 0).</summary>
    Public ReadOnly Property Port As Integer
        Get
            Return CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start(ByVal intPort As Integer)
        Listener = New TcpListener(IPAddress.Loopback, intPort)
        Listener.Start()
        Dim accept As New Thread(AddressOf AcceptClients) With {.IsBackground = True}
        accept.Start()
    End Sub

    Private Sub AcceptClients()
        Do
            Dim client As TcpClient = Listener.AcceptTcpClient()
            Dim session As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            session.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim intPacketSize As Integer = 4096
            Try
                Do
                    Dim bytType As Byte
                    Dim payload() As Byte = ReadMessage(stream, bytType)
                    If payload Is Nothing Then Exit Do
                    Dim reply As New TdsWriter
                    Select Case bytType
                        Case TypePrelogin
                            ' VERSION 11.0.2100, ENCRYPTION 2 (not supported), terminator.
                            reply.Bytes(0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 11, 0, &H8, &H34, 0, 0, 2)
                        Case TypeLogin7
                            If Not Login(payload, reply, intPacketSize) Then
                                Send(stream, reply, intPacketSize)
                                Exit Do
                            End If
                        Case TypeRpc
                            Execute(reply, &HFE, Function() Rpc(payload))
                        Case TypeBatch
                            Dim intText As Integer = HeadersLength(payload)
                            Execute(reply, &HFD, Function() Catalog.Query(Encoding.Unicode.GetString(payload, intText, payload.Length - intText), New Dictionary(Of String, String)))
                        Case Else
                            WriteError(reply, New TdsError(40000, 16, "The SQL Server stand-in does not take TDS message type " & bytType & "."))
                            reply.Done(&HFD, DoneError, 0)
                    End Select
                    Send(stream, reply, intPacketSize)
                Loop
            Catch ex As IOException
                ' The client went away.
            End Try
        End Using
    End Sub

    ' Reads the packets of one message; Nothing when the client has closed the connection.
    Private Shared Function ReadMessage(ByVal stream As Stream, ByRef bytType As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFully(stream, header) Then Return Nothing
            bytType = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFully(stream, body) Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Shared Function ReadFully(ByVal stream As Stream, ByVal buffer() As Byte) As Boolean
        Dim intRead As Integer = 0
        Do While intRead < buffer.Length
            Dim intCount As Integer = stream.Read(buffer, intRead, buffer.Length - intRead)
            If intCount = 0 Then Return False
            intRead += intCount
        Loop
        Return True
    End Function

    ' Sends a reply as tabular-result packets of at most the packet size.
    Private Shared Sub Send(ByVal stream As Stream, ByVal reply As TdsWriter, ByVal intPacketSize As Integer)
        Dim data() As Byte = reply.ToArray()
        Dim intOffset As Integer = 0
        Dim bytPacket As Byte = 1
        Do
            Dim intLength As Integer = Math.Min(intPacketSize - 8, data.Length - intOffset)
            Dim blnLast As Boolean = intOffset + intLength = data.Length
            ' Every packet header carries SPID 51 and window 0, whatever the session; SQL Server
            ' puts the session's own SPID there.
            Dim header() As Byte = {TypeResult, CByte(If(blnLast, 1, 0)), CByte((intLength + 8) >> 8), CByte((intLength + 8) And &HFF), 0, 51, bytPacket, 0}
            stream.Write(header, 0, 8)
            stream.Write(data, intOffset, intLength)
            intOffset += intLength
            bytPacket = CByte((bytPacket + 1) And &HFF)
        Loop Until intOffset = data.Length
        stream.Flush()
    End Sub

    ' LOGIN7: True when the user, password and database are the ones served.
    Private Function Login(ByVal payload() As Byte, ByVal reply As TdsWriter, ByRef intPacketSize As Integer) As Boolean
        Dim strUser As String = LoginText(payload, 40)
        Dim strDatabase As String = LoginText(payload, 68)
        Dim passwordBytes(BitConverter.ToUInt16(payload, 46) * 2 - 1) As Byte
        For i As Integer = 0 To passwordBytes.Length - 1
            Dim b As Integer = payload(BitConverter.ToUInt16(payload, 44) + i) Xor &HA5
            passwordBytes(i) = CByte(((b << 4) Or (b >> 4)) And &HFF)
        Next

        If Not String.Equals(strUser, User, StringComparison.OrdinalIgnoreCase) OrElse Encoding.Unicode.GetString(passwordBytes) <> Password Then
            WriteError(reply, New TdsError(18456, 14, "Login failed for user '" & strUser & "'."))
        ElseIf strDatabase.Length <> 0 AndAlso Not String.Equals(strDatabase, Database, StringComparison.OrdinalIgnoreCase) Then
            ' SQL Server follows 4060 with 18456, which tells the client not to try again.
            WriteError(reply, New TdsError(4060, 11, "Cannot open database """ & strDatabase & """ requested by the login. The login failed."))
            WriteError(reply, New TdsError(18456, 14, "Login failed for user '" & strUser & "'."))
        Else
            ' The requested packet size is taken as it is and used from this reply on; SQL Server
            ' keeps the packet size within 512 to 32767.
            Dim intRequested As Integer = BitConverter.ToInt32(payload, 8)
            Dim envDatabase As New TdsWriter
            envDatabase.Bytes(1)
            envDatabase.BVarchar(Database)
            envDatabase.BVarchar("master")
            reply.Token(&HE3, envDatabase)
            Dim envCollation As New TdsWriter
            envCollation.Bytes(7, 5)
            envCollation.Bytes(Collation)
            envCollation.Bytes(0)
            reply.Token(&HE3, envCollation)
            ' LOGINACK: T-SQL, TDS 7.4, program name, server version 11.0.2100.
            Dim ack As New TdsWriter
            ' LOGINACK always names TDS 7.4 and version 11.0.2100, whatever TDS version the client
            ' asks for; SQL Server answers with a version that both sides support.
            ack.Bytes(1, &H74, 0, 0, 4)
            ack.BVarchar("SQL Server stand-in")
            ack.Bytes(11, 0, &H8, &H34)
            reply.Token(&HAD, ack)
            Dim envPacketSize As New TdsWriter
            envPacketSize.Bytes(4)
            envPacketSize.BVarchar(intRequested.ToString())
            envPacketSize.BVarchar(intPacketSize.ToString())
            reply.Token(&HE3, envPacketSize)
            reply.Done(&HFD, 0, 0)
            intPacketSize = intRequested
            Return True
        End If
        reply.Done(&HFD, DoneError, 0)
        Return False
    End Function

    Private Shared Function LoginText(ByVal payload() As Byte, ByVal intAt As Integer) As String
        Return Encoding.Unicode.GetString(payload, BitConverter.ToUInt16(payload, intAt), BitConverter.ToUInt16(payload, intAt + 2) * 2)
    End Function

    ' The length of ALL_HEADERS at the start of a batch or RPC.
    Private Shared Function HeadersLength(ByVal payload() As Byte) As Integer
        Return BitConverter.ToInt32(payload, 0)
    End Function

    ' An RPC: sp_executesql with the statement, its parameter list and the parameters' values.
    Private Function Rpc(ByVal payload() As Byte) As ResultSet
        Dim intPos As Integer = HeadersLength(payload)
        Dim intNameLength As Integer = BitConverter.ToUInt16(payload, intPos)
        Dim strProc As String
        If intNameLength = &HFFFF Then
            strProc = If(BitConverter.ToUInt16(payload, intPos + 2) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(payload, intPos + 2))
            intPos += 4
        Else
            strProc = Encoding.Unicode.GetString(payload, intPos + 2, intNameLength * 2)
            intPos += 2 + intNameLength * 2
        End If
        If Not strProc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' Only sp_executesql runs here, and any other procedure, by name or by id, gets error
            ' 2812; SQL Server runs any procedure that exists.
            Throw New TdsError(2812, 16, "Could not find stored procedure '" & strProc & "'.")
        End If
        intPos += 2

        Dim values As New List(Of String)
        Dim params As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Do While intPos < payload.Length
            Dim strName As String = Encoding.Unicode.GetString(payload, intPos + 1, payload(intPos) * 2)
            intPos += 2 + payload(intPos) * 2
            Dim strValue As String = ReadNVarChar(payload, intPos)
            values.Add(strValue)
            If strName.Length <> 0 Then params(strName.TrimStart("@"c)) = strValue
        Loop
        Return Catalog.Query(values(0), params)
    End Function

    ' An nvarchar parameter's value: TYPE_INFO (0xE7, max length, collation), then the value.
    Private Shared Function ReadNVarChar(ByVal payload() As Byte, ByRef intPos As Integer) As String
        ' Only nvarchar(n) parameters are read here; SQL Server takes RPC parameters of any type.
        If payload(intPos) <> &HE7 OrElse BitConverter.ToUInt16(payload, intPos + 1) = &HFFFF Then
            Throw New TdsError(8016, 16, "The SQL Server stand-in takes only nvarchar(n) parameters.")
        End If
        Dim intLength As Integer = BitConverter.ToUInt16(payload, intPos + 8)
        intPos += 10
        If intLength = &HFFFF Then Return Nothing
        intPos += intLength
        Return Encoding.Unicode.GetString(payload, intPos - intLength, intLength)
    End Function

    ' Writes a query's rows, or its error, and the DONE token of its kind.
    Private Shared Sub Execute(ByVal reply As TdsWriter, ByVal bytDone As Byte, ByVal query As Func(Of ResultSet))
        Dim result As ResultSet
        Try
            result = query()
        Catch ex As TdsError
            WriteError(reply, ex)
            reply.Done(bytDone, DoneError, 0)
            Return
        End Try

        reply.Bytes(&H81)
        reply.WriteUShort(result.Names.Count)
        For i As Integer = 0 To result.Names.Count - 1
            reply.WriteInt(0)
            reply.WriteUShort(1)  ' nullable
            If result.Types(i) = "nvarchar" Then
                reply.Bytes(&HE7)
                ' Every nvarchar column is described as 256 bytes long with user type 0, whatever
                ' the table declares; SQL Server reports the column's declared length.
                reply.WriteUShort(256)
                reply.Bytes(Collation)
            Else
                reply.Bytes(&H26, IntSize(result.Types(i)))
            End If
            reply.BVarchar(result.Names(i))
        Next
        For Each row() As Object In result.Rows
            reply.Bytes(&HD1)
            For i As Integer = 0 To row.Length - 1
                If result.Types(i) = "nvarchar" Then
                    If row(i) Is Nothing Then
                        reply.WriteUShort(&HFFFF)
                    Else
                        Dim text() As Byte = Encoding.Unicode.GetBytes(CStr(row(i)))
                        reply.WriteUShort(text.Length)
                        reply.Bytes(text)
                    End If
                ElseIf row(i) Is Nothing Then
                    reply.Bytes(0)
                Else
                    Dim bytSize As Byte = IntSize(result.Types(i))
                    reply.Bytes(bytSize)
                    reply.Bytes(BitConverter.GetBytes(CLng(row(i))).Take(bytSize).ToArray())
                End If
            Next
        Next
        reply.Done(bytDone, DoneCount, result.Rows.Count)
    End Sub

    Private Shared Function IntSize(ByVal strType As String) As Byte
        Select Case strType
            Case "tinyint"
                Return 1
            Case "smallint"
                Return 2
            Case Else
                Return 4
        End Select
    End Function

    Private Shared Sub WriteError(ByVal reply As TdsWriter, ByVal err As TdsError)
        Dim body As New TdsWriter
        body.WriteInt(err.Number)
        ' The state is always 1, and the line number below is always 1; SQL Server sends the
        ' error's own state, which for 18456 tells why the login failed.
        body.Bytes(1, err.Severity)
        body.WriteUShort(err.Message.Length)
        body.Bytes(Encoding.Unicode.GetBytes(err.Message))
        body.BVarchar(Environment.MachineName)
        body.BVarchar("")
        body.WriteInt(1)
        reply.Token(&HAA, body)
    End Sub

End Class

''' <summary>Builds a TDS token stream, little-endian.</summary>
Public Class TdsWriter

    Private ReadOnly Buffer As New MemoryStream

    Public Sub Bytes(ByVal ParamArray values() As Byte)
        Buffer.Write(values, 0, values.Length)
    End Sub

    Public Sub WriteUShort(ByVal intValue As Integer)
        Bytes(CByte(intValue And &HFF), CByte((intValue >> 8) And &HFF))
    End Sub

    Public Sub WriteInt(ByVal intValue As Integer)
        Bytes(BitConverter.GetBytes(intValue))
    End Sub

    ' B_VARCHAR: a length in characters (one byte) and UTF-16 text.
    Public Sub BVarchar(ByVal strText As String)
        Bytes(CByte(strText.Length))
        Bytes(Encoding.Unicode.GetBytes(strText))
    End Sub

    ' A token with a two-byte length before its body.
    Public Sub Token(ByVal bytToken As Byte, ByVal body As TdsWriter)
        Bytes(bytToken)
        WriteUShort(CInt(body.Buffer.Length))
        Bytes(body.ToArray())
    End Sub

    ' DONE, DONEPROC or DONEINPROC: status, current command, row count.
    Public Sub Done(ByVal bytToken As Byte, ByVal intStatus As Integer, ByVal lngRows As Long)
        Bytes(bytToken)
        WriteUShort(intStatus)
        WriteUShort(0)
        Bytes(BitConverter.GetBytes(lngRows))
    End Sub

    Public Function ToArray() As Byte()
        Return Buffer.ToArray()
    End Function

End Class
