' Stand-in for SQL Server: the TDS tokens that the listener reads and writes.
Imports System.IO
Imports System.Numerics
Imports System.Text
Imports Npgsql

Module Tds
    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Function PreloginReply() As Byte()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, MARS (off), then their data.
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        Dim options As Byte()() = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim tokens As Byte() = {0, 1, 2, 4}
        Dim offset As Integer = tokens.Length * 5 + 1
        For i As Integer = 0 To tokens.Length - 1
            w.Write(tokens(i))
            w.Write(CByte(offset >> 8)) : w.Write(CByte(offset And &HFF))
            w.Write(CByte(0)) : w.Write(CByte(options(i).Length))
            offset += options(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each o In options
            w.Write(o)
        Next
        Return ms.ToArray()
    End Function

    Public Function LoginReply() As Byte()
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        ' The database is always reported as telreren, whatever catalog LOGIN7 asked for; SQL
        ' Server switches to the requested database or refuses the login.
        EnvChange(w, 1, BVarchar("telreren"), BVarchar("master"))
        Dim ack As New MemoryStream()
        Dim a As New BinaryWriter(ack)
        a.Write(CByte(1))
        a.Write(New Byte() {&H74, 0, 0, 4})
        a.Write(BVarchar("SQL Server stand-in"))
        a.Write(New Byte() {15, 0, 7, 208})
        w.Write(CByte(&HAD)) : w.Write(CUShort(ack.Length)) : w.Write(ack.ToArray())
        ' Packet size is fixed at 4096 both ways, ignoring the size LOGIN7 requests, which SQL
        ' Server normally adopts.
        EnvChange(w, 4, BVarchar("4096"), BVarchar("4096"))
        Dim coll As New List(Of Byte) From {CByte(Collation.Length)}
        coll.AddRange(Collation)
        EnvChange(w, 7, coll.ToArray(), New Byte() {0})
        w.Write(Done(0, 0))
        Return ms.ToArray()
    End Function

    Private Sub EnvChange(w As BinaryWriter, kind As Byte, newValue As Byte(), oldValue As Byte())
        w.Write(CByte(&HE3))
        w.Write(CUShort(1 + newValue.Length + oldValue.Length))
        w.Write(kind) : w.Write(newValue) : w.Write(oldValue)
    End Sub

    Public Function BVarchar(s As String) As Byte()
        Dim l As New List(Of Byte) From {CByte(s.Length)}
        l.AddRange(Encoding.Unicode.GetBytes(s))
        Return l.ToArray()
    End Function

    Public Function Done(status As UShort, rows As Long) As Byte()
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        w.Write(CByte(&HFD)) : w.Write(status) : w.Write(CUShort(0)) : w.Write(rows)
        Return ms.ToArray()
    End Function

    ''' <summary>An ERROR token with the message, then DONE with the error bit.</summary>
    Public Function ErrorReply(message As String) As Byte()
        Dim body As New MemoryStream()
        Dim b As New BinaryWriter(body)
        b.Write(50000) : b.Write(CByte(1)) : b.Write(CByte(16))
        b.Write(CUShort(message.Length)) : b.Write(Encoding.Unicode.GetBytes(message))
        b.Write(BVarchar("localhost")) : b.Write(BVarchar("")) : b.Write(1)
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        w.Write(CByte(&HAA)) : w.Write(CUShort(body.Length)) : w.Write(body.ToArray())
        w.Write(Done(2, 0))
        Return ms.ToArray()
    End Function

    ''' <summary>A SQL batch: ALL_HEADERS, then the text in UTF-16.</summary>
    Public Function BatchText(msg As Byte()) As String
        Dim skip As Integer = BitConverter.ToInt32(msg, 0)
        Return Encoding.Unicode.GetString(msg, skip, msg.Length - skip)
    End Function

    ''' <summary>An RPC call of sp_executesql: its statement and its parameters by name.</summary>
    Public Function ReadRpc(msg As Byte(), ByRef sql As String) As List(Of NpgsqlParameter)
        Dim pos As Integer = BitConverter.ToInt32(msg, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(msg, pos) : pos += 2
        If nameLength = &HFFFF Then
            Dim procId As Integer = BitConverter.ToUInt16(msg, pos) : pos += 2
            If procId <> 10 Then Throw New NotSupportedException("Only sp_executesql is served, not procedure " & procId)
        Else
            ' A procedure named as text is skipped unread and served as sp_executesql, whatever
            ' its name; SQL Server runs the named procedure.
            pos += nameLength * 2
        End If
        pos += 2
        Dim pars As New List(Of NpgsqlParameter)
        Dim index As Integer = 0
        While pos < msg.Length
            Dim n As Integer = msg(pos) : pos += 1
            Dim name As String = Encoding.Unicode.GetString(msg, pos, n * 2).TrimStart("@"c) : pos += n * 2 + 1
            Dim value As Object = ReadValue(msg, pos)
            ' The second parameter, the declaration list, is dropped, so parameters take their
            ' types from the values alone; SQL Server types them by that list.
            If index = 0 Then
                sql = CStr(value)
            ElseIf index > 1 Then
                pars.Add(New NpgsqlParameter(name, If(value, DBNull.Value)))
            End If
            index += 1
        End While
        Return pars
    End Function

    ''' <summary>A parameter's TYPE_INFO and value; Nothing for NULL.</summary>
    Private Function ReadValue(msg As Byte(), ByRef pos As Integer) As Object
        Dim type As Byte = msg(pos) : pos += 1
        Select Case type
            Case &H26, &H68, &H6D, &H6F
                pos += 1
                Dim n As Integer = msg(pos) : pos += 1
                If n = 0 Then Return Nothing
                Dim at As Integer = pos
                pos += n
                Select Case type
                    Case &H26
                        If n = 1 Then Return CInt(msg(at))
                        If n = 2 Then Return CInt(BitConverter.ToInt16(msg, at))
                        If n = 4 Then Return BitConverter.ToInt32(msg, at)
                        Return BitConverter.ToInt64(msg, at)
                    Case &H68 : Return msg(at) <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(msg, at)), BitConverter.ToDouble(msg, at))
                    Case Else
                        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(msg, at)).AddMinutes(BitConverter.ToUInt16(msg, at + 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(msg, at)).AddMilliseconds(BitConverter.ToUInt32(msg, at + 4) * 10 / 3.0)
                End Select
            Case &H6A, &H6C
                pos += 2
                Dim scale As Integer = msg(pos) : pos += 1
                Dim n As Integer = msg(pos) : pos += 1
                If n = 0 Then Return Nothing
                Dim magnitude(n - 1) As Byte
                Array.Copy(msg, pos + 1, magnitude, 0, n - 1)
                Dim d As Decimal = CDec(New BigInteger(magnitude, isUnsigned:=True)) / CDec(BigInteger.Pow(10, scale))
                d = If(msg(pos) = 0, -d, d)
                pos += n
                Return d
            Case &H28
                Dim n As Integer = msg(pos) : pos += 1
                If n = 0 Then Return Nothing
                pos += 3
                Return DateTime.MinValue.AddDays(msg(pos - 3) + msg(pos - 2) * 256 + msg(pos - 1) * 65536)
            Case &HE7, &HEF, &HA7, &HAF
                Dim maxLength As Integer = BitConverter.ToUInt16(msg, pos) : pos += 7
                Dim text As Encoding = If(type = &HE7 OrElse type = &HEF, Encoding.Unicode, Encoding.Latin1)
                If maxLength = &HFFFF Then
                    ' PLP: total length, then chunks up to one of length 0.
                    Dim total As ULong = BitConverter.ToUInt64(msg, pos) : pos += 8
                    If total = ULong.MaxValue Then Return Nothing
                    Dim data As New MemoryStream()
                    Do
                        Dim chunk As Integer = BitConverter.ToInt32(msg, pos) : pos += 4
                        If chunk = 0 Then Exit Do
                        data.Write(msg, pos, chunk) : pos += chunk
                    Loop
                    Return text.GetString(data.ToArray())
                End If
                Dim length As Integer = BitConverter.ToUInt16(msg, pos) : pos += 2
                If length = &HFFFF Then Return Nothing
                pos += length
                Return text.GetString(msg, pos - length, length)
        End Select
        Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2") & " is not served")
    End Function
End Module
