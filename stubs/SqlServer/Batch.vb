' Stand-in for SQL Server: runs a batch on PostgreSQL and writes its results as TDS tokens.
Imports System.IO
Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Module Batch
    Private ReadOnly TopClause As New Regex("\bselect\s+top\s+(\d+)\s+", RegexOptions.IgnoreCase)

    ''' <summary>Every result set with its rows, the row counts, or the failing statement's message.</summary>
    Public Function Run(pg As NpgsqlConnection, sql As String, pars As List(Of NpgsqlParameter)) As Byte()
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        Try
            ' Any T-SQL other than top goes to PostgreSQL unchanged, so it runs only where
            ' PostgreSQL accepts the same syntax.
            Using cmd As New NpgsqlCommand(Translate(sql), pg)
                If pars IsNot Nothing Then cmd.Parameters.AddRange(pars.ToArray())
                Using rd As NpgsqlDataReader = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then WriteResult(w, rd, sql)
                    Loop While rd.NextResult()
                    w.Write(Tds.Done(&H10, Math.Max(rd.RecordsAffected, 0)))
                End Using
            End Using
        Catch ex As PostgresException
            w.Write(Tds.ErrorReply(ex.MessageText))
        Catch ex As Exception
            w.Write(Tds.ErrorReply(ex.Message))
        End Try
        Return ms.ToArray()
    End Function

    ''' <summary>SQL Server's "select top n ..." as "select ... limit n" at the end of that select.</summary>
    Public Function Translate(sql As String) As String
        ' Only top followed by a plain number is recognised, and top (n), which SQL Server
        ' accepts, is passed on as written.
        Dim m As Match = TopClause.Match(sql)
        While m.Success
            Dim i As Integer = m.Index + m.Length
            Dim depth As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                If c = "'"c Then
                    i = sql.IndexOf("'"c, i + 1)
                    If i < 0 Then i = sql.Length
                ElseIf c = "("c Then
                    depth += 1
                ElseIf c = ")"c Then
                    If depth = 0 Then Exit While
                    depth -= 1
                ElseIf c = ";"c AndAlso depth = 0 Then
                    Exit While
                End If
                i += 1
            End While
            sql = sql.Substring(0, m.Index) & "select " & sql.Substring(m.Index + m.Length, i - m.Index - m.Length).TrimEnd() & " limit " & m.Groups(1).Value & " " & sql.Substring(i)
            m = TopClause.Match(sql)
        End While
        Return sql
    End Function

    ''' <summary>A result column named as the batch spells it: PostgreSQL gives it in lower case.</summary>
    Private Function Spelling(name As String, sql As String) As String
        ' The spelling is recovered by searching the batch text. A column whose name appears
        ' nowhere in it keeps the name PostgreSQL gives, where SQL Server would return the stored
        ' spelling.
        Dim m As Match = Regex.Match(sql, "\bas\s+(" & Regex.Escape(name) & ")\b", RegexOptions.IgnoreCase)
        If Not m.Success Then m = Regex.Match(sql, "(?<![\w@])(" & Regex.Escape(name) & ")(?!\w)", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, name)
    End Function

    Private Enum Kind
        Int4
        Int8
        Bit
        Float
        Dec
        DateOnly
        Stamp
        Text
    End Enum

    Private Function KindOf(rd As NpgsqlDataReader, i As Integer) As Kind
        Dim t As Type = rd.GetFieldType(i)
        ' Smallint and tinyint columns are sent as 4-byte int, and real (Single) columns as 8-byte
        ' float, where SQL Server keeps their smaller sizes.
        If t Is GetType(Short) OrElse t Is GetType(Integer) OrElse t Is GetType(Byte) Then Return Kind.Int4
        If t Is GetType(Long) Then Return Kind.Int8
        If t Is GetType(Boolean) Then Return Kind.Bit
        If t Is GetType(Double) OrElse t Is GetType(Single) Then Return Kind.Float
        If t Is GetType(Decimal) Then Return Kind.Dec
        If t Is GetType(Date) OrElse t Is GetType(System.DateOnly) Then Return If(rd.GetDataTypeName(i) = "date", Kind.DateOnly, Kind.Stamp)
        Return Kind.Text
    End Function

    Private Function ScaleOf(d As Decimal) As Integer
        Return (Decimal.GetBits(d)(3) >> 16) And &HFF
    End Function

    Private Sub WriteResult(w As BinaryWriter, rd As NpgsqlDataReader, sql As String)
        Dim n As Integer = rd.FieldCount
        Dim kinds(n - 1) As Kind
        Dim scales(n - 1) As Integer
        Dim rows As New List(Of Object())
        For i As Integer = 0 To n - 1
            kinds(i) = KindOf(rd, i)
        Next
        While rd.Read()
            Dim values(n - 1) As Object
            For i As Integer = 0 To n - 1
                values(i) = If(rd.IsDBNull(i), Nothing, rd.GetValue(i))
                If kinds(i) = Kind.Dec AndAlso values(i) IsNot Nothing Then scales(i) = Math.Max(scales(i), ScaleOf(CDec(values(i))))
            Next
            rows.Add(values)
        End While
        ' COLMETADATA
        w.Write(CByte(&H81)) : w.Write(CUShort(n))
        For i As Integer = 0 To n - 1
            w.Write(0) : w.Write(CUShort(1))
            Select Case kinds(i)
                Case Kind.Int4 : w.Write(New Byte() {&H26, 4})
                Case Kind.Int8 : w.Write(New Byte() {&H26, 8})
                Case Kind.Bit : w.Write(New Byte() {&H68, 1})
                Case Kind.Float : w.Write(New Byte() {&H6D, 8})
                ' Precision is always 38 and scale is the largest found among the rows, whereas
                ' SQL Server reports the column's declared precision and scale.
                Case Kind.Dec : w.Write(New Byte() {&H6A, 17, 38, CByte(scales(i))})
                Case Kind.DateOnly : w.Write(CByte(&H28))
                Case Kind.Stamp : w.Write(New Byte() {&H6F, 8})
                Case Else
                    w.Write(CByte(&HE7)) : w.Write(CUShort(8000)) : w.Write(New Byte() {&H9, &H4, &HD0, &H0, &H34})
            End Select
            w.Write(Tds.BVarchar(Spelling(rd.GetName(i), sql)))
        Next
        For Each values In rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To n - 1
                WriteValue(w, kinds(i), scales(i), values(i))
            Next
        Next
        w.Write(Tds.Done(&H11, rows.Count))
    End Sub

    Private Sub WriteValue(w As BinaryWriter, k As Kind, scale As Integer, v As Object)
        If v Is Nothing Then
            w.Write(If(k = Kind.Text, New Byte() {&HFF, &HFF}, New Byte() {0}))
            Return
        End If
        Select Case k
            Case Kind.Int4 : w.Write(CByte(4)) : w.Write(Convert.ToInt32(v))
            Case Kind.Int8 : w.Write(CByte(8)) : w.Write(Convert.ToInt64(v))
            Case Kind.Bit : w.Write(CByte(1)) : w.Write(If(CBool(v), CByte(1), CByte(0)))
            Case Kind.Float : w.Write(CByte(8)) : w.Write(Convert.ToDouble(v))
            Case Kind.Dec
                Dim d As Decimal = CDec(v)
                Dim bits As Integer() = Decimal.GetBits(d)
                Dim mantissa As New BigInteger(CUInt(bits(0)) + (CULng(CUInt(bits(1))) << 32))
                mantissa += New BigInteger(CUInt(bits(2))) << 64
                mantissa *= BigInteger.Pow(10, scale - ScaleOf(d))
                Dim bytes(15) As Byte
                Dim raw As Byte() = mantissa.ToByteArray(isUnsigned:=True)
                Array.Copy(raw, bytes, Math.Min(16, raw.Length))
                w.Write(CByte(17)) : w.Write(If(d < 0, CByte(0), CByte(1))) : w.Write(bytes)
            Case Kind.DateOnly
                Dim day As Date = If(TypeOf v Is System.DateOnly, CType(v, System.DateOnly).ToDateTime(TimeOnly.MinValue), CDate(v))
                Dim days As Integer = (day.Date - Date.MinValue).Days
                w.Write(CByte(3)) : w.Write(CByte(days And &HFF)) : w.Write(CByte((days >> 8) And &HFF)) : w.Write(CByte(days >> 16))
            Case Kind.Stamp
                Dim t As Date = CDate(v)
                w.Write(CByte(8)) : w.Write((t.Date - New Date(1900, 1, 1)).Days) : w.Write(CUInt(t.TimeOfDay.TotalMilliseconds * 3 / 10))
            Case Else
                Dim s As String = Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
                ' Text beyond 4000 characters is cut off, where SQL Server would send a longer
                ' nvarchar(max) value whole.
                If s.Length > 4000 Then s = s.Substring(0, 4000)
                w.Write(CUShort(s.Length * 2)) : w.Write(Encoding.Unicode.GetBytes(s))
        End Select
    End Sub
End Module
