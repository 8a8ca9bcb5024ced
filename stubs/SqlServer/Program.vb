' Stand-in for SQL Server: not the real product. A TDS listener on this machine that speaks the
' part of the protocol that System.Data.SqlClient sends (PRELOGIN without encryption, LOGIN7, SQL
' batches, RPC sp_executesql) and hands each batch to PostgreSQL through Npgsql.
' Arguments: the port to listen on, then the PostgreSQL connection string.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Npgsql

Module Program
    Private PgConnStr As String

    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 1433)
        PgConnStr = If(args.Length > 1, args(1), "Host=localhost;Database=telreren;Username=telreren;Password=telreren")
        PrepareDatabase()
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ''' <summary>SQL Server's isnull(a,b) and + between strings, defined in the database.</summary>
    Private Sub PrepareDatabase()
        Using pg As New NpgsqlConnection(PgConnStr)
            pg.Open()
            Using cmd As New NpgsqlCommand("create or replace function isnull(anycompatible, anycompatible) returns anycompatible language sql immutable as 'select coalesce($1,$2)';" &
                                           "do $$ begin create operator + (leftarg = text, rightarg = text, function = textcat); exception when duplicate_function then null; end $$;", pg)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub Serve(client As TcpClient)
        Try
            Using pg As New NpgsqlConnection(PgConnStr)
                Dim stream As NetworkStream = client.GetStream()
                pg.Open()
                Do
                    Dim msgType As Byte
                    Dim msg As Byte() = ReadMessage(stream, msgType)
                    If msg Is Nothing Then Exit Do
                    Select Case msgType
                        Case &H12 : Send(stream, Tds.PreloginReply())
                        ' LOGIN7 is not read, so any user name and password log in; SQL Server
                        ' checks them.
                        Case &H10 : Send(stream, Tds.LoginReply())
                        Case &H1 : Send(stream, Batch.Run(pg, Tds.BatchText(msg), Nothing))
                        Case &H3
                            Dim sql As String = Nothing
                            Dim pars As List(Of NpgsqlParameter) = Tds.ReadRpc(msg, sql)
                            Send(stream, Batch.Run(pg, sql, pars))
                        ' Attention gets DONE with its attention bit at once and cancels nothing,
                        ' since each batch has finished before the next message is read; SQL
                        ' Server cancels the running request.
                        Case &H6 : Send(stream, Tds.Done(&H20, 0))
                        ' Other requests, such as transaction manager ones, get a bare DONE and
                        ' are not carried out, unlike in SQL Server.
                        Case Else : Send(stream, Tds.Done(0, 0))
                    End Select
                Loop
            End Using
        Catch ex As IOException
        Catch ex As SocketException
        Finally
            client.Close()
        End Try
    End Sub

    ''' <summary>One client message: the payloads of its packets up to the one marked last.</summary>
    Private Function ReadMessage(stream As Stream, ByRef msgType As Byte) As Byte()
        Dim body As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFully(stream, header, 8) Then Return Nothing
            msgType = header(0)
            Dim length As Integer = header(2) * 256 + header(3) - 8
            Dim data(length - 1) As Byte
            If Not ReadFully(stream, data, length) Then Return Nothing
            body.Write(data, 0, length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadFully(stream As Stream, buffer As Byte(), count As Integer) As Boolean
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n <= 0 Then Return False
            done += n
        End While
        Return True
    End Function

    ''' <summary>Sends a reply as tabular-result packets of at most 4096 bytes.</summary>
    Private Sub Send(stream As Stream, payload As Byte())
        Const size As Integer = 4096 - 8
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim n As Integer = Math.Min(size, payload.Length - offset)
            Dim last As Boolean = offset + n >= payload.Length
            Dim packet(n + 7) As Byte
            packet(0) = &H4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((n + 8) >> 8)
            packet(3) = CByte((n + 8) And &HFF)
            packet(6) = packetId
            Array.Copy(payload, offset, packet, 8, n)
            stream.Write(packet, 0, packet.Length)
            packetId = CByte((packetId + 1) Mod 256)
            offset += n
            If last Then Exit Do
        Loop
    End Sub
End Module
