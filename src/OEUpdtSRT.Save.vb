' Saves the voucher on this form to the database from the Save button, working through a fixed
' sequence of SQL statements. It first refreshes the lookup fields and validates the input, then
' rejects dates that fall in a posted period. It then writes the header row in glmast and rebuilds
' the item lines in ictran. Next it rebuilds the batch allocations in icbatchtran and calls
' GenrGLLink. The shared fields mQuery, mErrMessage and misErrors carry the SQL text and status
' between steps, and each later step runs only while mErrMessage is empty. Every statement is sent
' by its own exec_sql call, so a failure that exits part-way leaves the steps before it already
' executed.
Imports System.Math
Partial Public Class OEUpdtSRT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles both new and existing vouchers. An existing header is updated in place. The old item
    ''' and batch rows are first marked cancelled, the new rows are inserted, and then the rows
    ''' still marked cancelled are deleted.
    ''' </summary>
    Private Sub cmdsav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSav.Click
        Dim dsoL As DataTable
        ' Holds two things in turn: first the voucher date as yyyyMMdd for the posting-period
        ' check, then the accumulated batch of ictran insert statements.
        Dim llstr As String
        ' Batch id used when writing rows. It stays empty for ictran lines, and in the allocation
        ' loop it takes the batchid of the current batch.
        Dim srnostr As String
        Dim postdate As String
        ''checking date
        spercode.Text = sperdesc.SelectedValue
        locacode.Text = locadesc.SelectedValue
        ' Takes the store prefix for the selected location, skipping cancelled locations. Val
        ' turns a non-numeric code into 0. An empty result later blocks the save, because this
        ' prefix forms part of a new voucher number.
        locaprefix.Text = getitem(dsnCompType, dsnCompStr, "select top 1 isnull(locaprefix,'') as locaprefix from icloca where isnull(iscancel,0)<=0 and locacode=" & Val(locacode.Text) & "")
        sunitcode.Text = sunitdesc.SelectedValue
        ' Same lookup for the sales unit prefix. It is also required further on and is also used
        ' to build a new voucher number.
        sunitprefix.Text = getitem(dsnCompType, dsnCompStr, "select top 1 isnull(sunitprefix,'') as sunitprefix from glsalesunits where isnull(iscancel,0)<=0 and sunitcode=" & Val(sunitcode.Text) & "")
        ' Looks up the party account in the year-tagged glaccts table by branch and account code.
        ' When a row is found, its non-null name and phone replace what is on the form; otherwise
        ' the typed values are kept and saved as they are.
        mQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & Replace(corrcode.Text, "'", "''") & "' "
        dsoL = getdata(dsnCompType, dsnCompStr, mQuery)
        If dsoL.Rows.Count >= 1 Then
            If IsDBNull(dsoL.Rows(0).Item("acctdesc")) = True Then
            Else
                prtyname.Text = dsoL.Rows(0).Item("acctdesc")
            End If
            If IsDBNull(dsoL.Rows(0).Item("telno")) = True Then
            Else
                telno.Text = dsoL.Rows(0).Item("telno")
            End If
        End If
        Call RefrTotal()
        ' Each check runs only while misErrors is still 0, so the user sees just the first problem
        ' found rather than a chain of messages.
        misErrors = 0
        If misErrors <= 0 And IsDBNull(vochdate.Value) = True Then
            MsgBox("Date not properly entered!", MsgBoxStyle.OkOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors <= 0 And DataGridView1.Rows.Count <= 0 Then
            MsgBox("No Child Transactions exist, save will not process further", MsgBoxStyle.OkOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors <= 0 And Len(Trim(corrcode.Text)) <= 0 Then
            MsgBox("Invalid Party Code, Document cannot be Saved!", MsgBoxStyle.OkOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors <= 0 And Len(Trim(sunitprefix.Text)) <= 0 Then
            MsgBox("Invalid Sales Unit Prefix, Document cannot be Saved!", MsgBoxStyle.OkOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors <= 0 And Len(Trim(locaprefix.Text)) <= 0 Then
            MsgBox("Invalid Store Prefix, Document cannot be Saved!", MsgBoxStyle.OkOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        ' Any failed check returns focus to the date field and nothing is written. The whole save
        ' sequence lives in the Else branch.
        If misErrors > 0 Then
            Call vochdate.Focus()
        Else

            If misErrors > 0 Then
                Call vochdate.Focus()
                Exit Sub
            End If
            ''checking of date
            txtMessage.Text = ""
            misErrors = 0
            mErrMessage = ""
            spercode.Text = sperdesc.SelectedValue
            ' The date in yyyyMMdd form is compared as a string with the latest postdate in
            ' adposting. A voucher dated on or before that value is refused, so posted periods
            ' cannot receive new entries.
            llstr = Format(vochdate.Value, "yyyyMMdd")
            postdate = ""
            postdate = getitem(dsnCompType, dsnCompStr, "select max(postdate) as postdate from adposting ")
            If IsDBNull(postdate) = True Then
            Else
                ' An empty postdate means no period has been posted yet, so the check is skipped.
                If Len(Trim(postdate)) <= 0 Then
                Else
                    If llstr <= Trim(postdate) Then
                        MsgBox("Cannot enter transactions in Posted Period", MsgBoxStyle.OkOnly, "WARNING")
                        misErrors = misErrors + 1
                    End If
                End If
            End If
            If misErrors > 0 Then
                Exit Sub
            End If
            'end of checking date
            txtMessage.Text = ""
            misErrors = 0
            mErrMessage = ""
            ' A number is assigned only when the box is blank or shows **NEW**. ChckSRTVno
            ' receives the branch, voucher type, two-digit year and the two prefixes joined by a
            ' dash; for prefixes S1 and L2 the last argument is S1-L2.
            If Len(Trim(vochno.Text)) <= 0 Or vochno.Text = "**NEW**" Then vochno.Text = ChckSRTVno(Val(brancode.Text), vochtype.Text, Format(vochdate.Value, "yy"), Trim(sunitprefix.Text) + "-" + Trim(locaprefix.Text))
            mQuery = "brancode=" & Val(brancode.Text) & " and  vochtype='" & Replace(Trim(vochtype.Text), "'", "''") & "' "
            mQuery = mQuery & "and vochno='" & Replace(Trim(vochno.Text), "'", "''") & "' "
            ' If a header with this branch, type and number already exists, the insert is skipped
            ' and control goes straight to the update. Re-saving an existing voucher therefore
            ' never creates a duplicate header.
            If check_tranexist(dsnCompType, dsnCompStr, "glmast" & sYearTag, mQuery) = True Then
                GoTo tagmsts
            End If
            ' Inserts only the key columns, the active flag and the entry user and time. All the
            ' other header fields are filled by the update that follows, which runs for new and
            ' existing vouchers alike.
            mQuery = "Insert Into glmast" & sYearTag & "(brancode,vochtype,vochno,"
            mQuery = mQuery & "iscancel,cancuser,cancdate,entruser,entrdate) "
            mQuery = mQuery & "Values(" & Val(brancode.Text) & ",'" & Replace(vochtype.Text, "'", "''") & "',"
            mQuery = mQuery & "'" & Replace(Trim(vochno.Text), "'", "''") & "',"
            mQuery = mQuery & "0,'',''," & "'" & sUserId & "'," & "'" & Format(Now, "yyyyMMdd HH:mm") & "'"
            mQuery = mQuery & ")"
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <= 0 Then
                CurRec = VariantType.Null
            Else
                ' On failure the failing SQL is shown together with the error text, and the save
                ' stops before any line rows are touched.
                MsgBox(mQuery & " - " & mErrMessage)
                Exit Sub
            End If
tagmsts:
            ' Writes every header field. Name, phone and remarks have their quotes removed rather
            ' than doubled, unlike the other text fields. vochseqno is always set to 21. iscancel
            ' is reset to 0, so saving a voucher also reinstates it if it had been cancelled.
            If Len(Trim(mErrMessage)) <= 0 Then
                mQuery = "Update glmast" & sYearTag & " Set "
                mQuery = mQuery & "vochdate='" & Format(vochdate.Value, "yyyy/MM/dd") & "',"
                mQuery = mQuery & "locacode=" & Val(locacode.Text) & ","
                mQuery = mQuery & "locadesc='" & Trim(Replace(locadesc.Text, "'", "''")) & "',"
                mQuery = mQuery & "locaprefix='" & Replace(locaprefix.Text, "'", "''") & "',"
                mQuery = mQuery & "sunitcode=" & Val(sunitcode.Text) & ","
                mQuery = mQuery & "sunitdesc='" & Trim(Replace(sunitdesc.Text, "'", "''")) & "',"
                mQuery = mQuery & "sunitprefix='" & Replace(sunitprefix.Text, "'", "''") & "',"
                mQuery = mQuery & "corrcode='" & Replace(corrcode.Text, "'", "''") & "',"
                mQuery = mQuery & "corrdesc='" & Trim(Replace(prtyname.Text, "'", "")) & "',"
                mQuery = mQuery & "prtyname='" & Trim(Replace(prtyname.Text, "'", "")) & "',"
                mQuery = mQuery & "telno='" & Trim(Replace(telno.Text, "'", "")) & "',"
                mQuery = mQuery & "spercode='" & Replace(spercode.Text, "'", "''") & "',"
                mQuery = mQuery & "sperdesc='" & Replace(sperdesc.Text, "'", "''") & "',"
                mQuery = mQuery & "refno='" & Replace(refno.Text, "'", "''") & "',"
                mQuery = mQuery & "cartamnt=" & Val(cartamnt.Text) & ","
                mQuery = mQuery & "invdisca=" & Val(invdisca.Text) & ","
                mQuery = mQuery & "invdiscp=" & Val(invdiscp.Text) & ","
                mQuery = mQuery & "remarks='" & Trim(Replace(remarks.Text, "'", "")) & "',"
                mQuery = mQuery & "vochseqno=21,"
                mQuery = mQuery & "salesamnt=" & Val(nnetamnt.Text) & ","
                mQuery = mQuery & "iscancel=0,cancuser='',cancdate=null,"
                mQuery = mQuery & "updtuser='" & sUserId & "',"
                ' updtdate uses yyyy/MM/dd while entrdate on insert uses yyyyMMdd.
                mQuery = mQuery & "updtdate='" & Format(Now, "yyyy/MM/dd HH:mm") & "' "
                mQuery = mQuery & "where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) > 0 Then
                    MsgBox(mErrMessage)
                    Exit Sub
                End If
            End If
            ''Updating ictran master
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Existing lines are flagged iscancel=1 instead of being deleted now. The new
                ' lines are inserted with iscancel 0, so the delete further on removes only the
                ' old rows. A failure between the two steps leaves the old lines flagged but still
                ' present.
                mQuery = "update ictran" & sYearTag & " set iscancel=1 Where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) > 0 Then
                    MsgBox(mErrMessage)
                    Exit Sub
                End If
            End If
            llstr = ""
            srnostr = ""
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Builds one SQL batch with a statement per grid row, each ending in a semicolon,
                ' and sends it in a single exec_sql call after the loop.
                mtranno = 0
                For I As Integer = 0 To DataGridView1.Rows.Count - 1
                    ' Rows without an item code add nothing to the batch.
                    If IsDBNull(DataGridView1.Rows(I).Cells("itemcode").Value) = True Then GoTo NxtRec
                    Dim lnitemcode As Double = 0
                    lnitemcode = Val(DataGridView1.Rows(I).Cells("itemcode").Value)
                    Dim lnAvgCostRate As Double = 0
                    Dim lnqty As Double = 0
                    ' The cost rate is fetched per item for this branch and voucher and is used
                    ' for the cost and debit amounts below.
                    lnAvgCostRate = GetCostRate(Val(brancode.Text), lnitemcode, vochtype.Text, vochno.Text)
                    srnostr = ""
                    mtranno = 0
                    ' A blank tranno on a row is saved as 0.
                    If IsDBNull(DataGridView1.Rows(I).Cells("tranno").Value) = True Then
                    Else
                        mtranno = Val(DataGridView1.Rows(I).Cells("tranno").Value)
                    End If
                    llstr = llstr & "Insert Into ictran" & sYearTag & "(brancode,vochtype,vochno,tranno,"
                    llstr = llstr & "vochdate,locacode,itemcode,itemdesc,"
                    llstr = llstr & "qty,qtyc,qtyp,rate,amount,"
                    llstr = llstr & "discpct,discamnt,staxpct,staxamnt,netamnt,"
                    llstr = llstr & "calccost,costqty,costrate,costamnt,"
                    llstr = llstr & "stcktran,drcrtype,drcrsign,"
                    llstr = llstr & "drqty,dramount,crqty,cramount,itemremarks,batchid,"
                    llstr = llstr & "iscancel) "
                    llstr = llstr & "Values(" & Val(brancode.Text) & ",'" & Replace(vochtype.Text, "'", "''") & "','" & Replace(vochno.Text, "'", "''") & "',"
                    llstr = llstr & mtranno & ","
                    llstr = llstr & "'" & Format(vochdate.Value, "yyyy/MM/dd") & "',"
                    llstr = llstr & Val(locacode.Text) & ","
                    If IsDBNull(DataGridView1.Rows(I).Cells("itemcode").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("itemcode").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("itemdesc").Value) = True Then
                        llstr = llstr & "'',"
                    Else
                        llstr = llstr & "'" & Replace(Trim(DataGridView1.Rows(I).Cells("itemdesc").Value), "'", "''") & "',"
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("qty").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("qty").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("qtyc").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("qtyc").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("qtyp").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("qtyp").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("rate").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("rate").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("amount").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("amount").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("discpct").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("discpct").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("discamnt").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("discamnt").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("staxpct").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("staxpct").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("staxamnt").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("staxamnt").Value) & ","
                    End If
                    If IsDBNull(DataGridView1.Rows(I).Cells("netamnt").Value) = True Then
                        llstr = llstr & "0,"
                    Else
                        llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("netamnt").Value) & ","
                    End If
                    ' The cost columns are fixed as follows: calccost 1, costqty is the negated
                    ' quantity, costamnt is quantity times cost rate rounded to 2 places. For qty
                    ' 4 at rate 12.5 this gives costqty -4 and costamnt 50.
                    llstr = llstr & "1,"
                    llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("qty").Value) * -1 & ","
                    llstr = llstr & lnAvgCostRate & ","
                    llstr = llstr & Round(Val(DataGridView1.Rows(I).Cells("qty").Value) * lnAvgCostRate, 2) & ","
                    ' Each line is written as a stock debit: stcktran 1, drcrtype D, drcrsign 1.
                    ' The debit quantity and amount equal the quantity and cost amount, and the
                    ' credit side is 0.
                    llstr = llstr & "1,"
                    llstr = llstr & "'D',1,"
                    llstr = llstr & "" & Val(DataGridView1.Rows(I).Cells("qty").Value) & ","
                    llstr = llstr & Round(Val(DataGridView1.Rows(I).Cells("qty").Value) * lnAvgCostRate, 2) & ","
                    llstr = llstr & "0,"
                    llstr = llstr & "0,"
                    If IsDBNull(DataGridView1.Rows(I).Cells("itemremarks").Value) = True Then
                        llstr = llstr & "'',"
                    Else
                        llstr = llstr & "'" & Replace(Trim(DataGridView1.Rows(I).Cells("itemremarks").Value), "'", "''") & "',"
                    End If
                    ' srnostr is empty here, so ictran lines carry an empty batchid. The per-batch
                    ' split is stored in icbatchtran further on.
                    llstr = llstr & "'" & Replace(Trim(srnostr), "'", "''") & "',"
                    llstr = llstr & "0);"

NxtRec:
                Next
            End If
            ''updating batch
            If Len(Trim(mErrMessage)) <= 0 And Len(Trim(llstr)) > 0 Then
                ' If no grid row had an item code the batch is empty and is skipped. The old lines
                ' are still deleted next, so the voucher ends with no lines.
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, llstr)
                If Len(Trim(mErrMessage)) > 0 Then
                    MsgBox(mErrMessage)
                    Exit Sub
                End If

            End If


            ''deleting cancelled records fromictran
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Removes only the lines flagged by the earlier update, leaving the rows just
                ' inserted.
                mQuery = "Delete From ictran" & sYearTag & " Where iscancel=1 and vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) > 0 Then
                    MsgBox(mErrMessage)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' netamnt is recomputed in the database as amount minus discount plus tax,
                ' overriding the grid value. For example, 100 - 10 + 5 gives 95, and a null
                ' discount or tax counts as 0.
                mQuery = "update ictran" & sYearTag & " set netamnt=(amount-isnull(discamnt,0))+isnull(staxamnt,0) Where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) > 0 Then
                    MsgBox(mErrMessage)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                If Len(Trim(mErrMessage)) <= 0 Then
                    ' The voucher's previous batch rows are flagged cancelled first. The balance
                    ' query below ignores cancelled rows, so this voucher's own earlier entries do
                    ' not count toward batch balances during reallocation.
                    mQuery = "Update ICBatchMast" & sYearTag & " set "
                    mQuery = mQuery & "iscancel=1 Where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Len(Trim(mErrMessage)) > 0 Then
                        MsgBox(mErrMessage)
                        Exit Sub
                    End If
                End If
                If Len(Trim(mErrMessage)) <= 0 Then
                    mQuery = "Update ICBatchTran" & sYearTag & " set "
                    mQuery = mQuery & "iscancel=1 Where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Len(Trim(mErrMessage)) > 0 Then
                        MsgBox(mErrMessage)
                        Exit Sub
                    End If
                End If

                ' Re-reads the lines just saved, ordered by tranno, so the batch allocation uses
                ' the stored quantities and line numbers rather than the grid.
                mQuery = "Select b.tranno,b.itemcode,c.itemdesc,c.packsize,c.pkngunit,c.measunit,"
                mQuery = mQuery & "b.porqty,b.qty,b.qtyc,b.qtyp,b.rate,b.amount,b.discpct,b.discamnt,"
                mQuery = mQuery & "b.staxpct,b.staxamnt,b.netamnt,b.porno,b.itemremarks "
                mQuery = mQuery & "From (ictran" & sYearTag & " b "
                mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode) "
                mQuery = mQuery & "where b.brancode=" & Val(brancode.Text) & " "
                mQuery = mQuery & "and b.vochtype='" & Replace(vochtype.Text, "'", "''") & "' and b.vochno='" & Replace(vochno.Text, "'", "''") & "' "
                mQuery = mQuery & "order by b.tranno "
                Dim dsoR As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
                For Rec As Integer = 0 To dsoR.Rows.Count - 1
                    If IsDBNull(dsoR.Rows(Rec).Item("itemcode")) = False Then
                        Dim mitemcode As Double = 0
                        Dim mqty As Double = 0
                        srnostr = ""
                        Dim lnbatchqty As Double = 0
                        Dim mItemTranno As Double = 0
                        ' Item, quantity and tranno are read from the saved line Rec
                        ' of dsoR, ordered by tranno.
                        If IsDBNull(dsoR.Rows(Rec).Item("itemcode")) = True Then
                        Else
                            mitemcode = Val(dsoR.Rows(Rec).Item("itemcode"))
                        End If
                        If IsDBNull(dsoR.Rows(Rec).Item("QTY")) = True Then
                        Else
                            mqty = Val(dsoR.Rows(Rec).Item("QTY"))
                        End If
                        mItemTranno = 0
                        If IsDBNull(dsoR.Rows(Rec).Item("tranno")) = True Then
                        Else
                            mItemTranno = Val(dsoR.Rows(Rec).Item("tranno"))
                        End If
                        srnostr = ""
                        mQuery = ""
                        ' Per batch of this item, the balance is the opening batchqty in
                        ' icbatchmast plus the signed movements in icbatchtran, active rows only.
                        ' The query does not filter by branch or location. Only batches with a
                        ' positive balance are returned, sorted by batchid and then rate.
                        mQuery = mQuery & "select dt.batchid,x.batchrate,sum(isnull(dt.batchqty,0)) as batchqty "
                        mQuery = mQuery & "from ("
                        mQuery = mQuery & "select a.batchid,sum(isnull(a.batchqty,0)) as batchqty "
                        mQuery = mQuery & "from icbatchmast" & sYearTag & " a where (a.iscancel is null or a.iscancel<=0) and a.itemcode=" & mitemcode & " "
                        mQuery = mQuery & "group by a.batchid "
                        mQuery = mQuery & "union all "
                        mQuery = mQuery & "select a.batchid,sum(isnull(a.batchqty,0)*isnull(a.drcrsign,0)) "
                        mQuery = mQuery & "from icbatchtran" & sYearTag & " a where (a.iscancel is null or a.iscancel<=0) and a.itemcode=" & mitemcode & " "
                        mQuery = mQuery & "group by a.batchid "
                        mQuery = mQuery & ") dt "
                        mQuery = mQuery & "left join icbatchmast" & sYearTag & " x on x.itemcode=" & mitemcode & " and x.batchid=dt.batchid "
                        mQuery = mQuery & "group by dt.batchid,x.batchrate "
                        mQuery = mQuery & "having sum(isnull(dt.batchqty,0))>0 "
                        mQuery = mQuery & "order by 1,2 "
                        Dim dsoBK As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
                        For Bk As Integer = 0 To dsoBK.Rows.Count - 1
                            ' The batch id and balance are reset for every batch, so a null value
                            ' in one row cannot carry over the previous batch's data.
                            srnostr = ""
                            lnbatchqty = 0
                            If IsDBNull(dsoBK.Rows(Bk).Item("batchid")) = True Then
                            Else
                                srnostr = dsoBK.Rows(Bk).Item("batchid")
                            End If
                            If IsDBNull(dsoBK.Rows(Bk).Item("batchqty")) = True Then
                            Else
                                lnbatchqty = Val(dsoBK.Rows(Bk).Item("batchqty"))
                            End If
                            ' The returned quantity is taken from the batches in query order, and
                            ' each batch gets the smaller of its balance and what is still left.
                            ' For example, returning 12 against batches holding 7 and 10 writes 7
                            ' and then 5. These rows carry drcrsign 1, as returned stock comes in.
                            If lnbatchqty > 0 And mqty > 0 Then
                                If lnbatchqty > mqty Then
                                    lnbatchqty = mqty
                                End If
                                mqty = mqty - lnbatchqty
                                mQuery = "Insert Into icbatchtran" & sYearTag & "(brancode,vochtype,vochno,vochdate,"
                                mQuery = mQuery & "tranno,locacode,itemcode,batchid,batchqty,drcrsign,iscancel) "
                                mQuery = mQuery & "Values(" & Val(brancode.Text) & ",'" & Replace(vochtype.Text, "'", "''") & "','" & Replace(vochno.Text, "'", "''") & "',"
                                mQuery = mQuery & "'" & Format(vochdate.Value, "yyyy/MM/dd") & "',"
                                mQuery = mQuery & mItemTranno & "," & Val(locacode.Text) & "," & mitemcode & ",'" & Replace(srnostr, "'", "''") & "',"
                                mQuery = mQuery & lnbatchqty & ",1,"
                                mQuery = mQuery & "0)"
                                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                                If Len(Trim(mErrMessage)) > 0 Then
                                    MsgBox(mErrMessage)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Any quantity left once all batches are used is recorded under the batch
                        ' id no-batch. For a return of 12 against batches holding only 7 in total,
                        ' the remaining 5 goes here.
                        If mqty > 0 Then
                            mQuery = "Insert Into icbatchtran" & sYearTag & "(brancode,vochtype,vochno,vochdate,"
                            mQuery = mQuery & "tranno,locacode,itemcode,batchid,batchqty,drcrsign,iscancel) "
                            mQuery = mQuery & "Values(" & Val(brancode.Text) & ",'" & Replace(vochtype.Text, "'", "''") & "','" & Replace(vochno.Text, "'", "''") & "',"
                            mQuery = mQuery & "'" & Format(vochdate.Value, "yyyy/MM/dd") & "',"
                            mQuery = mQuery & mItemTranno & "," & Val(locacode.Text) & "," & mitemcode & ",'" & "no-batch',"
                            mQuery = mQuery & mqty & ",1,"
                            mQuery = mQuery & "0)"
                            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                            If Len(Trim(mErrMessage)) > 0 Then
                                MsgBox(mErrMessage)
                                Exit Sub
                            End If
                        End If

                    End If
                Next
                ' With the new batch rows in place, the flagged rows for this voucher are deleted
                ' from both batch tables.
                mQuery = "delete from ICBatchMast" & sYearTag & " where iscancel>=1 and "
                mQuery = mQuery & "brancode=" & Val(brancode.Text) & " and vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) > 0 Then
                    MsgBox(mErrMessage)
                    Exit Sub
                End If
                mQuery = "delete from ICBatchTran" & sYearTag & " where iscancel>=1 and "
                mQuery = mQuery & "brancode=" & Val(brancode.Text) & " and vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) > 0 Then
                    MsgBox(mErrMessage)
                    Exit Sub
                End If
            End If

            ' Runs for every voucher that reaches this point, using the branch, type and number as
            ' text.
            GenrGLLink(brancode.Text, vochtype.Text, vochno.Text)

            ' Each earlier failure exits the sub, so this branch reports an error only if
            ' mErrMessage is non-empty at this point.
            If Len(Trim(mErrMessage)) > 0 Then
                misErrors = misErrors + 1
                txtMessage.Text = mErrMessage
                MsgBox("Saving Failed ...... " & Trim(mErrMessage))
            Else
                ' On success the voucher date is kept in mCurrDate, AddMode and CurRec are
                ' cleared, and the form is refreshed and re-enabled.
                mCurrDate = vochdate.Value
                AddMode = VariantType.Empty
                CurRec = VariantType.Null
                Call RefrForm()
                Call ActiForm()
            End If
        End If
    End Sub

End Class
