' Keeps the running totals of a sales returns grid, shows stock per branch and location for the
' current item, validates the party account and prints the saved voucher through one of several
' Crystal Reports layouts. Grid rows flow through RefrTotal into the total boxes, and editing the
' invoice discount or cartage boxes runs RefrTotal again. Queries are built as text in the shared
' mQuery and run with getdata or getitem against dsnCompType and dsnCompStr, with year-dependent
' table names suffixed by sYearTag. Handlers that change codes or totals do nothing unless AddMode
' has reached vbNull.
Imports System.Data.SqlClient
Imports CrysRepoModule
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports MySql.Data

Partial Public Class OEUpdtSRT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by RefrTotal, which counts one per grid row, so it holds the row count from the
    ''' last recalculation.
    ''' </summary>
    Dim mtranno As Integer
    ''' <summary>
    ''' Each total is built by reading the box's own text back through Val and adding the cell
    ''' value, so the boxes must be reset to zero first. Worked example: amount 1000, discount 100
    ''' and tax 170 give a gross net of 1070; with an invoice discount of 54 and cartage of 20,
    ''' tnetamnt becomes 1016 and nnetamnt 1036.
    ''' </summary>
    Private Sub RefrTotal()
        ' A cell that fails to convert, or a missing column, skips only that statement, so totals
        ' can come out partial instead of raising an error.
        On Error Resume Next
        tqty.Text = 0 : tamount.Text = 0 : tdiscamnt.Text = 0 : tstaxamnt.Text = 0 : gnetamnt.Text = 0
        mtranno = 0
        For I As Integer = 0 To DataGridView1.Rows.Count - 1
            mtranno = mtranno + 1
            ' Val turns blank or non-numeric cell values into 0, so empty rows add nothing.
            tqty.Text = Val(tqty.Text) + Val(DataGridView1.Rows(I).Cells("qty").Value)
            tamount.Text = Val(tamount.Text) + Val(DataGridView1.Rows(I).Cells("amount").Value)
            tdiscamnt.Text = Val(tdiscamnt.Text) + Val(DataGridView1.Rows(I).Cells("discamnt").Value)
            tstaxamnt.Text = Val(tstaxamnt.Text) + Val(DataGridView1.Rows(I).Cells("staxamnt").Value)
        Next I
        ' Gross net is amount less line discount plus sales tax. It is the base for the
        ' invoice-level discount below.
        gnetamnt.Text = Val(tamount.Text) - Val(tdiscamnt.Text) + Val(tstaxamnt.Text)

        ' With a zero percentage the typed invdisca is kept as entered. Any other percentage
        ' overwrites it, rounded to whole units. The assignment raises invdisca's TextChanged,
        ' which runs RefrTotal again with the same inputs and so the same result.
        If Not Val(invdiscp.Text) = 0 Then
            invdisca.Text = Math.Round(Val(gnetamnt.Text) * calcDiv(Val(invdiscp.Text), 100), 0)
        End If
        tnetamnt.Text = Val(gnetamnt.Text) - Val(invdisca.Text)
        nnetamnt.Text = Val(tnetamnt.Text) + Val(cartamnt.Text)
        On Error GoTo 0
    End Sub
    Private Sub cartamnt_TextChanged(sender As Object, e As EventArgs) Handles cartamnt.TextChanged
        ' Handlers that check AddMode below vbNull do nothing while a record is only being viewed
        ' or loaded. Filling controls therefore does not recalculate totals or overwrite codes.
        If AddMode < vbNull Then Exit Sub
        RefrTotal()
    End Sub
    Private Sub sperdesc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles sperdesc.SelectedIndexChanged
        If AddMode < vbNull Then Exit Sub
        ' Copies the bound value of the chosen salesperson into the code box, which is what gets
        ' stored.
        spercode.Text = sperdesc.SelectedValue
    End Sub
    Private Sub ExitToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem2.Click
        Me.Close()
    End Sub
    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns the signed stock (qty times drcrsign) of one item at one location up to the voucher
    ''' date. Lines of the voucher now on screen are left out, so an edited document does not count
    ''' its own quantities. The result is 0 when nothing matches.
    ''' </summary>
    Private Function GetStock(ByVal mitemcode As Decimal, ByVal mlocacode As Decimal) As Double
        Dim dttmp As DataTable

        GetStock = 0
        mQuery = "select sum(isnull(a.qty,0)*isnull(a.drcrsign,0)) as costqty "
        mQuery = mQuery + "from ictran" & sYearTag & " a "
        mQuery = mQuery + "where (a.iscancel is null or a.iscancel<=0) and a.stcktran=1 and a.itemcode=" & mitemcode & " "
        mQuery = mQuery + "and a.locacode=" & mlocacode & " "
        mQuery = mQuery + "and a.vochdate<='" & Format(vochdate.Value, sDtQuery) & "' "
        mQuery = mQuery + "and not(a.brancode=" & Val(brancode.Text) & " and a.vochtype='" & Replace(vochtype.Text, "'", "''") & "' and a.vochno='" & Replace(vochno.Text, "'", "''") & "') "

        dttmp = getdata(dsnCompType, dsnCompStr, mQuery)

        ' An aggregate without GROUP BY gives a single row, whose sum is NULL when no transactions
        ' match. That NULL is skipped and leaves the result at 0.
        For J As Integer = 0 To dttmp.Rows.Count - 1
            If IsDBNull(dttmp.Rows(J).Item("costqty")) Then
                Continue For
            End If
            GetStock = Val(dttmp.Rows(J).Item("costqty"))
        Next
    End Function
    ''' <summary>
    ''' Fills GridStock with the stock of every branch and location for the item up to the voucher
    ''' date, then puts the figure for the current branch and location into stockqty. Unlike
    ''' GetStock, this count includes the current voucher's own lines. Afterwards it loads the
    ''' item's pack size and units.
    ''' </summary>
    Private Sub ShowStock()
        Dim dt1 As DataTable
        Dim dt As DataTable

        mQuery = "select a.brancode,a.locacode,b.LocaDesc as StoreName,sum(isnull(a.qty,0)*isnull(a.drcrsign,0)) as Stock "
        mQuery = mQuery & "from (ictran" & sYearTag & " a left join icloca b on b.locacode=a.locacode) "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and a.stcktran=1 and a.itemcode=" & Val(itemcode.Text) & " "
        mQuery = mQuery & "and a.vochdate<='" & Format(vochdate.Value, sDtQuery) & "' "
        mQuery = mQuery + "group by a.brancode,a.locacode,b.locadesc order by a.brancode,a.locacode "
        dt1 = getdata(dsnCompType, dsnCompStr, mQuery)
        GridStock.DataSource = dt1
        GridStock.Refresh()
        With GridStock
            .Columns("brancode").Visible = False
            .Columns("locacode").Visible = False
            .Columns("StoreName").Width = 150
            .Columns("Stock").Width = 100
        End With


        stockqty.Text = 0
        ' Only a row matching both the current branch and the current location sets stockqty. With
        ' no match it stays 0.
        For J As Integer = 0 To dt1.Rows.Count - 1
            If dt1.Rows(J).Item("brancode") = brancode.Text And dt1.Rows(J).Item("locacode") = locacode.Text Then
                If IsDBNull(dt1.Rows(J).Item("Stock")) Then Continue For
                stockqty.Text = Val(dt1.Rows(J).Item("Stock"))
            End If
        Next


        mQuery = "Select a.* "
        mQuery = mQuery & "from icitems" & sYearTag & " a "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) "
        mQuery = mQuery & "and (a.inactive is null or a.inactive<=0) "
        mQuery = mQuery & "and a.itemcode=" & Val(itemcode.Text) & " "
        dt = getdata(dsnCompType, dsnCompStr, mQuery)

        ' For an unknown, cancelled or inactive item, packsize, measunit and pkngunit keep
        ' whatever they showed before.
        If dt.Rows.Count <= 0 Then Exit Sub
        If IsDBNull(dt.Rows(0).Item("itemcode")) Then Exit Sub
        If Not IsDBNull(dt.Rows(0).Item("packsize")) Then
            packsize.Text = Val(dt.Rows(0).Item("packsize"))
        End If
        If Not IsDBNull(dt.Rows(0).Item("measunit")) Then
            measunit.Text = Trim(dt.Rows(0).Item("measunit"))
        End If

        ' A missing pkngunit column or a failed conversion is ignored here, so it does not stop
        ' the load.
        On Error Resume Next
        If Not IsDBNull(dt.Rows(0).Item("pkngunit")) Then
            pkngunit.Text = Trim(dt.Rows(0).Item("pkngunit"))
        End If
        On Error GoTo 0
    End Sub
    Private Sub cmdSwBranch_Click(sender As Object, e As EventArgs) Handles cmdSwBranch.Click
        ' Switching branch is refused while adding or editing. A blank return from the help list
        ' keeps the current branch, and a chosen one reloads the record through InitReco.
        If AddMode > vbEmpty Then Exit Sub
        Dim retval As String = ""

        retval = HelpShow("brancode", Me.Name, brancode.Text, "brancode", "")
        If Len(Trim(retval)) > 0 Then
            brancode.Text = retval
            InitReco()
        End If
    End Sub
    Private Sub cmdext_Click(sender As Object, e As EventArgs) Handles cmdExt.Click
        Me.Close()
    End Sub
    Private Sub invdiscp_TextChanged(sender As Object, e As EventArgs) Handles invdiscp.TextChanged
        If AddMode < vbNull Then Exit Sub
        RefrTotal()
    End Sub

    Private Sub invdisca_TextChanged(sender As Object, e As EventArgs) Handles invdisca.TextChanged
        If AddMode < vbNull Then Exit Sub
        RefrTotal()
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub sunitdesc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles sunitdesc.SelectedIndexChanged
        If AddMode < vbNull Then Exit Sub
        sunitcode.Text = sunitdesc.SelectedValue
        ' The prefix fetched here later decides which print layout RefrPrnt uses.
        sunitprefix.Text = getitem(dsnCompType, dsnCompStr, "select top 1 isnull(sunitprefix,'') as sunitprefix from glsalesunits where isnull(iscancel,0)<=0 and sunitcode=" & Val(sunitcode.Text) & "")
    End Sub
    Private Sub h_corrcode_Click(sender As Object, e As EventArgs) Handles h_corrcode.Click
        If AddMode < vbNull Then Exit Sub
        corrcode.Text = HelpShow("custcode", Me.Name, corrcode.Text, "acctcode", "")
        corrcode.Focus()
    End Sub
    Private Sub corrcode_KeyDown(sender As Object, e As KeyEventArgs) Handles corrcode.KeyDown
        If AddMode < vbNull Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            corrcode.Text = HelpShow("custcode", Me.Name, corrcode.Text, "acctcode", "")
            corrcode.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Checks the account code within the current branch. Name and phone are cleared first, so an
    ''' invalid or blank code leaves them empty, and the invalid case sends focus back to the code
    ''' box.
    ''' </summary>
    Private Sub corrcode_LostFocus(sender As Object, e As EventArgs) Handles corrcode.LostFocus
        Dim dt As DataTable
        If AddMode < vbNull Then Exit Sub

        prtyname.Text = "" : telno.Text = ""
        If Len(Trim(corrcode.Text)) = 0 Then Exit Sub
        mQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & Replace(corrcode.Text, "'", "''") & "' "
        dt = getdata(dsnCompType, dsnCompStr, mQuery)
        If dt.Rows.Count < 1 Then
            MsgBox("Invalid Code, Please re-enter correct one!")
            corrcode.Focus()
            Exit Sub
        End If

        If IsDBNull(dt.Rows(0).Item("acctdesc")) = True Then
        Else
            prtyname.Text = dt.Rows(0).Item("acctdesc")
        End If
        If IsDBNull(dt.Rows(0).Item("telno")) = True Then
        Else
            telno.Text = dt.Rows(0).Item("telno")
        End If
    End Sub
    Private Sub cmdPrnt_Click(sender As Object, e As EventArgs) Handles cmdPrnt.Click
        RefrPrnt(2)
    End Sub
    Private Sub cmdPrvw_Click(sender As Object, e As EventArgs) Handles cmdPrvw.Click
        RefrPrnt(1)
    End Sub
    ''' <summary>
    ''' Builds one row per voucher line by joining header, lines, party, item and sales unit. The
    ''' company details are added as quoted literal columns with embedded quotes doubled. Because
    ''' the joins are left joins, a voucher with no lines still gives a header row with null line
    ''' fields. The "no data" message appears only when the header itself is not found.
    ''' </summary>
    Private Sub RefrPrnt(ByVal destout As Integer)
        TabControl1.SelectedTab = TabPage1
        Me.Cursor = Cursors.AppStarting

        Dim dt As DataTable
        Dim mQuery As String
        mQuery = "select '" & Replace(scompnameprint, "'", "''") & "' as distname,"
        mQuery = mQuery & "'" & Replace(sCompaddr, "'", "''") & "' as distaddr,'" & Replace(sComptelno, "'", "''") & "' as disttel,"
        mQuery = mQuery & "'" & Replace(sCompUrl, "'", "''") & "' as url,'" & Replace(sCompemailid, "'", "''") & "' as emailid,"
        mQuery = mQuery & "'" & Replace(sCompgstno, "'", "''") & "' as sregno,'" & Replace(sCompntnno, "'", "''") & "' as ntnno,"
        mQuery = mQuery & "a.vochtype,a.vochno,a.vochdate,a.refno,a.refdate,a.remarks,a.remarksheading,"
        mQuery = mQuery & "a.corrcode as PrtyCode,c.acctdesc as PrtyName,"
        mQuery = mQuery & "c.address as prtyaddr,c.telno as PrtyTel,c.strno as PrtyGST,"
        mQuery = mQuery & "c.ntnno as prtyntnno,c.srbno as prtysrbno,c.cnicno as prtycnicno,"
        mQuery = mQuery & "c.townname as prtytownname,a.dcno as dcnumbers,a.vendpono,a.sdcno,"
        mQuery = mQuery & "b.tranno,b.locacode,b.itemcode,d.itemdesc,d.packsize,d.pkngunit,d.measunit,"
        mQuery = mQuery & "isnull(b.qty,0) as qty,isnull(b.qtyc,0) as qtyc,isnull(b.qtyp,0) as qtyp,"
        mQuery = mQuery & "b.rate,b.amount,b.discpct,b.discamnt,"
        mQuery = mQuery & "b.afterdiscrate,b.afterdiscvalue,"
        mQuery = mQuery & "b.staxpct,b.staxamnt,b.netamnt,b.netrate,b.netvalue,b.itemremarks,"
        mQuery = mQuery & "b.invdiscp,b.invdisca,a.cartamnt,"
        mQuery = mQuery & "a.shipterms,a.shipmethod,a.payterms,a.deliverydate,a.deliveryplace,"
        mQuery = mQuery & "a.sunitcode,e.sunitdesc,e.sunitbrief,e.address as sunitaddress,e.ntnno as sunitntnno,e.gstno as sunitgstno,"
        mQuery = mQuery & "e.srbno as sunitsrbno,e.telno as sunittelno,e.emailid as sunitemailid,e.mobileno as sunitmobileno,"
        mQuery = mQuery & "e.city as sunitcity,e.country as sunitcountry "
        mQuery = mQuery & "from ((((glmast" & sYearTag & " a "
        mQuery = mQuery & "left join ictran" & sYearTag & " b on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
        mQuery = mQuery & "left join glaccts" & sYearTag & " c on c.brancode=a.brancode and c.acctcode=a.corrcode) "
        mQuery = mQuery & "left join icitems" & sYearTag & " d on d.itemcode=b.itemcode) "
        mQuery = mQuery & "left join glsalesunits e on e.sunitcode=a.sunitcode) "
        mQuery = mQuery & "where a.brancode=" & Val(brancode.Text) & " "
        mQuery = mQuery & "and a.vochtype='" & Replace(vochtype.Text, "'", "''") & "' "
        mQuery = mQuery & "and a.vochno='" & Replace(vochno.Text, "'", "''") & "' "
        mQuery = mQuery & "order by b.tranno"
        dt = getdata(dsnCompType, dsnCompStr, mQuery)

        If dt.Rows.Count <= 0 Then
            Me.Cursor = Cursors.Default
            MsgBox("Data not exist for selected criteria")
            Exit Sub
        End If

        Dim mcompname As String

        mcompname = Trim(scompnameprint)

        Dim crp As Object
        ' The report class is picked from the sales unit prefix, and any prefix other than OW, BE,
        ' HM or AT falls back to the default layout.
        If Trim(sunitprefix.Text) = "OW" Then
            crp = New OEPrntCOMM_OW
        ElseIf Trim(sunitprefix.Text) = "BE" Then
            crp = New OEPrntCOMM1_BE
        ElseIf Trim(sunitprefix.Text) = "HM" Then
            crp = New OEPrntCOMM1_HM
        ElseIf Trim(sunitprefix.Text) = "AT" Then
            crp = New OEPrntCOMM1_AT
        Else
            crp = New OEPrntCOMM_AH
        End If
        crp.SetDataSource(dt)
        ' Parameters are set by position, so the order must match the parameter order in each
        ' report class. The totals passed are the on-screen values, not ones read from the query.
        crp.SetParameterValue(0, mcompname)
        crp.SetParameterValue(1, Val(invdiscp.Text))
        crp.SetParameterValue(2, Val(invdisca.Text))
        crp.SetParameterValue(3, Val(cartamnt.Text))
        crp.SetParameterValue(4, "Sales Returns Note")
        crp.SetParameterValue(5, "")
        Me.Cursor = Cursors.Default
        Dim frm As New ShowReport
        With frm
            .CrystalReportViewer1.ReportSource = crp
            ' 1 opens a preview window. Any other value sends the report straight to the printer,
            ' then closes the report and disposes of the unseen window.
            If destout = 1 Then
                .Show()
            Else
                .CrystalReportViewer1.PrintReport()
                crp.Close()
                .Dispose()
            End If
        End With
    End Sub

    Private Sub locadesc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles locadesc.SelectedIndexChanged
        If AddMode < vbNull Then Exit Sub
        locacode.Text = locadesc.SelectedValue
        ' Copies the location code from the selected description and looks up its prefix. A blank
        ' prefix is returned when the location is cancelled or has none.
        locaprefix.Text = getitem(dsnCompType, dsnCompStr, "select top 1 isnull(locaprefix,'') as locaprefix from icloca where isnull(iscancel,0)<=0 and locacode=" & Val(locacode.Text) & "")
    End Sub
End Class
