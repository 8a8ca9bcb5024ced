Imports System.Reflection

''' <summary>The rules under the form's work: line and total arithmetic, save refusals, numbering,
''' the batch spread, the ledger link, cancelling, stock and the ledger helpers.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Line arithmetic as traced here: amount is 27 × 10.5 = 283.5 and discount is 5% of that,
    ''' 14.175, rounded to 14. Net is amount − discount + tax, so 283.5 − 14 + 46 = 315.5.
    ''' </summary>
    <Fact>
    Public Sub LineArithmetic_RoundsDiscountAndTaxAndRefusesANegativeRate()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        AddLine(f, 101, 2, 3)
        EditCell(f, 0, "discpct", 5)
        Dim r = f.DataGridView1.Rows(0)
        ' Both discount and tax come out as whole numbers, while amount and net keep their halves.
        Assert.Equal({27D, 283.5D, 14D, 46D, 315.5D}, {"qty", "amount", "discamnt", "staxamnt", "netamnt"}.Select(Function(c) CDec(r.Cells(c).Value)))
        EditCell(f, 0, "rate", -1)
        Assert.Equal("Negative Rate is not allowed!", f.txtMessage.Text)
        ' A refused negative rate leaves the amount that the earlier rate gave, so the line is not
        ' recomputed from the bad value.
        Assert.Equal(283.5D, CDec(r.Cells("amount").Value))
        EditCell(f, 0, "rate", 12)
        ' With rate 12 the amount is 27 × 12 = 324 and 5% gives 16.2, which rounds to 16. The net
        ' is then 324 − 16 + 52 = 360.
        Assert.Equal({324D, 16D, 52D, 360D}, {"amount", "discamnt", "staxamnt", "netamnt"}.Select(Function(c) CDec(r.Cells(c).Value)))
        EditCell(f, 0, "staxpct", 0)
        ' With no tax the net is 324 − 16 = 308, and the single line's net is also the grand net
        ' shown on the form.
        Assert.Equal(308D, CDec(r.Cells("netamnt").Value))
        Assert.Equal("308", f.gnetamnt.Text)
    End Sub

    ''' <summary>
    ''' Covers three ways of opening the item picker: typing "?" in the code cell, pressing F2 on
    ''' it, and clicking the H_ITEMCODE cell. Then it checks code validation and the stock shown for
    ''' the clicked line.
    ''' </summary>
    <Fact>
    Public Sub ItemLookup_PickerPathsUnknownCodeAndStockOfTheClickedLine()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        f.corrcode.Text = "1010010001"
        f.BAdd1.PerformClick()
        Answer(Sub() EditCell(f, 0, "itemcode", "?"), pick:="Biscuit")
        Assert.Equal("Biscuit Family Pack", f.DataGridView1.Rows(0).Cells("itemdesc").Value)
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells("itemcode")
        Answer(Sub() Raise(f.DataGridView1, "OnKeyDown", New KeyEventArgs(Keys.F2)), pick:="Mango")
        ' Picking from the F2 picker replaces the line's existing Biscuit code with 101.
        Assert.Equal("101", f.DataGridView1.Rows(0).Cells("itemcode").Value)
        f.BAdd1.PerformClick()
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(1).Cells("H_ITEMCODE")
        Answer(Sub() Raise(f.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(f.DataGridView1.CurrentCell.ColumnIndex, 1)), pick:=vbTab)
        Assert.Equal({"102", "Biscuit Family Pack", "19"}, {CStr(f.DataGridView1.Rows(1).Cells("itemcode").Value), f.DataGridView1.Rows(1).Cells("itemdesc").Value, CStr(f.DataGridView1.Rows(1).Cells("rate").Value)})
        ' Both 999 and 103 get the same refusal message.
        EditCell(f, 1, "itemcode", "999")
        Assert.Equal("Invalid Code, please enter a valid one!", f.txtMessage.Text)
        EditCell(f, 1, "itemcode", "103")
        Assert.Equal("Invalid Code, please enter a valid one!", f.txtMessage.Text)
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells("qty")
        ' A plain click on the grid copies the current line's item, stock and unit into the header
        ' fields. Here the current line is row 0, not the last row added.
        Raise(f.DataGridView1, "OnClick", EventArgs.Empty)
        Assert.Equal({"101", "Mango Juice 250ml", "24", "PCS"}, {f.itemcode.Text, f.itemdesc.Text, f.stockqty.Text, f.measunit.Text})
        Dim stock = CType(f.GridStock.DataSource, DataTable)
        ' The stock grid lists one row per store for the item, with the first row's store named
        ' Main Store.
        Assert.Equal({120D, 24D}, stock.Rows.Cast(Of DataRow).Select(Function(s) CDec(s("Stock"))))
        Assert.Equal("Main Store", stock.Rows(0)("StoreName"))
        Dim getStock = GetType(OEUpdtSRT).GetMethod("GetStock", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' GetStock is private, so it is reached through reflection with item 101 and store 1. It
        ' returns the same 120 that the stock grid shows first, as a Double.
        Assert.Equal(120.0, getStock.Invoke(f, {101D, 1D}))
    End Sub

    ''' <summary>
    ''' With no tax the gross net is 1000. A 5% invoice discount takes 50 to give 950, and the 30
    ''' cartage is added after the discount to give 980.
    ''' </summary>
    <Fact>
    Public Sub Totals_InvoiceDiscountPercentOverGrossNetOrTypedAmountThenCartage()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        AddLine(f, 102, 2, 2)
        EditCell(f, 0, "staxpct", 0)
        f.invdiscp.Text = "5"
        f.cartamnt.Text = "30"
        Assert.Equal({"1000", "50", "950", "980"}, {f.gnetamnt.Text, f.invdisca.Text, f.tnetamnt.Text, f.nnetamnt.Text})
        ' With the percent at zero, the typed discount of 70 is used directly: 1000 − 70 = 930,
        ' plus 30 cartage = 960.
        f.invdiscp.Text = "0"
        f.invdisca.Text = "70"
        Assert.Equal({"930", "960"}, {f.tnetamnt.Text, f.nnetamnt.Text})
    End Sub

    <Fact>
    Public Sub Save_RefusesNoLinesNoCustomerNoPrefixesAndThePostedPeriod()
        Dim f = OpenForm()
        Assert.Equal({"No Child Transactions exist, save will not process further"}, SaveNew(f, "1010010001"))
        f.cmdRev.PerformClick()
        Assert.Equal({"Invalid Party Code, Document cannot be Saved!"}, SaveNew(f, "", {101, 1, 0}))
        f.cmdRev.PerformClick()
        ' Adds a sales unit and a store, both coded 3, that have no prefix. The form opened next
        ' starts with these selected, so the save is refused on the sales unit first.
        exec_sql(dsnCompType, dsnCompStr, "insert into glsalesunits (sunitcode,sunitdesc,iscancel) values (3,'AA No Prefix',0);insert into icloca values (3,'AA No Prefix',null,0)")
        Try
            Dim g = OpenForm()
            Assert.Equal({"Invalid Sales Unit Prefix, Document cannot be Saved!"}, SaveNew(g, "1010010001", {101, 1, 0}))
            g.cmdRev.PerformClick()
            g.cmdNew.PerformClick()
            ' Once a sales unit with a prefix is chosen, the prefixless store 3 is still selected,
            ' so the next refusal is the store prefix.
            g.sunitdesc.SelectedValue = 1.0
            g.corrcode.Text = "1010010001"
            AddLine(g, 101, 1, 0)
            Assert.Equal({"Invalid Store Prefix, Document cannot be Saved!"}, Answer(Sub() g.cmdSav.PerformClick()))
        Finally
            ' The extra unit and store are removed even if an assertion fails, so the later saves
            ' in this test see only the original setup.
            exec_sql(dsnCompType, dsnCompStr, "delete from glsalesunits where sunitcode=3;delete from icloca where locacode=3")
        End Try
        ' A posting date of today closes today, so a document dated today is refused.
        exec_sql(dsnCompType, dsnCompStr, "insert into adposting values (1,@p0)", Format(Today, "yyyyMMdd"))
        Assert.Equal({"Cannot enter transactions in Posted Period"}, SaveNew(f, "1010010001", {101, 1, 0}))
        f.cmdRev.PerformClick()
        ' Moving the posting date back one day opens today again, and the save then writes exactly
        ' one master row.
        exec_sql(dsnCompType, dsnCompStr, "update adposting set postdate=@p0", Format(Today.AddDays(-1), "yyyyMMdd"))
        Assert.Empty(SaveNew(f, "1010010001", {101, 1, 0}))
        Assert.Equal(1, Rows("select * from glmast").Rows.Count)
    End Sub

    <Fact>
    Public Sub Numbering_StartsAtOneForThePrefixesAndFollowsTheLast()
        Setup()
        ' Voucher numbers are the prefix, a dash, the two-digit year, then six digits. With no
        ' earlier voucher the sequence starts at 000001.
        Assert.Equal("OW-MS-26000001", GLModule.ChckSRTVno(1, "SRT", "26", "OW-MS"))
        ' Only rows with the same branch, prefix and year count. RT-MS 9 and branch 2's 11 do not
        ' raise OW-MS 26 above 7, and year 09 carries on separately from its own 3.
        exec_sql(dsnCompType, dsnCompStr, "insert into glmast (brancode,vochtype,vochno) values (1,'SRT','OW-MS-26000007'),(1,'SRT','RT-MS-26000009'),(2,'SRT','OW-MS-26000011'),(1,'SRT','OW-MS-09000003')")
        Assert.Equal("OW-MS-26000008", GLModule.ChckSRTVno(1, "SRT", "26", "OW-MS"))
        Assert.Equal("OW-MS-09000004", GLModule.ChckSRTVno(1, "SRT", "09", "OW-MS"))
        Assert.Equal("OW-CS-26000001", GLModule.ChckSRTVno(1, "SRT", "26", "OW-CS"))
    End Sub

    <Fact>
    Public Sub BatchSpread_FillsTheBatchesInOrderThenNoBatchAndResavingKeepsOneSet()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        f.corrcode.Text = "1010010001"
        f.BAdd1.PerformClick()
        AddLine(f, 102, 0, 12)
        Answer(Sub() f.cmdSav.PerformClick())
        Dim sql = "select batchid,batchqty,drcrsign from icbatchtran where vochno=@p0 order by batchid"
        ' The 12 units fill batch B-0001 with 7 and put the remaining 5 in B-0002.
        Assert.Equal({"B-0001 7 1", "B-0002 5 1"}, Spread(Rows(sql, f.vochno.Text)))
        f.cmdEdt.PerformClick()
        EditCell(f, 0, "qtyp", 20)
        Answer(Sub() f.cmdSav.PerformClick())
        ' After the edit, B-0002 takes 10 rather than its earlier 5. The remaining 3 go to a
        ' no-batch row, and the old rows are replaced, so the set is not duplicated.
        Assert.Equal({"B-0001 7 1", "B-0002 10 1", "no-batch 3 1"}, Spread(Rows(sql, f.vochno.Text)))
    End Sub

    <Fact>
    Public Sub Save_UnderAYearTagWritesAndReadsThatYearsTables()
        Dim f = OpenForm()
        Dim tables = {"glaccts", "icitems", "icitemctrl", "glmast", "ictran", "icbatchmast", "icbatchtran", "gltran", "gltranlink"}
        Try
            For i As Integer = 0 To tables.Length - 1
                ' Each table gets a copy with the 2025 suffix. Only the first three, accounts,
                ' items and item control, are filled from the base tables, and exec_sql returns an
                ' empty string when it succeeds.
                Assert.Equal("", exec_sql(dsnCompType, dsnCompStr, "create table " & tables(i) & "2025 (like " & tables(i) & ")" & If(i < 3, ";insert into " & tables(i) & "2025 select * from " & tables(i), "")))
            Next
            ' Setting the year tag makes the form read and write the suffixed tables.
            sYearTag = "2025"
            Assert.Empty(SaveNew(f, "1010010001", {102, 0, 12}))
            Assert.Equal(1, Rows("select * from glmast2025 where vochno=@p0 and corrcode='1010010001'", f.vochno.Text).Rows.Count)
            f.cmdEdt.PerformClick()
            Assert.Empty(Answer(Sub() f.cmdSav.PerformClick()))
            Assert.Equal(1, Rows("select * from glmast2025").Rows.Count)
            Assert.Equal(0, Rows("select * from glmast").Rows.Count)
            ' The 2025 batch master is empty, so the whole quantity of 12 is put on a no-batch
            ' row.
            Assert.Equal({"no-batch 12 1"}, Spread(Rows("select batchid,batchqty,drcrsign from icbatchtran2025")))
        Finally
            ' The tag is cleared and the copies are dropped so the tests that follow use the base
            ' tables.
            sYearTag = ""
            For Each t In tables
                exec_sql(dsnCompType, dsnCompStr, "drop table if exists " & t & "2025")
            Next
        End Try
    End Sub

    Private Function Spread(ByVal dt As DataTable) As IEnumerable(Of String)
        ' Each batch row is formatted as "batchid qty sign", with the quantity trimmed by 0.##, so
        ' 7.00 prints as 7.
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("batchid") & " " & CDec(r("batchqty")).ToString("0.##") & " " & r("drcrsign"))).ToList()
    End Function

    <Fact>
    Public Sub LedgerLink_DebitsSalesCreditsTheCustomerAddsDiscountCartageAndCostOnlyWhenNotZero()
        Dim f = OpenForm()
        SaveNew(f, "1010010001", {101, 2, 3})
        Dim sql = "select tranno,dracctcode,cracctcode,dramount from gltranlink where vochno=@p0 and iscancel=0 order by tranno,dracctcode"
        Assert.Equal({"1 1030010001 5010010001 216", "1 4010020001 1010010001 316"}, Link(Rows(sql, f.vochno.Text)))
        f.cmdEdt.PerformClick()
        f.invdiscp.Text = "10"
        f.cartamnt.Text = "20"
        Answer(Sub() f.cmdSav.PerformClick())
        ' Links 101 (discount) and 102 (cartage) appear only once their amounts are non-zero. The
        ' cartage link has no debit account, which shows as a double space.
        Assert.Equal({"1 1030010001 5010010001 216", "1 4010020001 1010010001 316", "101 1010010001 4010010001 32", "102  1010010001 20"}, Link(Rows(sql, f.vochno.Text)))
        ' RemoveGLLink leaves no live link rows for the voucher.
        ADGLLink.RemoveGLLink("1", "SRT", f.vochno.Text)
        Assert.Equal(0, Rows("select * from gltranlink where iscancel=0").Rows.Count)
    End Sub

    <Fact>
    Public Sub LedgerLink_TransferRebuildsOnceConsumptionAndAdjustmentPostTheirCost()
        Setup()
        exec_sql(dsnCompType, dsnCompStr, "insert into glmast (brancode,vochtype,vochno,corrcode,tobrancode) values (1,'INT','T-1','1010010002',1);" &
                 "insert into ictran (brancode,vochtype,vochno,tranno,itemcode,netamnt,costamnt,iscancel) values " &
                 "(1,'INT','T-1',1,101,100,80,0),(1,'DSP','D-1',1,101,0,-40,0),(1,'DSP','D-1',2,102,0,25,0),(1,'ADJ','A-1',1,102,0,-10,0)")
        Dim sql = "select tranno,dracctcode,cracctcode,dramount from gltranlink where vochtype=@p0 order by tranno"
        ' INT_ADD runs twice, yet INT ends with one link, so each run rebuilds the links rather
        ' than adding to them.
        For Each t In {"INT_ADD", "INT_ADD", "DSP", "ADJ"}
            Assert.Empty(Answer(Sub() ADGLLink.GenrGLLink("1", t, If(t = "DSP", "D-1", If(t = "ADJ", "A-1", "T-1")))))
        Next
        Assert.Equal({"1 1030010001 1010010002 100"}, Link(Rows(sql, "INT")))
        ' The consumption cost is the sum of the sizes of −40 and 25, which is 65, posted from
        ' 1030010001 to 5010010001.
        Assert.Equal({"1 5010010001 1030010001 65"}, Link(Rows(sql, "DSP")))
        ' The adjustment's −10 is posted as a positive 10.
        Assert.Equal({"1 5010010001 1030010001 10"}, Link(Rows(sql, "ADJ")))
        ADGLLink.RemoveGLLink("1", "INT_ADD", "T-1")
        Assert.Equal(0, Rows("select * from gltranlink where vochtype='INT' and iscancel=0").Rows.Count)
    End Sub

    Private Function Link(ByVal dt As DataTable) As IEnumerable(Of String)
        ' A null debit account prints as empty, so the cartage link reads with two spaces after
        ' its number.
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("tranno") & " " & If(IsDBNull(r("dracctcode")), "", r("dracctcode")) & " " & r("cracctcode") & " " & CDec(r("dramount")).ToString("0.##"))).ToList()
    End Function

    <Fact>
    Public Sub Cancel_AnsweredNoOrFailedLeavesTheDocumentAndCanBeTriedAgain()
        Dim f = OpenForm()
        SaveNew(f, "1010010001", {101, 1, 0})
        ' Answering No cancels nothing: the cancelled mark stays hidden, no master row is flagged,
        ' and the cancel button stays enabled.
        Assert.Equal({"Are You Sure, Cancel this document ?"}, Answer(Sub() f.cmdDel.PerformClick(), DialogResult.No))
        Assert.False(f.isCancel.Visible)
        Assert.Equal(0, Rows("select * from glmast where iscancel=1").Rows.Count)
        Assert.True(f.cmdDel.Enabled)
        Dim texts As List(Of String)
        ' Renaming the transaction table makes the cancel fail part way. The finally block
        ' restores the name before any assertion runs.
        exec_sql(dsnCompType, dsnCompStr, "alter table ictran rename to ictran_off")
        Try
            texts = Answer(Sub() f.cmdDel.PerformClick(), DialogResult.Yes)
        Finally
            exec_sql(dsnCompType, dsnCompStr, "alter table ictran_off rename to ictran")
        End Try
        Assert.StartsWith("Cancellation Failed", texts(1))
        ' After the failure no link row is marked cancelled.
        Assert.Equal(0, Rows("select * from gltranlink where iscancel=1").Rows.Count)
        ' Reloading the document through Find allows the cancel to be tried again, and it now
        ' succeeds with the form's own message text.
        Answer(Sub() f.cmdFind.PerformClick(), pick:=f.vochno.Text)
        Assert.Equal({"Are You Sure, Cancel this document ?", "Document Cancelled Seccessfully!"}, Answer(Sub() f.cmdDel.PerformClick(), DialogResult.Yes))
    End Sub

    <Fact>
    Public Sub GLHelpers_BalancesNumbersAndAccountLists()
        Setup()
        exec_sql(dsnCompType, dsnCompStr, "insert into gltran (brancode,vochtype,vochno,acctcode,amount,drcrtype,drcrsign,iscancel) values " &
                 "(1,'JV','0001','1010010001',200,'D',1,0),(1,'JV','0002','1010010001',50,'C',-1,0),(1,'JV','0003','1010010001',999,'D',1,1)")
        ' The account's balance is 650 with no excluded voucher. Passing JV0002 raises it to 700,
        ' which drops that voucher's −50.
        Assert.Equal(650D, GLModule.GetAcctBal("1010010001", ""))
        Assert.Equal(700D, GLModule.GetAcctBal("1010010001", "JV0002"))
        ' GetGLBalance sums the signed amounts of live rows only: 200 − 50 = 150, with the
        ' cancelled 999 ignored. An account with no rows gives 0.
        Assert.Equal(150.0, GLModule.GetGLBalance("1010010001"))
        Assert.Equal(0.0, GLModule.GetGLBalance("1010010002"))
        ' Given a year, the number is the year plus six digits. Given a date, it is the year and
        ' month plus four digits, so December 2026 starts at 26120001.
        Assert.Equal("01000001", GLModule.ChckGLVno(1, "JV", "01"))
        Assert.Equal("26120001", GLModule.ChckGLVno(New Date(2026, 12, 15), "JV"))
        exec_sql(dsnCompType, dsnCompStr, "insert into glmast (brancode,vochtype,vochno) values (1,'JV','01000123'),(1,'JV','26120004'),(1,'SLS','OW-26000005'),(1,'SLS','OW-09000005')")
        Assert.Equal("01000124", GLModule.ChckGLVno(1, "JV", "01"))
        Assert.Equal("26120005", GLModule.ChckGLVno(New Date(2026, 12, 15), "JV"))
        ' ChckOEVno uses prefix-year plus six digits and counts each prefix and year apart. So OW
        ' 26 and OW 09 both follow 5, while RT starts at 1.
        Assert.Equal("OW-26000006", GLModule.ChckOEVno(1, "SLS", "26", "OW"))
        Assert.Equal("OW-09000006", GLModule.ChckOEVno(1, "SLS", "09", "OW"))
        Assert.Equal("RT-26000001", GLModule.ChckOEVno(1, "SLS", "26", "RT"))
        Assert.Equal(2, GLModule.GetCtrlAccounts("").Rows.Count)
        Assert.Equal("Sales Revenue", GLModule.GetCtrlAccounts("40").Rows(0)("acctdesc"))
        Assert.Equal(2, GLModule.GetLevels().Rows.Count)
        Assert.Equal(3, GLModule.GetAcctGroup().Rows.Count)
        Assert.Equal("BALANCE SHEET", GLModule.GetAcctType().Rows(0)("AcctType"))
    End Sub
End Class
