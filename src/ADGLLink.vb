''' <summary>
''' Keeps the gltranlink posting rows for a single voucher, identified by branch, voucher type and
''' voucher number, in step with that voucher's source rows. It does this by running SQL statements
''' through exec_sql against the table set chosen by sYearTag. RemoveGLLink only flags the voucher's
''' existing gltran and gltranlink rows as cancelled. GenrGLLink flags those same rows, inserts
''' fresh gltranlink rows built by a branch picked from the voucher type, and then deletes the
''' flagged rows. Both routines clean caller values with SqlNumber and SqlText before putting them
''' into SQL text. The module-level fields mQuery, mErrMessage and mtranno are overwritten by each
''' step. A non-blank message from exec_sql is shown together with the query, and the routine stops
''' before any later statement runs.
''' </summary>
Module ADGLLink
    ''' <summary>
    ''' Holds the SQL statement currently being built. Each step assigns a new text to it and then
    ''' appends to that, so no statement carries text left over from the step before.
    ''' </summary>
    Dim mQuery As String
    Dim mstrPass As String
    ''' <summary>
    ''' Counter for tranno values. In the PUR, PRT, CSL, SLS, SRT and CSR branches it is set to 100
    ''' and incremented before each insert, so the invoice-level discount row gets 101 and the
    ''' cartage row gets 102. The item rows in those branches take ictran's own tranno instead.
    ''' </summary>
    Dim mtranno As Integer = 0
    Dim mvochtype, mvochno, mcliniccode As String
    ''' <summary>
    ''' Receives the return value of each exec_sql call. A result that is blank after Trim counts as
    ''' success. Any other value is displayed and ends the routine.
    ''' </summary>
    Dim mErrMessage As String
    Dim mconsshare As Double = 0, mincmamnt As Double = 0, mshareamnt As Double = 0
    Dim msharecode As String = "", tservchgs As Double = 0, mincmcode As String = ""

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling every apostrophe. For
    ''' example, AB'C becomes AB''C, which the statements then wrap as 'AB''C'. Convert.ToString
    ''' turns Nothing into an empty string, so a missing value gives ''.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the trimmed text unquoted when IsNumeric accepts it, and the bare keyword NULL when
    ''' it does not. For example, " 12 " gives 12 and "12a" gives NULL. The result is concatenated
    ''' straight after "brancode=" in every WHERE clause.
    ''' </summary>
    Private Function SqlNumber(ByVal value As Object) As String
        Dim text As String = Trim(Convert.ToString(value))
        If IsNumeric(text) Then
            Return text
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Marks a voucher's posting rows as cancelled by setting iscancel=1, first in gltran and then
    ''' in gltranlink, and deletes nothing. Flagged rows share that value with the rows GenrGLLink
    ''' flags before its final delete. The parameters have no declared type and are overwritten with
    ''' their cleaned text forms.
    ''' </summary>
    Public Sub RemoveGLLink(ByVal m_brancode, ByVal m_vochtype, ByVal m_vochno)
        ' Each argument is replaced by its cleaned form before any query is assembled. The branch
        ' code goes in unquoted. The voucher type and number go inside quotes.
        m_brancode = SqlNumber(m_brancode)
        m_vochtype = SqlText(m_vochtype)
        m_vochno = SqlText(m_vochno)

        ' Every table name gets sYearTag appended, so all statements here act on the same year's
        ' set of tables. INT_ADD and INT_LESS rows stand under type INT, as GenrGLLink writes them.
        If m_vochtype = "INT_ADD" Or m_vochtype = "INT_LESS" Then m_vochtype = "INT"
        ' gltran is flagged before gltranlink. If the first update reports an error, the routine
        ' exits and gltranlink is left unflagged.
        mQuery = "update gltran" & sYearTag & " set iscancel=1 "
        mQuery = mQuery + "Where brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
        ' exec_sql returns a message string, and only a result that is blank after Trim lets the
        ' routine go on.
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        If Not Len(Trim(mErrMessage)) = 0 Then
            ' The message box shows the error followed by the full statement text, which gives the
            ' exact SQL that failed.
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If

        ' Same filter as the gltran update, so both tables are flagged for the same branch, type
        ' and number.
        mQuery = "update gltranlink" & sYearTag & " set iscancel=1 "
        mQuery = mQuery + "Where brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        If Not Len(Trim(mErrMessage)) = 0 Then
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the gltranlink rows for one voucher. It flags the existing rows, inserts new rows
    ''' with iscancel 0 using SQL chosen by voucher type, and at the end deletes the flagged rows.
    ''' Every insert uses INSERT...SELECT, so it adds as many rows as its SELECT returns, including
    ''' none. A type that matches no branch gets no inserts, and its flagged rows are still deleted,
    ''' so the voucher ends with no rows for that type.
    ''' </summary>
    Public Sub GenrGLLink(ByVal m_brancode, ByVal m_vochtype, ByVal m_vochno)
        ' Each branch sets its own remark string. Only mRemarks2 and mRemarks7 go into inserted
        ' remark columns. mRemarks2, mRemarks7 and mRemarks9 to mRemarks11 also feed the closing
        ' drremarksm/crremarksm update of their branch.
        Dim mRemarks, mRemarks1, mRemarks2, mRemarks3 As String
        Dim mRemarks4, mRemarks5, mRemarks6, mRemarks7, mRemarks8, mRemarks9, mRemarks10, mRemarks11 As String
        Dim mryear As String

        ' Cleaned once here. Every statement below embeds these values directly.
        m_brancode = SqlNumber(m_brancode)
        m_vochtype = SqlText(m_vochtype)
        m_vochno = SqlText(m_vochno)

        ' Cleared so the Len(Trim(mErrMessage)) <= 0 tests inside the branches do not see a
        ' message left over from an earlier call, since the field lives at module level.
        mErrMessage = ""

        ' Old rows are flagged first and deleted only after all inserts for the type have run. The
        ' iscancel value, 1 for old and 0 for new, is the only thing that separates them at the
        ' end. INT_ADD and INT_LESS rows are written under type INT, so they are flagged as INT.
        Dim mlinktype As String = IIf(m_vochtype = "INT_ADD" Or m_vochtype = "INT_LESS", "INT", m_vochtype)
        ' If this flagging update fails, nothing is inserted or deleted, and the voucher's rows
        ' stay as they were.
        mQuery = "update gltran" & sYearTag & " set iscancel=1 "
        mQuery = mQuery + "Where brancode=" & m_brancode & " and vochtype='" & mlinktype & "' and vochno='" & m_vochno & "' "
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        If Not Len(Trim(mErrMessage)) = 0 Then
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If

        ' After this update the old link rows hold iscancel=1. Every insert below writes 0, so
        ' until the closing delete the voucher holds both old and new rows under the same keys.
        mQuery = "update gltranlink" & sYearTag & " set iscancel=1 "
        mQuery = mQuery + "Where brancode=" & m_brancode & " and vochtype='" & mlinktype & "' and vochno='" & m_vochno & "' "
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        If Not Len(Trim(mErrMessage)) = 0 Then
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If

        ' INT_ADD posts one row per live ictran line. It debits the item's purccode from
        ' icitemctrl and credits glmast's corrcode, with netamnt on both sides so each row
        ' balances by itself.
        If m_vochtype = "INT_ADD" Then
            mRemarks = "TO RECORD PURCHASES "

            ' From here on the voucher type is INT. The ictran filter and the final deletes use
            ' INT, as the cancel step above did.
            m_vochtype = "INT"
            ' Column order must match the SELECT list below position by position. There are
            ' thirteen columns, ending with refno and iscancel.
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,iscancel) "
            mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            ' isnull turns a missing netamnt into 0, so a line with no net amount still gets a row
            ' with zero on both sides rather than null amounts.
            mQuery = mQuery + "d.purccode,a.corrcode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
            ' The remark joins the trimmed item description and party name. isnull replaces
            ' missing parts with '', so the text is never null even when a joined row is absent.
            mQuery = mQuery + "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            mQuery = mQuery + "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            ' refno comes from glmast's vochno. With the left join, an ictran line that has no
            ' matching glmast row still gets a row, but refno, corrcode and prtyname come out
            ' null.
            mQuery = mQuery + "a.vochno,0 "
            mQuery = mQuery + "From ictran" & sYearTag & " b "
            ' This branch matches glmast on tobrancode rather than brancode, so the party row is
            ' found by the branch the transfer goes to.
            mQuery = mQuery + "left join glmast" & sYearTag & " a on a.tobrancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
            mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
            ' A source line counts as live when its iscancel is null, zero or negative. The same
            ' test is used on ictran and glmast throughout this routine.
            mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
            mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "INT_LESS" Then
            mRemarks1 = "TO RECORD SALES "

            m_vochtype = "INT"
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,iscancel) "
            mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            mQuery = mQuery + "a.corrcode,d.salecode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
            mQuery = mQuery + "'Sold Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            mQuery = mQuery + "'Sold Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            mQuery = mQuery + "a.vochno,0 "
            mQuery = mQuery + "From ictran" & sYearTag & " b "
            ' glmast is matched here on fmbrancode, the branch the transfer comes from, where
            ' INT_ADD used tobrancode.
            mQuery = mQuery + "left join glmast" & sYearTag & " a on a.fmbrancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
            mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
            mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
            mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        End If

        ' After either INT branch, m_vochtype is INT, which matches none of the tests in this
        ' chain. Those vouchers therefore go straight to the closing deletes, which use INT.
        If m_vochtype = "DSP" Or m_vochtype = "RET" Or m_vochtype = "STO" Or m_vochtype = "STI" Then
            mRemarks2 = "TO RECORD CONSUMPTION "

            mtranno = 0

            ' Reaching this point means the last exec_sql returned a blank message, so this test
            ' passes. The same holds for the matching tests in the later branches.
            If Len(Trim(mErrMessage)) <= 0 Then
                ' DSP and STO debit conscode and credit purccode; RET and STI swap the two. Rows
                ' are grouped per voucher, conscode and purccode, so one line is written for
                ' each pair of codes, each with tranno 1.
                If m_vochtype = "DSP" Or m_vochtype = "STO" Then
                    mtranno = mtranno + 1

                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,iscancel) "
                    mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
                    ' The amount ignores the sign of each line. For example, costamnt values of
                    ' -40 and 25 under one code pair give abs(40 + 25) = 65. The direction of the
                    ' entry comes only from which code sits in the debit column.
                    mQuery = mQuery + "d.conscode,d.purccode,abs(sum(abs(b.costamnt))),abs(sum(abs(b.costamnt))),'" & mRemarks2 & "','" & mRemarks2 & "',"
                    mQuery = mQuery + "a.vochno,0 "
                    mQuery = mQuery + "From ictran" & sYearTag & " b "
                    ' Unlike the INT branches, the glmast match here uses brancode.
                    mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                    mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                    mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                    mQuery = mQuery + "where (b.iscancel Is null Or b.iscancel<=0) "
                    mQuery = mQuery + "And b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                    ' a.vochno is in the group because it is selected as refno. Items whose
                    ' control row is missing fall into one group with null codes and still produce
                    ' a row.
                    mQuery = mQuery + "group by b.brancode,b.vochtype,b.vochno,b.vochdate,d.conscode,d.purccode,a.vochno "

                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Not Len(Trim(mErrMessage)) = 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                Else
                    mtranno = mtranno + 1

                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,iscancel) "
                    mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
                    ' RET and STI put purccode in the debit column and conscode in the credit
                    ' column. The amount formula is the same as for DSP and STO.
                    mQuery = mQuery + "d.purccode,d.conscode,abs(sum(abs(b.costamnt))),abs(sum(abs(b.costamnt))),'" & mRemarks2 & "','" & mRemarks2 & "',"
                    mQuery = mQuery + "a.vochno,0 "
                    mQuery = mQuery + "From ictran" & sYearTag & " b "
                    mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                    mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                    mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                    mQuery = mQuery + "where (b.iscancel Is null Or b.iscancel<=0) "
                    mQuery = mQuery + "And b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                    mQuery = mQuery + "group by b.brancode,b.vochtype,b.vochno,b.vochdate,d.conscode,d.purccode,a.vochno "

                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Not Len(Trim(mErrMessage)) = 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If
            End If

            ' This update has no iscancel filter, so it also writes the remark onto the flagged
            ' old rows. Those rows are deleted at the end either way.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mRemarks2 & "',crremarksm='" & mRemarks2 & "' where brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "CCN" Then
            mRemarks3 = "TO RECORD CREDIT NOTE "
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
            mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
            ' For a CCN voucher, acctcode is debited and corrcode credited.
            mQuery = mQuery + "b.acctcode,b.corrcode,isnull(b.amount,0),isnull(b.amount,0),"
            mQuery = mQuery + "b.remarks,b.remarks,b.invno,b.invno,0 "
            mQuery = mQuery + "From glmast" & sYearTag & " b "
            mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
            mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "CDN" Then
            mRemarks4 = "TO RECORD DEBIT NOTE "
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
            mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
            mQuery = mQuery + "b.corrcode,b.acctcode,isnull(b.amount,0),isnull(b.amount,0),"
            mQuery = mQuery + "b.remarks,b.remarks,b.invno,b.invno,0 "
            mQuery = mQuery + "From glmast" & sYearTag & " b "
            mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
            mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "VCN" Then
            mRemarks5 = "TO RECORD CREDIT NOTE "
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
            mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
            mQuery = mQuery + "b.acctcode,b.corrcode,isnull(b.amount,0),isnull(b.amount,0),"
            mQuery = mQuery + "b.remarks,b.remarks,b.invno,b.invno,0 "
            mQuery = mQuery + "From glmast" & sYearTag & " b "
            mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
            mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "VDN" Then
            mRemarks6 = "TO RECORD DEBIT NOTE "
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
            mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
            mQuery = mQuery + "b.corrcode,b.acctcode,isnull(b.amount,0),isnull(b.amount,0),"
            mQuery = mQuery + "b.remarks,b.remarks,b.invno,b.invno,0 "
            mQuery = mQuery + "From glmast" & sYearTag & " b "
            mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
            mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "ADJ" Then
            mRemarks7 = "TO RECORD ADJUSTMENT "

            mtranno = 0

            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1

                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,iscancel) "
                mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
                ' The outer abs used by DSP is left out here, but a sum of absolute values is
                ' never negative, so the result is the same. For example, -10 and -5 give 15.
                mQuery = mQuery + "d.conscode,d.purccode,sum(abs(b.costamnt)),sum(abs(b.costamnt)),'" & mRemarks7 & "','" & mRemarks7 & "',"
                mQuery = mQuery + "a.vochno,0 "
                mQuery = mQuery + "From ictran" & sYearTag & " b "
                mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                mQuery = mQuery + "where (b.iscancel Is null Or b.iscancel<=0) "
                mQuery = mQuery + "And b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                mQuery = mQuery + "group by b.brancode,b.vochtype,b.vochno,b.vochdate,d.conscode,d.purccode,a.vochno "

                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Not Len(Trim(mErrMessage)) = 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If

            ' This update also has no iscancel filter, so the flagged rows receive the remark as
            ' well before they are deleted.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mRemarks7 & "',crremarksm='" & mRemarks7 & "' where brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "IMP" Then
            mRemarks8 = "TO RECORD IMPORT PURCHASES "
            ' First insert: one debit row per item line, debiting purccode by netamnt, with null
            ' read as 0.
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,iscancel) "
            mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            mQuery = mQuery + "d.purccode,'',isnull(b.netamnt,0),0,"
            mQuery = mQuery + "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            mQuery = mQuery + "'',"
            mQuery = mQuery + "a.vochno,0 "
            mQuery = mQuery + "From ictran" & sYearTag & " b "
            mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
            mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
            ' ictran lines typed ACCOUNTS are left out of both item inserts. The third insert
            ' takes its ACCOUNTS rows from ictranaccts instead.
            mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) and (b.trantype is null or b.trantype<>'ACCOUNTS') "
            mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

            ' Second insert: the credit half for each item line, crediting glmast's corrcode by
            ' the line's amount column. It shares its tranno with the debit row from the first
            ' insert.
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,iscancel) "
            mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            mQuery = mQuery + "'',a.corrcode,0,b.amount,"
            mQuery = mQuery + "'',"
            mQuery = mQuery + "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            mQuery = mQuery + "a.vochno,0 "
            mQuery = mQuery + "From ictran" & sYearTag & " b "
            mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
            mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
            mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) and (b.trantype is null or b.trantype<>'ACCOUNTS') "
            mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

            ' Third insert: one credit row per ACCOUNTS line in ictranaccts, crediting that line's
            ' acctcode by its amount, with remark text naming the party.
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,iscancel) "
            mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            mQuery = mQuery + "'',b.acctcode,0,b.amount,"
            mQuery = mQuery + "'','Import Purchased Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            mQuery = mQuery + "a.vochno,0 "
            mQuery = mQuery + "From ictranaccts" & sYearTag & " b "
            mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) and b.trantype='ACCOUNTS' "
            mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "PUR" Or m_vochtype = "PRT" Then
            mRemarks9 = "TO RECORD PURCHASES "
            If m_vochtype <> "PRT" Then
                If Len(Trim(mErrMessage)) <= 0 Then
                    ' PUR item rows debit purccode and credit corrcode by netamnt.
                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,iscancel) "
                    mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                    mQuery = mQuery + "d.purccode,a.corrcode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
                    mQuery = mQuery + "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                    mQuery = mQuery + "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                    mQuery = mQuery + "a.vochno,0 "
                    mQuery = mQuery + "From ictran" & sYearTag & " b "
                    mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                    mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                    mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                    mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
                    mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Not Len(Trim(mErrMessage)) = 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If

                ' Set to 100 before the extra rows. mtranno is incremented whether or not a row is
                ' inserted, so with a zero discount and 50 of cartage only the cartage row
                ' appears, and it carries tranno 102.
                mtranno = 100

                If Len(Trim(mErrMessage)) <= 0 Then
                    mtranno = mtranno + 1

                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                    mQuery = mQuery + "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                    ' PUR credits the invoice-level discount to the fixed account code written in
                    ' the SQL and debits corrcode. PRT swaps these two sides.
                    mQuery = mQuery + "a.corrcode,'4040010001',isnull(a.invdisca,0),isnull(a.invdisca,0),"
                    mQuery = mQuery + "'To Record Invoice Level Discount',"
                    mQuery = mQuery + "'To Record Invoice Level Discount',"
                    mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                    mQuery = mQuery + "From glmast" & sYearTag & " a "
                    ' A null or zero invdisca yields no row, so vouchers without a discount get no
                    ' discount line.
                    mQuery = mQuery + "where (a.iscancel is null or a.iscancel<=0) and isnull(a.invdisca,0)<>0 "
                    mQuery = mQuery + "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "

                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Not Len(Trim(mErrMessage)) = 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If

                If Len(Trim(mErrMessage)) <= 0 Then
                    mtranno = mtranno + 1

                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                    mQuery = mQuery + "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                    ' Cartage debits cartcode and credits corrcode. Like the discount row, it is
                    ' skipped when cartamnt is null or zero.
                    mQuery = mQuery + "a.cartcode,a.corrcode,isnull(a.cartamnt,0),isnull(a.cartamnt,0),"
                    mQuery = mQuery + "'To Record Cartage Expenses',"
                    mQuery = mQuery + "'To Record Cartage Expenses',"
                    mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                    mQuery = mQuery + "From glmast" & sYearTag & " a "
                    mQuery = mQuery + "where (a.iscancel is null or a.iscancel<=0) and isnull(a.cartamnt,0)<>0 "
                    mQuery = mQuery + "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "

                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Not Len(Trim(mErrMessage)) = 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If
            Else
                If Len(Trim(mErrMessage)) <= 0 Then
                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                    mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                    mQuery = mQuery + "a.corrcode,d.purccode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
                    mQuery = mQuery + "'Purchased Returned Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                    mQuery = mQuery + "'Purchased Returned Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                    mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                    mQuery = mQuery + "From ictran" & sYearTag & " b "
                    mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                    mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                    mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                    mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
                    mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Not Len(Trim(mErrMessage)) = 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If

                mtranno = 100

                If Len(Trim(mErrMessage)) <= 0 Then
                    mtranno = mtranno + 1

                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                    mQuery = mQuery + "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                    ' For PRT the fixed discount account is debited and corrcode credited.
                    mQuery = mQuery + "'4040010001',a.corrcode,isnull(a.invdisca,0),isnull(a.invdisca,0),"
                    mQuery = mQuery + "'To Record Invoice Level Discount',"
                    mQuery = mQuery + "'To Record Invoice Level Discount',"
                    mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                    mQuery = mQuery + "From glmast" & sYearTag & " a "
                    mQuery = mQuery + "where (a.iscancel is null or a.iscancel<=0) and isnull(a.invdisca,0)<>0 "
                    mQuery = mQuery + "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "

                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Not Len(Trim(mErrMessage)) = 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If

                If Len(Trim(mErrMessage)) <= 0 Then
                    mtranno = mtranno + 1

                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                    mQuery = mQuery + "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                    ' For PRT, cartage keeps the same direction as in PUR: cartcode debited,
                    ' corrcode credited.
                    mQuery = mQuery + "a.cartcode,a.corrcode,isnull(a.cartamnt,0),isnull(a.cartamnt,0),"
                    mQuery = mQuery + "'To Record Cartage Expenses',"
                    mQuery = mQuery + "'To Record Cartage Expenses',"
                    mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                    mQuery = mQuery + "From glmast" & sYearTag & " a "
                    mQuery = mQuery + "where (a.iscancel is null or a.iscancel<=0) and isnull(a.cartamnt,0)<>0 "
                    mQuery = mQuery + "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "

                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Not Len(Trim(mErrMessage)) = 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If
            End If

            ' This runs for both PUR and PRT after their inserts and stamps mRemarks9 on every row
            ' of the voucher.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mRemarks9 & "',crremarksm='" & mRemarks9 & "' where brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "CSL" Or m_vochtype = "SLS" Then
            mRemarks10 = "TO RECORD SALES "
            If Len(Trim(mErrMessage)) <= 0 Then
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                mQuery = mQuery + "a.corrcode,d.salecode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
                mQuery = mQuery + "'Sold Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery + "'Sold Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                mQuery = mQuery + "From ictran" & sYearTag & " b "
                mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
                mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Not Len(Trim(mErrMessage)) = 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If

            mtranno = 100

            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1

                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                mQuery = mQuery + "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' Sales discount debits the fixed account code in the SQL and credits corrcode.
                ' This is the reverse of the PUR discount row, and it uses a different fixed code.
                mQuery = mQuery + "'4010010001',a.corrcode,isnull(a.invdisca,0),isnull(a.invdisca,0),"
                mQuery = mQuery + "'To Record Invoice Level Discount',"
                mQuery = mQuery + "'To Record Invoice Level Discount',"
                mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                mQuery = mQuery + "From glmast" & sYearTag & " a "
                mQuery = mQuery + "where (a.iscancel is null or a.iscancel<=0) and isnull(a.invdisca,0)<>0 "
                mQuery = mQuery + "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "

                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Not Len(Trim(mErrMessage)) = 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If

            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1

                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                mQuery = mQuery + "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' For sales, cartage debits corrcode and credits cartcode, the reverse of the
                ' purchase branches.
                mQuery = mQuery + "a.corrcode,a.cartcode,isnull(a.cartamnt,0),isnull(a.cartamnt,0),"
                mQuery = mQuery + "'To Record Cartage Expenses',"
                mQuery = mQuery + "'To Record Cartage Expenses',"
                mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                mQuery = mQuery + "From glmast" & sYearTag & " a "
                mQuery = mQuery + "where (a.iscancel is null or a.iscancel<=0) and isnull(a.cartamnt,0)<>0 "
                mQuery = mQuery + "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "

                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Not Len(Trim(mErrMessage)) = 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If

            If Len(Trim(mErrMessage)) <= 0 Then
                ' COGS rows are written per ictran line, not grouped as in DSP. Each takes the
                ' line's own tranno, so it shares that tranno with the sales row from the same
                ' line.
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                mQuery = mQuery + "d.conscode,d.purccode,abs(b.costamnt),abs(b.costamnt),"
                mQuery = mQuery + "'To Record COGS Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery + "'To Record COGS Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                mQuery = mQuery + "From ictran" & sYearTag & " b "
                mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                ' Lines with zero cost get no COGS row. A null costamnt also fails the <>0 test in
                ' SQL, so such lines are skipped too.
                mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) and abs(b.costamnt)<>0 "
                mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Not Len(Trim(mErrMessage)) = 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If

            ' The remark update runs even if every insert above added no rows, because a SELECT
            ' that matches nothing is not an error.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mRemarks10 & "',crremarksm='" & mRemarks10 & "' where brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        ElseIf m_vochtype = "SRT" Or m_vochtype = "CSR" Then
            mRemarks11 = "TO RECORD SALES RETURNS "
            If Len(Trim(mErrMessage)) <= 0 Then
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                mQuery = mQuery + "d.salecode,a.corrcode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
                mQuery = mQuery + "'Sold Returned Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery + "'Sold Returned Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                mQuery = mQuery + "From ictran" & sYearTag & " b "
                mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
                mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Not Len(Trim(mErrMessage)) = 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If

            ' Same tranno numbering as the sales branch: the discount row is 101 and the cartage
            ' row is 102.
            mtranno = 100

            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1

                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                mQuery = mQuery + "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' Discount on a return debits corrcode and credits the same fixed code that the
                ' sales discount row debits.
                mQuery = mQuery + "a.corrcode,'4010010001',isnull(a.invdisca,0),isnull(a.invdisca,0),"
                mQuery = mQuery + "'To Record Invoice Level Discount',"
                mQuery = mQuery + "'To Record Invoice Level Discount',"
                mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                mQuery = mQuery + "From glmast" & sYearTag & " a "
                mQuery = mQuery + "where (a.iscancel is null or a.iscancel<=0) and isnull(a.invdisca,0)<>0 "
                mQuery = mQuery + "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "

                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Not Len(Trim(mErrMessage)) = 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If

            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1

                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                mQuery = mQuery + "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' Cartage on a return debits cartcode and credits corrcode, the reverse of the
                ' sales cartage row.
                mQuery = mQuery + "a.cartcode,a.corrcode,isnull(a.cartamnt,0),isnull(a.cartamnt,0),"
                mQuery = mQuery + "'To Record Cartage Expenses',"
                mQuery = mQuery + "'To Record Cartage Expenses',"
                mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                mQuery = mQuery + "From glmast" & sYearTag & " a "
                mQuery = mQuery + "where (a.iscancel is null or a.iscancel<=0) and isnull(a.cartamnt,0)<>0 "
                mQuery = mQuery + "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "

                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Not Len(Trim(mErrMessage)) = 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If

            If Len(Trim(mErrMessage)) <= 0 Then
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery + "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,pctrcode,iscancel) "
                mQuery = mQuery + "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                mQuery = mQuery + "d.purccode,d.conscode,abs(b.costamnt),abs(b.costamnt),"
                mQuery = mQuery + "'To Record COGS Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery + "'To Record COGS Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery + "a.vochno,a.pctrcode,0 "
                mQuery = mQuery + "From ictran" & sYearTag & " b "
                mQuery = mQuery + "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery + "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery + "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                ' As in the sales branch, zero or null costamnt lines produce no COGS row.
                mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) and abs(b.costamnt)<>0 "
                mQuery = mQuery + "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "

                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Not Len(Trim(mErrMessage)) = 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If

            ' Stamps mRemarks11 on all of the voucher's rows, including flagged ones, in the same
            ' way as the other branch updates.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mRemarks11 & "',crremarksm='" & mRemarks11 & "' where brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Not Len(Trim(mErrMessage)) = 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If

        End If

        ' Removes only rows still holding iscancel=1. Rows inserted above carry 0 and survive.
        ' m_vochtype has already become INT for INT_ADD and INT_LESS calls, so the delete reaches
        ' the rows that were flagged under INT.
        mQuery = "delete from gltran" & sYearTag & " where iscancel=1 and brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        If Not Len(Trim(mErrMessage)) = 0 Then
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If

        ' If the gltran delete fails, this delete does not run. The flagged link rows then stay
        ' next to the new ones until the voucher is processed again.
        mQuery = "delete from gltranlink" & sYearTag & " where iscancel=1 and brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        If Not Len(Trim(mErrMessage)) = 0 Then
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If

    End Sub

End Module
