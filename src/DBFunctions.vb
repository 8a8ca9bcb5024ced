Imports System.Data.SqlClient

''' <summary>
''' The company database, reached through SqlClient. Values for new SQL go as parameters @p0,
''' @p1 ... in the order they are given.
''' </summary>
Public Module DBFunctions
    Public dsnCompType As String = ""
    Public dsnCompStr As String = ""

    Private Function NewCommand(ByVal conn As SqlConnection, ByVal sql As String, ByVal args() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sql, conn)
        For i As Integer = 0 To args.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
        Next
        Return cmd
    End Function

    ''' <summary>The rows the query returns; an empty table when it fails, after the server's message is shown.</summary>
    Public Function getdata(ByVal mType As String, ByVal mConnStr As String, ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
        Dim dt As New DataTable
        Try
            Using conn As New SqlConnection(mConnStr)
                conn.Open()
                Using da As New SqlDataAdapter(NewCommand(conn, sql, args))
                    da.Fill(dt)
                End Using
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return dt
    End Function

    ''' <summary>Runs the statements; "" when they succeed, else the server's message.</summary>
    Public Function exec_sql(ByVal mType As String, ByVal mConnStr As String, ByVal sql As String, ByVal ParamArray args() As Object) As String
        Try
            Using conn As New SqlConnection(mConnStr)
                conn.Open()
                NewCommand(conn, sql, args).ExecuteNonQuery()
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>The first column of the first row as text; "" when there is none or it is NULL.</summary>
    Public Function getitem(ByVal mType As String, ByVal mConnStr As String, ByVal sql As String, ByVal ParamArray args() As Object) As String
        Dim dt As DataTable = getdata(mType, mConnStr, sql, args)
        If dt.Rows.Count <= 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return ""
        Return Convert.ToString(dt.Rows(0)(0))
    End Function

    ''' <summary>Whether the table holds a row that meets the condition.</summary>
    Public Function check_tranexist(ByVal mType As String, ByVal mConnStr As String, ByVal mTable As String, ByVal mWhere As String) As Boolean
        Return Val(getitem(mType, mConnStr, "select count(*) from " & mTable & " where " & mWhere)) > 0
    End Function

    Public Function calcDiv(ByVal a As Double, ByVal b As Double) As Double
        If b = 0 Then Return 0
        Return a / b
    End Function
End Module
