' Hands out the next voucher numbers, fills lookup lists and works out account balances and item
' average cost, all by building SQL text and running it through getdata on the company connection.
' The voucher-number functions read the highest vochno in glmast for a type and prefix, then add
' one to it, or start a new series when none exists. The balance functions add signed transaction
' amounts per account and then total them. Text values are quoted by doubling apostrophes, and
' only GetCostRate passes its values as @p0 to @p3 parameters. GetCtrlAccounts and GetGLBalance
' share the module field mQuery, and each overwrites it before use.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Text.RegularExpressions

Module GLModule
    Dim mstrPass As String

    Private mQuery As String
    ''' <summary>
    ''' Parameters of the same name in the voucher functions shadow this field, so inside those
    ''' functions mvochtype means the argument.
    ''' </summary>
    Dim mvochtype As String
    Dim mvochno As String
    ''' <summary>
    ''' The next voucher number for a branch, type and two-character prefix, read from the year
    ''' table that sYearTag selects. For example, prefix "24" with a current maximum of "24000041"
    ''' gives Val 24000041 + 1, formatted as "24000042".
    ''' </summary>
    Public Function ChckGLVno(ByVal mbrancode As Double, ByVal mvochtype As String, ByVal mvochpref As String) As String
        Dim qry As String
        Dim dt As DataTable
        qry = "select max(vochno) as MaxVochno "
        qry &= "from glmast" & sYearTag & " "
        qry &= "where brancode=" & mbrancode & " "
        qry &= "and vochtype='" & Replace(mvochtype, "'", "''") & "' "
        qry &= "and left(vochno,2)='" + Replace(mvochpref, "'", "''") + "' "
        dt = getdata(DBFunctions.dsnCompType, dsnCompStr, qry)
        ' MAX without GROUP BY returns one row, so a type and prefix with no vouchers arrive here
        ' as DBNull rather than as zero rows.
        If dt.Rows.Count >= 1 Then
            If IsDBNull(dt.Rows(0)("MaxVochno")) Then
                Return mvochpref + "000001"
            Else
                Return Format(Val(dt.Rows(0)("maxvochno")) + 1, "00000000")
            End If
        Else
            Return mvochpref + "000001"
        End If
    End Function

    ''' <summary>
    ''' The stored key is the unit prefix, a dash and the voucher prefix, and the left(vochno,5)
    ''' test assumes they span five characters. For example, unit "01" and prefix "23" with a
    ''' maximum of "01-23000041" gives Mid "23000041", then 23000042, returning "01-23000042".
    ''' </summary>
    Public Function ChckOEVno(ByVal mbrancode As Double, ByVal mvochtype As String, ByVal mvochpref As String, ByVal msunitpref As String) As String
        Dim qry As String
        Dim dt As DataTable
        qry = "select max(vochno) as MaxVochno "
        qry &= "from glmast" & sYearTag & " "
        qry &= "where brancode=" & mbrancode & " "
        qry &= "and vochtype='" & Replace(mvochtype, "'", "''") & "' "
        qry &= "and left(vochno,5)='" & Replace(msunitpref, "'", "''") + "-" + Replace(mvochpref, "'", "''") & "' "
        dt = getdata(DBFunctions.dsnCompType, dsnCompStr, qry)
        If dt.Rows.Count >= 1 Then
            If IsDBNull(dt.Rows(0)("MaxVochno")) Then
                Return msunitpref + "-" + mvochpref + "000001"
            Else
                ' The next number is parsed from the fourth character onward of the current
                ' maximum and padded to eight digits, so a prefix's leading zero stays.
                Return msunitpref + "-" + Format(Val(Mid(dt.Rows(0)("maxvochno"), 4)) + 1, "00000000")
            End If
        Else
            Return msunitpref + "-" + mvochpref & "000001"
        End If
    End Function

    ''' <summary>
    ''' Works like ChckOEVno, but the key spans eight characters. With a five-character unit such as
    ''' "00001" and prefix "24", a maximum of "00001-24000009" gives Mid "24000009", then 24000010,
    ''' returning "00001-24000010".
    ''' </summary>
    Public Function ChckSRTVno(ByVal mbrancode As Double, ByVal mvochtype As String, ByVal mvochpref As String, ByVal msunitpref As String) As String
        Dim qry As String
        Dim dt As DataTable
        qry = "select max(vochno) as MaxVochno "
        qry &= "from glmast" & sYearTag & " "
        qry &= "where brancode=" & mbrancode & " "
        qry &= "and vochtype='" & Replace(mvochtype, "'", "''") & "' "
        qry &= "and left(vochno,8)='" & Replace(msunitpref, "'", "''") + "-" + Replace(mvochpref, "'", "''") & "' "
        dt = getdata(DBFunctions.dsnCompType, dsnCompStr, qry)
        If dt.Rows.Count >= 1 Then
            If IsDBNull(dt.Rows(0)("MaxVochno")) Then
                Return msunitpref + "-" + mvochpref + "000001"
            Else
                ' The next number is parsed from the seventh character onward of the current
                ' maximum and padded to eight digits, so a prefix's leading zero stays.
                Return msunitpref + "-" + Format(Val(Mid(dt.Rows(0)("maxvochno"), 7)) + 1, "00000000")
            End If
        Else
            Return msunitpref + "-" + mvochpref & "000001"
        End If
    End Function

    ''' <summary>
    ''' Lookup lists leave out rows whose iscancel is positive and are sorted by description for
    ''' display.
    ''' </summary>
    Public Function GetSalesUnits() As DataTable
        Return getdata(DBFunctions.dsnCompType, dsnCompStr, "select sunitcode,sunitdesc from glsalesunits where (iscancel is null or iscancel<=0) order by sunitdesc")
    End Function

    Public Function GetLocations() As DataTable
        Return getdata(DBFunctions.dsnCompType, dsnCompStr, "select locacode,locadesc from icloca where (iscancel is null or iscancel<=0) order by locadesc")
    End Function

    Public Function GetSalePersons() As DataTable
        Return getdata(DBFunctions.dsnCompType, dsnCompStr, "select acctcode,acctdesc from glsalepersons where (iscancel is null or iscancel<=0) order by acctdesc")
    End Function

    ''' <summary>
    ''' The item's average cost: the cost value of its stock lines in the branch over their
    ''' quantity, the given document left out; 0 when there is no quantity.
    ''' </summary>
    Public Function GetCostRate(ByVal mbrancode As Double, ByVal mitemcode As Double, ByVal mvochtype As String, ByVal mvochno As String) As Double
        Dim qry As String
        Dim dt As DataTable
        ' Debits minus credits are summed for both value and quantity, with null columns counted
        ' as 0. For example, lines of 1000 for 10 units and 500 for 5 units give 1500 and 15,
        ' which go to calcDiv.
        qry = "select sum(isnull(dramount,0)-isnull(cramount,0)) as costamnt,sum(isnull(drqty,0)-isnull(crqty,0)) as costqty "
        qry &= "from ictran" & sYearTag & " where (iscancel is null or iscancel<=0) and stcktran=1 "
        ' The voucher being edited is left out so that its own lines do not feed back into the
        ' rate it is being priced with.
        qry &= "and brancode=@p0 and itemcode=@p1 and not(vochtype=@p2 and vochno=@p3)"
        dt = getdata(DBFunctions.dsnCompType, dsnCompStr, qry, mbrancode, mitemcode, mvochtype, mvochno)
        ' When no stock lines match, the sums come back null, and the function returns 0 without
        ' calling calcDiv.
        If dt.Rows.Count <= 0 OrElse IsDBNull(dt.Rows(0)("costqty")) Then Return 0
        Return calcDiv(Val(dt.Rows(0)("costamnt")), Val(dt.Rows(0)("costqty")))
    End Function

    ''' <summary>
    ''' Only detail accounts (ctrldetl=1) that are not cancelled are listed.
    ''' </summary>
    Public Function GetLevels() As DataTable
        Return getdata(DBFunctions.dsnCompType, dsnCompStr, "select acctcode,acctdesc from glaccts where ctrldetl=1 and (iscancel is null or iscancel<=0) order by acctdesc")
    End Function

    Public Function GetAcctGroup() As DataTable
        Return getdata(DBFunctions.dsnCompType, dsnCompStr, "select acctgroup from glacctgroup order by acctgroup")
    End Function

    Public Function GetAcctType() As DataTable
        Return getdata(DBFunctions.dsnCompType, dsnCompStr, "select AcctType from glAcctType order by accttype")
    End Function

    Public Function GetCtrlAccounts(ByVal ctrlcode As Object) As DataTable
        ' A blank code lists every detail account; otherwise only accounts whose code starts with
        ' the given two characters are listed.
        If Len(Trim(ctrlcode)) <= 0 Then
            mQuery = "select acctdesc,acctcode from glaccts where ctrldetl=1 order by acctdesc"
        Else
            mQuery = "select acctdesc,acctcode from glaccts where ctrldetl=1 and left(acctcode,2)='" & Replace(Convert.ToString(ctrlcode), "'", "''") & "' order by acctdesc"
        End If
        Return getdata(DBFunctions.dsnCompType, dsnCompStr, mQuery)
    End Function

    ''' <summary>
    ''' Balance is each account's opening amount plus its transactions, where a 'D' row adds its
    ''' amount and any other drcrtype subtracts it. With a blank account code, every account's
    ''' balance is totalled.
    ''' </summary>
    Public Function GetAcctBal(ByVal m_acctcode As String, ByVal m_excldoc As String) As Decimal
        Dim dt As DataTable
        Dim mQuery As String = ""
        mQuery = "select sum(dt.closamnt) as closamnt "
        mQuery &= "from ("
        mQuery &= "select a.acctcode,a.acctdesc,a.openamnt as closamnt "
        mQuery &= "from glaccts a "
        mQuery &= "where (a.iscancel is null or a.iscancel<=0) "
        If Len(Trim(m_acctcode)) <> 0 Then
            ' A BETWEEN with the same value at both ends matches that one account code exactly.
            mQuery &= "and a.acctcode between '" & Replace(m_acctcode, "'", "''") & "' and '" & Replace(m_acctcode, "'", "''") & "' "
        End If
        mQuery &= "union all "
        mQuery &= "select a.acctcode,b.acctdesc,"
        mQuery &= "sum(a.amount*case a.drcrtype when 'D' then 1 else -1 end) "
        mQuery &= "from gltran a "
        mQuery &= "left join glaccts b on b.acctcode=a.acctcode "
        mQuery &= "where (a.iscancel is null or a.iscancel<=0) "
        If Len(Trim(m_acctcode)) <> 0 Then
            mQuery &= "and a.acctcode between '" & Replace(m_acctcode, "'", "''") & "' and '" & Replace(m_acctcode, "'", "''") & "' "
        End If
        If Len(Trim(m_excldoc)) <> 0 Then
            ' The excluded document is matched against vochtype and vochno joined together, so a
            ' value such as "JV24000001" leaves out one voucher.
            mQuery &= "and a.vochtype+a.vochno not in('" & Replace(m_excldoc, "'", "''") & "') "
        End If
        mQuery &= "group by a.acctcode,b.acctdesc "
        mQuery &= ") dt "
        dt = getdata(DBFunctions.dsnCompType, dsnCompStr, mQuery)
        If dt.Rows.Count <= 0 Then
            Return 0
        Else
            ' SUM over no rows gives null, which is returned as 0.
            If IsDBNull(dt.Rows(0)("closamnt")) Then
                Return 0
            Else
                Return Val(dt.Rows(0)("closamnt"))
            End If
        End If
    End Function

    ''' <summary>
    ''' Unlike GetAcctBal, this adds no opening amount and takes each row's sign from the drcrsign
    ''' column; a missing account returns 0.
    ''' </summary>
    Public Function GetGLBalance(ByVal m_glcode) As Double
        Dim dt As DataTable
        Dim mbalance As Double = 0

        mQuery = "select sum(dt.closamnt) as closamnt "
        mQuery &= "from ("
        mQuery &= "select a.acctcode,b.acctdesc,"
        mQuery &= "sum(isnull(a.amount,0)*a.drcrsign) as closamnt "
        mQuery &= "from gltran a "
        mQuery &= "left join glaccts b on b.acctcode=a.acctcode "
        mQuery &= "where (a.iscancel is null or a.iscancel<=0) and a.acctcode='" & Replace(Convert.ToString(m_glcode), "'", "''") & "' "
        mQuery &= "group by a.acctcode,b.acctdesc "
        mQuery &= ") dt "
        dt = getdata(DBFunctions.dsnCompType, dsnCompStr, mQuery)
        If dt.Rows.Count >= 1 Then
            If IsDBNull(dt.Rows(0)("closamnt")) Then
            Else
                mbalance = Val(dt.Rows(0)("closamnt"))
            End If
        End If
        Return mbalance
    End Function

    ''' <summary>
    ''' Date-based series in the untagged glmast table, keyed by the "yyMM" prefix. For example, a
    ''' March 2024 date gives "2403", so the first voucher is "24030001", and a maximum of
    ''' "24030017" yields "24030018".
    ''' </summary>
    Public Function ChckGLVno(ByVal mvochdate As Object, ByVal mvochtype As Object) As String
        Dim qry As String
        Dim dt As DataTable
        qry = "select max(vochno) as MaxVochno "
        qry &= "from glmast "
        qry &= "where vochtype='" & Replace(Convert.ToString(mvochtype), "'", "''") & "' "
        qry &= "and left(vochno,4)='" & Format(mvochdate, "yyMM") & "' "
        dt = getdata(DBFunctions.dsnCompType, dsnCompStr, qry)
        If dt.Rows.Count >= 1 Then
            If IsDBNull(dt.Rows(0)("MaxVochno")) Then
                Return Format(mvochdate, "yyMM") + "0001"
            Else
                Return Format(Val(dt.Rows(0)("maxvochno")) + 1, "00000000")
            End If
        Else
            ' This branch is reached only if the query returns no row at all, and it yields eight
            ' zeros instead of a dated number.
            Return "00000000"
        End If
    End Function

End Module
