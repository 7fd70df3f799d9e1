' SqlServerStandIn: the project's stand-in for SQL Server (a test/dev replacement, not the real server).
' TdsSession: one client connection speaking TDS 7.4: PRELOGIN (no encryption), LOGIN7 (any user),
' RPC requests (stored procedures by name, typed parameters) answered with result sets, output
' parameters and row counts. SQL batches and transaction requests are answered with an error.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Serves one TCP client over TDS until it disconnects. Run loops: ReadMessage joins packets into
''' one message, the packet type selects a handler, the handler builds a token stream in a
''' TdsWriter, and Send splits that stream into reply packets. For RPC requests, ParseRpc uses a
''' TdsReader over the payload, and ReadParam with Decode turns each parameter into a ProcParam.
''' Each named call goes to the shared StandInDatabase, and its result sets, row counts, return
''' status and output parameters become tokens that end in DONEPROC. An IOException ends the session
''' quietly, other exceptions are logged to standard error, and the client is always closed.
''' </summary>
Public Class TdsSession

    Private Const PacketSize As Integer = 4096
    Private Const TokColMetadata As Byte = &H81
    Private Const TokRow As Byte = &HD1
    Private Const TokReturnStatus As Byte = &H79
    Private Const TokReturnValue As Byte = &HAC
    Private Const TokError As Byte = &HAA
    Private Const TokEnvChange As Byte = &HE3
    Private Const TokLoginAck As Byte = &HAD
    Private Const TokDone As Byte = &HFD
    Private Const TokDoneProc As Byte = &HFE
    Private Const TokDoneInProc As Byte = &HFF
    Private Const DoneMore As Integer = &H1
    Private Const DoneError As Integer = &H2
    Private Const DoneCount As Integer = &H10
    Private Const DoneAttn As Integer = &H20
    Private Const CmdSelect As Integer = &HC1
    Private Const CmdExecute As Integer = &HE0
    Private Const ServerName As String = "SqlServerStandIn"

    ''' <summary>SQL_Latin1_General_CP1_CI_AS: LCID 0x0409, sort id 52, code page 1252.</summary>
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly db As StandInDatabase
    Private ReadOnly spid As Integer

    Public Sub New(client As TcpClient, db As StandInDatabase, spid As Integer)
        Me.client = client
        Me.stream = client.GetStream()
        Me.db = db
        Me.spid = spid
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Integer
                Dim payload As Byte() = ReadMessage(type)
                If payload Is Nothing Then Exit Do
                Select Case type
                    Case &H12 ' PRELOGIN
                        Send(PreloginResponse())
                    Case &H10 ' LOGIN7
                        Send(LoginResponse(payload))
                    Case &H3 ' RPC
                        Send(RpcResponse(payload))
                    Case &H6 ' attention: every request has been answered already
                        Dim w As New TdsWriter
                        WriteDone(w, TokDone, DoneAttn, 0, 0)
                        Send(w.ToArray())
                    Case &H1 ' SQL batch
                        Send(ErrorResponse(TokDone, 50000, "The SQL Server stand-in does not run SQL batches, only stored procedure calls (CommandType.StoredProcedure).", ""))
                    Case &HE ' transaction manager request
                        Send(ErrorResponse(TokDone, 50000, "The SQL Server stand-in does not support transactions.", ""))
                    Case Else
                        Send(ErrorResponse(TokDone, 50000, "The SQL Server stand-in does not support TDS packet type " & type & ".", ""))
                End Select
            Loop
        Catch ex As IOException
            ' the client went away
        Catch ex As Exception
            Console.Error.WriteLine("SqlServerStandIn: connection " & spid & ": " & ex.ToString())
        Finally
            client.Close()
        End Try
    End Sub

    ' ---- packets ----

    ''' <summary>One message: the payloads of packets up to the one with the end-of-message bit.
    ''' Nothing when the client closed the connection between messages. The RESETCONNECTION bits
    ''' of the status are ignored.</summary>
    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Dim first As Boolean = True
        Do
            If Not ReadExactly(header, 8, first) Then Return Nothing
            first = False
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            If length < 8 Then Throw New IOException("bad TDS packet length " & length)
            Dim body(length - 9) As Byte
            ReadExactly(body, length - 8, False)
            message.Write(body, 0, body.Length)
            If (header(1) And 1) <> 0 Then Exit Do
        Loop
        Return message.ToArray()
    End Function

    Private Function ReadExactly(buffer As Byte(), count As Integer, eofAllowed As Boolean) As Boolean
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n <= 0 Then
                If done = 0 AndAlso eofAllowed Then Return False
                Throw New IOException("connection closed inside a TDS packet")
            End If
            done += n
        End While
        Return True
    End Function

    ''' <summary>Sends a tabular result (type 4), split into packets of PacketSize bytes.</summary>
    Private Sub Send(data As Byte())
        Dim max As Integer = PacketSize - 8
        Dim offset As Integer = 0
        Dim packetId As Integer = 1
        Do
            Dim n As Integer = Math.Min(max, data.Length - offset)
            Dim last As Boolean = offset + n >= data.Length
            Dim packet(n + 7) As Byte
            packet(0) = 4
            packet(1) = CByte(If(last, 1, 0))
            packet(2) = CByte((n + 8) >> 8)
            packet(3) = CByte((n + 8) And &HFF)
            packet(4) = CByte((spid >> 8) And &HFF)
            packet(5) = CByte(spid And &HFF)
            packet(6) = CByte(packetId And &HFF)
            Buffer.BlockCopy(data, offset, packet, 8, n)
            stream.Write(packet, 0, packet.Length)
            offset += n
            packetId += 1
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    ' ---- PRELOGIN and LOGIN7 ----

    Private Function PreloginResponse() As Byte()
        ' VERSION 11.0.2100, ENCRYPTION = NOT_SUP (2), INSTOPT = 0 (instance ok), MARS = 0
        Dim options As New List(Of KeyValuePair(Of Byte, Byte()))
        options.Add(New KeyValuePair(Of Byte, Byte())(0, New Byte() {11, 0, &H8, &H34, 0, 0}))
        options.Add(New KeyValuePair(Of Byte, Byte())(1, New Byte() {2}))
        options.Add(New KeyValuePair(Of Byte, Byte())(2, New Byte() {0}))
        options.Add(New KeyValuePair(Of Byte, Byte())(4, New Byte() {0}))
        Dim w As New TdsWriter
        Dim offset As Integer = options.Count * 5 + 1
        For Each o In options
            w.WriteByte(o.Key)
            w.WriteByte(CByte(offset >> 8)) : w.WriteByte(CByte(offset And &HFF))
            w.WriteByte(0) : w.WriteByte(CByte(o.Value.Length))
            offset += o.Value.Length
        Next
        w.WriteByte(&HFF)
        For Each o In options
            w.WriteBytes(o.Value)
        Next
        Return w.ToArray()
    End Function

    Private Function LoginResponse(login As Byte()) As Byte()
        ' The database asked for (ibDatabase at 68, cchDatabase at 70); user and password are not checked.
        Dim database As String = "TalbeRix"
        If login.Length >= 72 Then
            Dim ib As Integer = BitConverter.ToUInt16(login, 68)
            Dim cch As Integer = BitConverter.ToUInt16(login, 70)
            If cch > 0 AndAlso ib + cch * 2 <= login.Length Then database = Encoding.Unicode.GetString(login, ib, cch * 2)
        End If
        Dim w As New TdsWriter
        WriteEnvChange(w, 1, database, "master")
        ' The default collation: the client needs it to send varchar parameters.
        w.WriteByte(TokEnvChange)
        w.WriteUShort(1 + 1 + Collation.Length + 1)
        w.WriteByte(7)
        w.WriteByte(CByte(Collation.Length)) : w.WriteBytes(Collation)
        w.WriteByte(0)
        ' Both the new and old packet sizes are always announced as PacketSize, and Send always
        ' splits at that size. SQL Server instead adopts the packet size the client requested in
        ' LOGIN7.
        WriteEnvChange(w, 4, PacketSize.ToString(), PacketSize.ToString())
        ' LOGINACK: interface SQL, TDS 7.4, program name, version 11.0.2100
        w.WriteByte(TokLoginAck)
        w.WriteUShort(1 + 4 + 1 + ServerName.Length * 2 + 4)
        w.WriteByte(1)
        w.WriteBytes(New Byte() {&H74, 0, 0, 4})
        w.WriteBVarchar(ServerName)
        w.WriteBytes(New Byte() {11, 0, &H8, &H34})
        WriteDone(w, TokDone, 0, 0, 0)
        Return w.ToArray()
    End Function

    Private Shared Sub WriteEnvChange(w As TdsWriter, type As Byte, newValue As String, oldValue As String)
        w.WriteByte(TokEnvChange)
        w.WriteUShort(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2)
        w.WriteByte(type)
        w.WriteBVarchar(newValue)
        w.WriteBVarchar(oldValue)
    End Sub

    ' ---- RPC ----

    Private Class RpcCall
        Public Name As String
        Public Params As New List(Of ProcParam)
    End Class

    Private Function RpcResponse(payload As Byte()) As Byte()
        Dim calls As List(Of RpcCall)
        Try
            calls = ParseRpc(payload)
        Catch ex As Exception
            Return ErrorResponse(TokDoneProc, 50000, "The SQL Server stand-in cannot read this RPC request: " & ex.Message, "")
        End Try
        Dim w As New TdsWriter
        For i = 0 To calls.Count - 1
            Dim more As Integer = If(i < calls.Count - 1, DoneMore, 0)
            Dim c = calls(i)
            Dim result As ProcResult
            Try
                If c.Name Is Nothing Then Throw New ProcException(50000, "The SQL Server stand-in only runs stored procedures called by name.")
                result = db.Execute(c.Name, c.Params)
            Catch ex As Exception
                Dim number As Integer = If(TypeOf ex Is ProcException, CType(ex, ProcException).Number, 50000)
                WriteError(w, number, ex.Message, If(c.Name, ""))
                WriteDone(w, TokDoneProc, DoneError Or more, 0, 0)
                Continue For
            End Try
            For Each rs In result.ResultSets
                WriteResultSet(w, rs)
                WriteDone(w, TokDoneInProc, DoneCount Or DoneMore, CmdSelect, rs.Rows.Count)
            Next
            If result.RowsAffected >= 0 Then WriteDone(w, TokDoneInProc, DoneCount Or DoneMore, result.CurCmd, result.RowsAffected)
            ' The return status is always 0, whereas SQL Server sends the value the procedure
            ' returned.
            w.WriteByte(TokReturnStatus) : w.WriteInt(0)
            For ordinal = 0 To c.Params.Count - 1
                Dim prm = c.Params(ordinal)
                If prm.IsOutput Then WriteReturnValue(w, ordinal, prm)
            Next
            WriteDone(w, TokDoneProc, more, CmdExecute, 0)
        Next
        Return w.ToArray()
    End Function

    ''' <summary>ALL_HEADERS, then one or more calls (name or procedure id, option flags,
    ''' parameters) separated by the batch flag.</summary>
    Private Function ParseRpc(payload As Byte()) As List(Of RpcCall)
        Dim r As New TdsReader(payload)
        Dim headersLength As Long = r.ReadUInt32()
        If headersLength < 4 OrElse headersLength > payload.Length Then Throw New InvalidDataException("bad ALL_HEADERS length")
        r.Pos = CInt(headersLength)
        Dim calls As New List(Of RpcCall)
        Do
            Dim c As New RpcCall
            Dim nameLength As Integer = r.ReadUShort()
            If nameLength = &HFFFF Then
                r.ReadUShort() ' a well-known procedure id such as sp_executesql: not served
            Else
                c.Name = r.ReadChars(nameLength)
            End If
            r.ReadUShort() ' option flags
            While Not r.AtEnd AndAlso r.Peek() <> &HFF AndAlso r.Peek() <> &HFE AndAlso r.Peek() <> &H80
                c.Params.Add(ReadParam(r))
            End While
            calls.Add(c)
            If r.AtEnd Then Exit Do
            r.ReadByte() ' batch flag
        Loop Until r.AtEnd
        Return calls
    End Function

    Private Shared Function ReadParam(r As TdsReader) As ProcParam
        Dim p As New ProcParam
        p.Name = r.ReadBVarchar()
        p.IsOutput = (r.ReadByte() And 1) <> 0
        Dim typeStart As Integer = r.Pos
        Dim type As Integer = r.ReadByte()
        Dim lengthForm As Char ' F fixed, B byte length, U ushort length, P PLP, L long length
        Dim fixedLength As Integer = 0
        Dim scale As Integer = 0
        Select Case type
            Case &H30, &H32 : lengthForm = "F"c : fixedLength = 1 ' tinyint, bit
            Case &H34 : lengthForm = "F"c : fixedLength = 2 ' smallint
            Case &H38, &H3A, &H3B, &H7A : lengthForm = "F"c : fixedLength = 4 ' int, smalldatetime, real, smallmoney
            Case &H3C, &H3D, &H3E, &H7F : lengthForm = "F"c : fixedLength = 8 ' money, datetime, float, bigint
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24 ' intn, bitn, floatn, datetimen, moneyn, guid
                lengthForm = "B"c : r.ReadByte()
            Case &H6A, &H6C ' decimal, numeric
                lengthForm = "B"c : r.ReadByte() : r.ReadByte() : scale = r.ReadByte()
            Case &HA7, &HAF, &HE7, &HEF ' varchar, char, nvarchar, nchar
                lengthForm = If(r.ReadUShort() = &HFFFF, "P"c, "U"c) : r.ReadBytes(5)
            Case &HA5, &HAD ' varbinary, binary
                lengthForm = If(r.ReadUShort() = &HFFFF, "P"c, "U"c)
            Case &H22 ' image
                lengthForm = "L"c : r.ReadInt()
            Case &H23, &H63 ' text, ntext
                lengthForm = "L"c : r.ReadInt() : r.ReadBytes(5)
            Case Else
                ' Any type not listed above, such as date, time, datetime2, datetimeoffset, xml or
                ' a table-valued parameter, makes ParseRpc throw, so RpcResponse rejects the whole
                ' request. SQL Server accepts these types.
                Throw New InvalidDataException("parameter " & p.Name & " has TDS type 0x" & type.ToString("X2") & ", which the stand-in does not read")
        End Select
        p.TypeInfo = r.Slice(typeStart, r.Pos)

        Dim valueStart As Integer = r.Pos
        Dim data As Byte() = Nothing
        Select Case lengthForm
            Case "F"c
                data = r.ReadBytes(fixedLength)
            Case "B"c
                Dim n As Integer = r.ReadByte()
                If n > 0 Then data = r.ReadBytes(n)
            Case "U"c
                Dim n As Integer = r.ReadUShort()
                If n <> &HFFFF Then data = r.ReadBytes(n)
            Case "L"c
                Dim n As Integer = r.ReadInt()
                If n <> -1 Then data = r.ReadBytes(n)
            Case "P"c
                data = r.ReadPlp()
        End Select
        p.RawValue = r.Slice(valueStart, r.Pos)
        p.Value = If(data Is Nothing, DBNull.Value, Decode(type, data, scale))
        Return p
    End Function

    Private Shared Function Decode(type As Integer, b As Byte(), scale As Integer) As Object
        Select Case type
            Case &H30, &H34, &H38, &H7F, &H26
                Select Case b.Length
                    Case 1 : Return CInt(b(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(b, 0))
                    Case 4 : Return BitConverter.ToInt32(b, 0)
                    Case Else : Return BitConverter.ToInt64(b, 0)
                End Select
            Case &H32, &H68
                Return b(0) <> 0
            Case &H3B, &H3E, &H6D
                If b.Length = 4 Then Return CDbl(BitConverter.ToSingle(b, 0))
                Return BitConverter.ToDouble(b, 0)
            Case &H3A, &H3D, &H6F
                If b.Length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                Return New SqlTypes.SqlDateTime(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4)).Value
            Case &H3C, &H7A, &H6E
                If b.Length = 4 Then Return BitConverter.ToInt32(b, 0) / 10000D
                Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
            Case &H6A, &H6C
                Dim m(15) As Byte
                Buffer.BlockCopy(b, 1, m, 0, Math.Min(12, b.Length - 1))
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), b(0) = 0, CByte(scale))
            Case &H24
                Return New Guid(b)
            Case &HA7, &HAF, &H23
                Return Ansi.GetString(b)
            Case &HE7, &HEF, &H63
                Return Encoding.Unicode.GetString(b)
            Case Else
                Return b
        End Select
    End Function

    ' ---- tokens ----

    Private Shared Sub WriteResultSet(w As TdsWriter, rs As ResultSet)
        w.WriteByte(TokColMetadata)
        w.WriteUShort(rs.Columns.Count)
        For Each c In rs.Columns
            w.WriteInt(0)        ' user type
            w.WriteUShort(&H9)   ' nullable, updatable unknown
            Select Case c.Kind
                Case ColKind.Int : w.WriteByte(&H26) : w.WriteByte(4)
                Case ColKind.Bit : w.WriteByte(&H68) : w.WriteByte(1)
                Case ColKind.Dat : w.WriteByte(&H6F) : w.WriteByte(8)
                Case ColKind.Flt : w.WriteByte(&H6D) : w.WriteByte(8)
                Case ColKind.Bin : w.WriteByte(&HA5) : w.WriteUShort(&HFFFF)
                Case Else
                    w.WriteByte(&HA7) : w.WriteUShort(If(c.MaxLen > 0, c.MaxLen, &HFFFF)) : w.WriteBytes(Collation)
            End Select
            w.WriteBVarchar(c.Name)
        Next
        For Each row In rs.Rows
            w.WriteByte(TokRow)
            For i = 0 To rs.Columns.Count - 1
                WriteValue(w, rs.Columns(i), row(i))
            Next
        Next
    End Sub

    Private Shared Sub WriteValue(w As TdsWriter, c As ColumnDef, value As Object)
        Dim isNull As Boolean = value Is Nothing OrElse IsDBNull(value)
        Select Case c.Kind
            Case ColKind.Int
                If isNull Then w.WriteByte(0) Else w.WriteByte(4) : w.WriteInt(CInt(value))
            Case ColKind.Bit
                If isNull Then w.WriteByte(0) Else w.WriteByte(1) : w.WriteByte(If(CBool(value), CByte(1), CByte(0)))
            Case ColKind.Dat
                If isNull Then
                    w.WriteByte(0)
                Else
                    Dim d As New SqlTypes.SqlDateTime(CDate(value))
                    w.WriteByte(8) : w.WriteInt(d.DayTicks) : w.WriteInt(d.TimeTicks)
                End If
            Case ColKind.Flt
                If isNull Then w.WriteByte(0) Else w.WriteByte(8) : w.WriteDouble(CDbl(value))
            Case ColKind.Bin
                w.WritePlp(If(isNull, Nothing, CType(value, Byte())))
            Case Else
                Dim bytes As Byte() = If(isNull, Nothing, Ansi.GetBytes(CStr(value)))
                If c.MaxLen = 0 Then
                    w.WritePlp(bytes)
                ElseIf bytes Is Nothing Then
                    w.WriteUShort(&HFFFF)
                Else
                    Dim n As Integer = Math.Min(bytes.Length, c.MaxLen)
                    w.WriteUShort(n) : w.WriteBytes(bytes, n)
                End If
        End Select
    End Sub

    ''' <summary>An output parameter: @iErrorCode gets 0 (all ok), any other goes back as it came.</summary>
    Private Shared Sub WriteReturnValue(w As TdsWriter, ordinal As Integer, p As ProcParam)
        w.WriteByte(TokReturnValue)
        w.WriteUShort(ordinal)
        w.WriteBVarchar(p.Name)
        w.WriteByte(1)       ' output parameter
        w.WriteInt(0)        ' user type
        w.WriteUShort(&H9)   ' flags
        ' SQL Server sends back the value the procedure assigned to each output parameter. Here,
        ' every output parameter except @iErrorCode is written from TypeInfo and RawValue, which
        ' ReadParam copied from the request.
        If p.Name.TrimStart("@"c).Equals("iErrorCode", StringComparison.OrdinalIgnoreCase) Then
            w.WriteByte(&H26) : w.WriteByte(4) ' intn
            w.WriteByte(4) : w.WriteInt(0)
        Else
            w.WriteBytes(p.TypeInfo)
            w.WriteBytes(p.RawValue)
        End If
    End Sub

    Private Shared Sub WriteDone(w As TdsWriter, token As Byte, status As Integer, curCmd As Integer, rowCount As Long)
        w.WriteByte(token)
        w.WriteUShort(status)
        w.WriteUShort(curCmd)
        w.WriteLong(rowCount)
    End Sub

    Private Shared Sub WriteError(w As TdsWriter, number As Integer, message As String, procName As String)
        If message.Length > 4000 Then message = message.Substring(0, 4000)
        If procName.Length > 128 Then procName = procName.Substring(0, 128)
        w.WriteByte(TokError)
        w.WriteUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + ServerName.Length * 2 + 1 + procName.Length * 2 + 4)
        w.WriteInt(number)
        w.WriteByte(1)   ' state
        w.WriteByte(16)  ' class: an error the user can correct
        w.WriteUShort(message.Length) : w.WriteChars(message)
        w.WriteBVarchar(ServerName)
        w.WriteBVarchar(procName)
        w.WriteInt(1)    ' line
    End Sub

    Private Shared Function ErrorResponse(doneToken As Byte, number As Integer, message As String, procName As String) As Byte()
        Dim w As New TdsWriter
        WriteError(w, number, message, procName)
        WriteDone(w, doneToken, DoneError, 0, 0)
        Return w.ToArray()
    End Function

End Class

''' <summary>Little-endian reader over one TDS message.</summary>
Public Class TdsReader
    Private ReadOnly data As Byte()
    Public Pos As Integer

    Public Sub New(data As Byte())
        Me.data = data
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= data.Length
        End Get
    End Property

    Public Function Peek() As Integer
        Return data(Pos)
    End Function

    Private Sub Need(n As Long)
        If n < 0 OrElse Pos + n > data.Length Then Throw New InvalidDataException("the message ends too early")
    End Sub

    Public Function ReadByte() As Integer
        Need(1)
        Pos += 1
        Return data(Pos - 1)
    End Function

    Public Function ReadUShort() As Integer
        Need(2)
        Pos += 2
        Return BitConverter.ToUInt16(data, Pos - 2)
    End Function

    Public Function ReadInt() As Integer
        Need(4)
        Pos += 4
        Return BitConverter.ToInt32(data, Pos - 4)
    End Function

    Public Function ReadUInt32() As Long
        Need(4)
        Pos += 4
        Return BitConverter.ToUInt32(data, Pos - 4)
    End Function

    Public Function ReadBytes(n As Long) As Byte()
        Need(n)
        Dim b(CInt(n) - 1) As Byte
        Buffer.BlockCopy(data, Pos, b, 0, CInt(n))
        Pos += CInt(n)
        Return b
    End Function

    Public Function Slice(start As Integer, [end] As Integer) As Byte()
        Dim b([end] - start - 1) As Byte
        Buffer.BlockCopy(data, start, b, 0, b.Length)
        Return b
    End Function

    Public Function ReadChars(count As Integer) As String
        Return Encoding.Unicode.GetString(ReadBytes(count * 2))
    End Function

    Public Function ReadBVarchar() As String
        Return ReadChars(ReadByte())
    End Function

    ''' <summary>A PLP value: total length (all ones for NULL), then chunks up to a zero chunk.</summary>
    Public Function ReadPlp() As Byte()
        Need(8)
        Dim total As ULong = BitConverter.ToUInt64(data, Pos)
        Pos += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim result As New MemoryStream
        Do
            Dim chunk As Long = ReadUInt32()
            If chunk = 0 Then Exit Do
            result.Write(ReadBytes(chunk), 0, CInt(chunk))
        Loop
        Return result.ToArray()
    End Function
End Class

''' <summary>Little-endian writer of a token stream.</summary>
Public Class TdsWriter
    Private ReadOnly buffer As New MemoryStream

    Public Sub WriteByte(b As Byte)
        buffer.WriteByte(b)
    End Sub

    Public Sub WriteBytes(b As Byte())
        buffer.Write(b, 0, b.Length)
    End Sub

    Public Sub WriteBytes(b As Byte(), count As Integer)
        buffer.Write(b, 0, count)
    End Sub

    Public Sub WriteUShort(v As Integer)
        WriteBytes(BitConverter.GetBytes(CUShort(v And &HFFFF)))
    End Sub

    Public Sub WriteInt(v As Integer)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteLong(v As Long)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteDouble(v As Double)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteChars(s As String)
        WriteBytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub WriteBVarchar(s As String)
        WriteByte(CByte(s.Length))
        WriteChars(s)
    End Sub

    ''' <summary>A PLP value in one chunk; Nothing is NULL.</summary>
    Public Sub WritePlp(b As Byte())
        If b Is Nothing Then
            WriteLong(-1)
            Return
        End If
        WriteLong(b.Length)
        If b.Length > 0 Then
            WriteInt(b.Length)
            WriteBytes(b)
        End If
        WriteInt(0)
    End Sub

    Public Function ToArray() As Byte()
        Return buffer.ToArray()
    End Function
End Class
