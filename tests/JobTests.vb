Imports System.Reflection

''' <summary>One test for each thing the Sales Returns form does, through its controls.</summary>
Public Class JobTests
    ''' <summary>
    ''' Item 101, 2 cartons and 3 loose pieces, in the order SaveNew hands to AddLine.
    ''' </summary>
    Private Shared ReadOnly Line101 As Object() = {101, 2, 3}

    <Fact>
    Public Sub Open_ShowsTitleRightsListsBranchAndLinkedDocument()
        Dim saved = OpenForm()
        SaveNew(saved, "1010010001", Line101)
        Dim mVochno = saved.vochno.Text
        saved.Close()
        ' These globals give the form below rights 1001, a linked document and one branch; it is
        ' built directly because OpenForm's Setup would reset them and empty the tables holding
        ' the saved document.
        sAccess = "1001"
        sLinkDoc = mVochno
        snoofbranches = 1
        Dim f As New OEUpdtSRT
        f.Show()
        Assert.Matches("^Sales Returns @ Crescent Foods Ltd \(admin\) Rel\. .*\d{4}", f.Text)
        Assert.Equal({2, 2, 2}, {f.sunitdesc.Items.Count, f.locadesc.Items.Count, f.sperdesc.Items.Count})
        Assert.Equal("1", f.brancode.Text)
        Assert.False(f.cmdSwBranch.Visible)
        Assert.Equal(mVochno, f.vochno.Text)
        Assert.Equal(1, f.DataGridView1.Rows.Count)
        ' The expected buttons follow the characters of 1001 in order: New and Preview allowed,
        ' Edit and Delete not.
        Assert.Equal({True, False, False, True}, {f.cmdNew.Enabled, f.cmdEdt.Enabled, f.cmdDel.Enabled, f.cmdPrvw.Enabled})
        ' Setup runs again here, restoring two branches and clearing the link and tables, so this
        ' form opens empty.
        Dim empty = OpenForm()
        Assert.True(empty.cmdSwBranch.Visible)
        Assert.Equal("", empty.vochno.Text)
        Assert.Equal(0, empty.DataGridView1.Rows.Count)
    End Sub

    <Fact>
    Public Sub New_OpensADocumentWithTodayAndPrefixes()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        Assert.Equal("**NEW**", f.vochno.Text)
        Assert.Equal(Today, f.vochdate.Value.Date)
        ' These prefixes reappear as OW-CS- at the head of a saved document's number.
        Assert.Equal({"CS", "OW"}, {f.locaprefix.Text, f.sunitprefix.Text})
        Assert.False(f.corrcode.ReadOnly)
        Assert.True(f.BAdd1.Enabled And f.cmdSav.Enabled)
    End Sub

    <Fact>
    Public Sub Customer_CodeFillsNameUnknownIsRefusedPickerChooses()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        ' The code is checked on losing focus; raising OnLostFocus runs that check without moving
        ' focus.
        f.corrcode.Focus()
        f.corrcode.Text = "1010010001"
        Raise(f.corrcode, "OnLostFocus", EventArgs.Empty)
        Assert.Equal({"Al Noor Traders", "021-1112223"}, {f.prtyname.Text, f.telno.Text})
        f.corrcode.Text = "999"
        Assert.Contains("Invalid Code, Please re-enter correct one!", Answer(Sub() Raise(f.corrcode, "OnLostFocus", EventArgs.Empty)))
        Assert.Equal("", f.prtyname.Text)
        ' The picker is answered by typing the start of a customer name and Enter; F2 in the field
        ' opens it too.
        Answer(Sub() f.h_corrcode.PerformClick(), pick:="Madina")
        Assert.Equal("1010010002", f.corrcode.Text)
        Answer(Sub() Raise(f.corrcode, "OnKeyDown", New KeyEventArgs(Keys.F2)), pick:="Al Noor")
        Assert.Equal("1010010001", f.corrcode.Text)
    End Sub

    <Fact>
    Public Sub Lines_AddRowFillsTheItemAndDelRowRemovesIt()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        ' Item 101 packs 12 to the carton, so 2 cartons and 3 pieces make 27; one carton of item
        ' 102 adds 24, for 51.
        AddLine(f, 101, 2, 3)
        AddLine(f, 102, 1, 0)
        Dim r = f.DataGridView1.Rows(0)
        Assert.Equal({"1", "Mango Juice 250ml", "12", "CTN", "PCS", "17", "10.5", "27"},
                     {r.Cells("tranno").Value, r.Cells("itemdesc").Value, r.Cells("packsize").Value, r.Cells("pkngunit").Value,
                      r.Cells("measunit").Value, r.Cells("staxpct").Value, r.Cells("rate").Value, r.Cells("qty").Value}.Select(Function(v) CStr(v)))
        Assert.Equal("2", CStr(f.DataGridView1.Rows(1).Cells("tranno").Value))
        Assert.Equal("51", f.tqty.Text)
        ' Del-Row removes the current cell's line, so row 0 is selected first.
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells("itemcode")
        f.BDel1.PerformClick()
        Assert.Equal(1, f.DataGridView1.Rows.Count)
        Assert.Equal("24", f.tqty.Text)
    End Sub

    <Fact>
    Public Sub Totals_FollowTheLinesInvoiceDiscountAndCartage()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        ' Item 101 twice: 27 and 12 pieces make 39, at 10.5 that is 409.5.
        AddLine(f, 101, 2, 3)
        AddLine(f, 101, 1, 0)
        f.invdiscp.Text = "10"
        f.cartamnt.Text = "25"
        ' Tax at 17% of 409.5 is 69.615, shown as 69; 478.5 is 409.5 plus 69, the 10% discount of
        ' 47.85 shows as 48, leaving 430.5, and cartage of 25 gives 455.5.
        Assert.Equal({"39", "409.5", "0", "69", "478.5", "48", "430.5", "455.5"},
                     {f.tqty.Text, f.tamount.Text, f.tdiscamnt.Text, f.tstaxamnt.Text, f.gnetamnt.Text, f.invdisca.Text, f.tnetamnt.Text, f.nnetamnt.Text})
    End Sub

    <Fact>
    Public Sub Save_WritesHeaderLinesBatchesAndLedgerLinkThenShowsTheDocument()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        f.corrcode.Text = "1010010001"
        f.refno.Text = "D'Souza 7"
        AddLine(f, 101, 2, 3)
        AddLine(f, 102, 0, 12)
        Assert.Empty(Answer(Sub() f.cmdSav.PerformClick()))
        ' Setup empties glmast, so this is the first number: sales unit prefix, location prefix,
        ' two-digit year, then a six-digit count from 1.
        Assert.Equal("OW-CS-" & Format(Today, "yy") & "000001", f.vochno.Text)
        Assert.Equal(1, Rows("select * from glmast where vochtype='SRT' and vochno=@p0 and corrcode='1010010001' and salesamnt=583 and refno='D''Souza 7'", f.vochno.Text).Rows.Count)
        Assert.Equal("D'Souza 7", f.refno.Text)
        Assert.Equal(2, Rows("select * from ictran where vochno=@p0", f.vochno.Text).Rows.Count)
        Assert.Equal(3, Rows("select * from icbatchtran where vochno=@p0", f.vochno.Text).Rows.Count)
        Assert.Equal(4, Rows("select * from gltranlink where vochno=@p0", f.vochno.Text).Rows.Count)
        Assert.True(f.cmdEdt.Enabled And Not f.cmdSav.Enabled)
        Assert.Equal(2, f.DataGridView1.Rows.Count)
    End Sub

    <Fact>
    Public Sub Edit_SavesAgainUnderTheSameNumber()
        Dim f = OpenForm()
        SaveNew(f, "1010010001", Line101, {102, 0, 12})
        Dim mVochno = f.vochno.Text
        ' The edit drops item 102 and sets row 0 to 3 cartons, which with 3 loose pieces gives 39.
        f.cmdEdt.PerformClick()
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(1).Cells("itemcode")
        f.BDel1.PerformClick()
        EditCell(f, 0, "qtyc", 3)
        Assert.Empty(Answer(Sub() f.cmdSav.PerformClick()))
        Assert.Equal(mVochno, f.vochno.Text)
        ' Setup left glmast empty, so one row shows the edit replaced the header instead of adding
        ' one.
        Assert.Equal(1, Rows("select * from glmast").Rows.Count)
        Dim lines = Rows("select qty from ictran where vochno=@p0", mVochno)
        Assert.Equal(1, lines.Rows.Count)
        Assert.Equal(39D, CDec(lines.Rows(0)("qty")))
    End Sub

    <Fact>
    Public Sub Undo_LeavesNewOrEditAndShowsTheSavedState()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        f.cmdRev.PerformClick()
        Assert.Equal("", f.vochno.Text)
        Assert.True(f.cmdNew.Enabled And Not f.cmdSav.Enabled)
        SaveNew(f, "1010010001", Line101)
        f.cmdEdt.PerformClick()
        f.remarks.Text = "changed"
        AddLine(f, 102, 1, 0)
        ' Undo must drop both the remark and the added line, leaving the saved document.
        f.cmdRev.PerformClick()
        Assert.Equal("", f.remarks.Text)
        Assert.Equal(1, f.DataGridView1.Rows.Count)
        Assert.True(f.cmdEdt.Enabled)
    End Sub

    <Fact>
    Public Sub Delete_CancelsEveryTableAndTheDocumentShowsCancelled()
        Dim f = OpenForm()
        SaveNew(f, "1010010001", {102, 0, 12})
        Dim mVochno = f.vochno.Text
        ' Yes answers both boxes, the confirmation and then the notice, returned in that order.
        Assert.Equal({"Are You Sure, Cancel this document ?", "Document Cancelled Seccessfully!"}, Answer(Sub() f.cmdDel.PerformClick(), DialogResult.Yes))
        Assert.Equal("", f.vochno.Text)
        For Each t In {"glmast", "ictran", "icbatchtran", "gltranlink"}
            ' Rows may stay if flagged iscancel = 1; none unflagged may remain.
            Assert.Equal(0, Rows("select * from " & t & " where vochno=@p0 and isnull(iscancel,0)<>1", mVochno).Rows.Count)
        Next
        ' With the number cleared, Next loads the first document, the only one, which is now
        ' cancelled.
        f.cmdNext.PerformClick()
        Assert.True(f.isCancel.Visible)
        Assert.Equal({False, False, False, False}, {f.cmdEdt.Enabled, f.cmdDel.Enabled, f.cmdPrvw.Enabled, f.cmdPrnt.Enabled})
    End Sub

    <Fact>
    Public Sub Find_LoadsTheChosenDocumentAndNothingChosenLeavesTheForm()
        Dim f = OpenForm()
        SaveNew(f, "1010010001", Line101)
        SaveNew(f, "1010010002", Line101)
        ' The two numbers run in sequence, so the first is the second with 02 turned to 01.
        Dim first = f.vochno.Text.Replace("02", "01")
        Answer(Sub() f.cmdFind.PerformClick(), pick:=first)
        Assert.Equal(first, f.vochno.Text)
        Assert.Equal("1010010001", f.corrcode.Text)
        Answer(Sub() f.cmdFind.PerformClick())
        Assert.Equal(first, f.vochno.Text)
    End Sub

    <Fact>
    Public Sub PreviousNext_StepThroughTheDocumentsInNumberOrder()
        Dim f = OpenForm()
        SaveNew(f, "1010010001", Line101)
        Dim first = f.vochno.Text
        SaveNew(f, "1010010002", Line101)
        Dim second = f.vochno.Text
        f.cmdNext.PerformClick()
        Assert.Equal(second, f.vochno.Text)
        f.cmdPrev.PerformClick()
        Assert.Equal(first, f.vochno.Text)
        Assert.Equal("Al Noor Traders", f.prtyname.Text)
        ' Previous on the first document stays put; with the number cleared, Next goes to the
        ' first document and Previous to the last.
        f.cmdPrev.PerformClick()
        Assert.Equal(first, f.vochno.Text)
        f.vochno.Text = ""
        f.cmdNext.PerformClick()
        Assert.Equal(first, f.vochno.Text)
        f.vochno.Text = ""
        f.cmdPrev.PerformClick()
        Assert.Equal(second, f.vochno.Text)
    End Sub

    <Fact>
    Public Sub SwitchBranch_ReloadsTheFormForTheChosenBranch()
        Dim f = OpenForm()
        SaveNew(f, "1010010001", Line101)
        ' The picker is answered with North, expected to be branch 2, where nothing was saved, so
        ' the grid is empty and Edit is off.
        Answer(Sub() f.cmdSwBranch.PerformClick(), pick:="North")
        Assert.Equal("2", f.brancode.Text)
        Assert.False(f.cmdEdt.Enabled)
        Assert.Equal(0, f.DataGridView1.Rows.Count)
    End Sub

    <Fact>
    Public Sub PreviewPrint_ShowTheDocumentInTheSalesUnitsLayout()
        Dim f = OpenForm()
        SaveNew(f, "1010010001", Line101)
        f.cmdPrvw.PerformClick()
        ' The newest ShowReport form is taken; its viewer's first control holds the report as
        ' text.
        Dim viewer = Application.OpenForms.OfType(Of ShowReport).Last().CrystalReportViewer1
        Dim text = viewer.Controls(0).Text
        Assert.Contains("Report: OEPrntCOMM_OW.rpt", text)
        Assert.Contains("Parameter 4: Sales Returns Note", text)
        Assert.Contains("Al Noor Traders", text)
        Dim printed As New IO.StringWriter
        Dim out = Console.Out
        ' Print is expected to write that same text to the console, so Console.Out is swapped for
        ' a StringWriter around the click; line endings are evened out before comparing.
        Console.SetOut(printed)
        f.cmdPrnt.PerformClick()
        Console.SetOut(out)
        Assert.Equal(text.Replace(vbCrLf, vbLf), printed.ToString().Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub Close_TheButtonAndBothExitItemsCloseTheForm()
        For Each item In {"cmdExt", "ExitToolStripMenuItem", "ExitToolStripMenuItem2"}
            Dim f = OpenForm()
            ' Each item is fetched from its private field, named with a leading underscore, and
            ' clicked; a closed form is disposed.
            CType(f.GetType().GetField("_" & item, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ToolStripItem).PerformClick()
            Assert.True(f.IsDisposed, item)
        Next
    End Sub

    <Fact>
    Public Sub Enter_IsTakenAsTabOnAField()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        f.refno.Focus()
        Dim processCmdKey = GetType(OEUpdtSRT).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' WM_KEYDOWN for Enter goes straight to ProcessCmdKey with refno focused; True means the
        ' form consumed the key itself.
        Assert.True(processCmdKey.Invoke(f, {Message.Create(f.refno.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero), Keys.Enter}))
    End Sub
End Class
