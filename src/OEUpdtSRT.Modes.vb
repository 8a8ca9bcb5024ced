' Runs the screen modes of a voucher form, using the shared AddMode and CurRec values, where
' vbEmpty (0) means browsing and vbNull (1) means adding or editing. RefrForm either clears the
' fields or loads one voucher header from glmast. It then looks up the party account, refills the
' item grid and recomputes totals. ActiForm locks or unlocks controls for the current mode and
' then calls ButtRefr, which enables toolbar buttons from the same mode and the user's rights. The
' New, Edit and Cancel handlers change AddMode and CurRec before the form is rebuilt.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient


Partial Public Class OEUpdtSRT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts failed cancellations and is used as a plain number; RefrForm sets it to 0 when it
    ''' clears the form.
    ''' </summary>
    Dim misErrors As VariantType
    Dim mErrMessage As String

    ''' <summary>
    ''' Fills the form for the current mode. When editing an existing voucher (AddMode 1, CurRec
    ''' above 0), the whole clear/load block is skipped, so fields keep what the user sees; only the
    ''' account lookup, grid and totals run again.
    ''' </summary>
    Private Sub RefrForm()
   
        Dim Cmast, Gmast As DataTable
        
        ' Clears in browse mode, or when adding with no current record; for example, AddMode 0
        ' with CurRec 5 clears and then reloads voucher 5 below.
        If AddMode = vbEmpty Or (AddMode = vbNull And CurRec = vbEmpty) Then
            'clear all
            isCancel.Visible = False
            txtMessage.Text = ""
            misErrors = 0
            corrcode.Text = ""
            prtyname.Text = ""
            telno.Text = ""
            spercode.Text = ""
            sperdesc.Text = ""
            tamount.Text = 0
            tdiscamnt.Text = 0
            nnetamnt.Text = 0
            cartamnt.Text = 0
            cartamnt.Text = 0
            remarks.Text = ""
            invdiscp.Text = 0
            invdisca.Text = 0
            refno.Text = ""
            tstaxamnt.Text = 0.0
            ' A CurRec of 0 or less means there is no saved voucher to load, so only a new voucher
            ' gets defaults.
            If CurRec <= 0 Then
                If AddMode = vbNull Then
                    ' Marks the voucher number as not yet assigned; the real number is not set
                    ' here.
                    vochno.Text = "**NEW**"
                    vochdate.Value = Format(mCurrDate, sDTDefaultFMT)
                    locacode.Text = locadesc.SelectedValue
                    ' The location prefix is read from icloca for the location chosen in the
                    ' combo; Val turns an empty code into 0.
                    locaprefix.Text = getitem(dsnCompType, dsnCompStr, "select top 1 isnull(locaprefix,'') as locaprefix from icloca where isnull(iscancel,0)<=0 and locacode=" & Val(locacode.Text) & "")

                    sunitcode.Text = sunitdesc.SelectedValue
                    sunitprefix.Text = getitem(dsnCompType, dsnCompStr, "select top 1 isnull(sunitprefix,'') as sunitprefix from glsalesunits where isnull(iscancel,0)<=0 and sunitcode=" & Val(sunitcode.Text) & "")
                End If
            Else
                If Len(Trim(vochno.Text)) <> 0 Then
                    ' A voucher is identified by type, number and branch, with single quotes
                    ' doubled inside the literals; sYearTag is appended to the table name.
                    mQuery = "Select * from glmast" & sYearTag & " where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                    Gmast = getdata(dsnCompType, dsnCompStr, mQuery)
                    If Gmast.Rows.Count >= 1 Then
                        If IsDBNull(Gmast.Rows(0).Item("isCancel")) Then
                            isCancel.Visible = False
                        Else
                            ' An iscancel value above 0 shows the cancelled marker, and ButtRefr
                            ' then withholds edit, delete and print.
                            isCancel.Visible = IIf(Val(Gmast.Rows(0).Item("iscancel")) <= 0, False, True)
                        End If
                        If IsDBNull(Gmast.Rows(0).Item("vochdate")) Then
                        Else
                            vochdate.Value = Format(Gmast.Rows(0).Item("vochdate"), sDTDefaultFMT)
                        End If
                        If IsDBNull(Gmast.Rows(0).Item("corrcode")) Then
                            corrcode.Text = ""
                        Else
                            corrcode.Text = Gmast.Rows(0).Item("corrcode")
                        End If
                        If IsDBNull(Gmast.Rows(0).Item("refno")) Then
                            refno.Text = ""
                        Else
                            refno.Text = Gmast.Rows(0).Item("refno")
                        End If
                        If IsDBNull(Gmast.Rows(0).Item("remarks")) Then
                            remarks.Text = ""
                        Else
                            remarks.Text = Gmast.Rows(0).Item("remarks")
                        End If
                        If IsDBNull(Gmast.Rows(0).Item("cartamnt")) Then
                            cartamnt.Text = 0
                        Else
                            cartamnt.Text = Val(Gmast.Rows(0).Item("cartamnt"))
                        End If
                        ' When the stored discount is null, the 0 written during the clear step
                        ' above stays in place.
                        If IsDBNull(Gmast.Rows(0).Item("invdisca")) Then
                        Else
                            invdisca.Text = Val(Gmast.Rows(0).Item("invdisca"))
                        End If
                        If IsDBNull(Gmast.Rows(0).Item("invdiscp")) Then
                        Else
                            invdiscp.Text = Val(Gmast.Rows(0).Item("invdiscp"))
                        End If
                        spercode.Text = IIf(IsDBNull(Gmast.Rows(0).Item("spercode")), "", Gmast.Rows(0).Item("spercode"))
                        sperdesc.Text = IIf(IsDBNull(Gmast.Rows(0).Item("sperdesc")), "", Gmast.Rows(0).Item("sperdesc"))
                        If IsDBNull(Gmast.Rows(0).Item("locacode")) Then
                            locacode.Text = 0
                        Else
                            locacode.Text = Gmast.Rows(0).Item("locacode")
                        End If
                        If IsDBNull(Gmast.Rows(0).Item("locaprefix")) Then
                            locaprefix.Text = ""
                        Else
                            locaprefix.Text = Gmast.Rows(0).Item("locaprefix")
                        End If
                        ' The combo is moved only for a positive code, so a missing location (0)
                        ' leaves the combo's current choice.
                        If Val(locacode.Text) > 0 Then locadesc.SelectedValue = Val(locacode.Text)
                        If IsDBNull(Gmast.Rows(0).Item("sunitcode")) Then
                            sunitcode.Text = 0
                        Else
                            sunitcode.Text = Gmast.Rows(0).Item("sunitcode")
                        End If
                        If IsDBNull(Gmast.Rows(0).Item("sunitprefix")) Then
                            sunitprefix.Text = ""
                        Else
                            sunitprefix.Text = Gmast.Rows(0).Item("sunitprefix")
                        End If
                        If Val(sunitcode.Text) > 0 Then sunitdesc.SelectedValue = Val(sunitcode.Text)
                    End If
                End If
            End If
        End If
        ' Runs in every mode. If no account matches, for example with an empty corrcode, the party
        ' name and phone keep their current text.
        mQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & Replace(corrcode.Text, "'", "''") & "' "
        Cmast = getdata(dsnCompType, dsnCompStr, mQuery)
        If Cmast.Rows.Count >= 1 Then
            If IsDBNull(Cmast.Rows(0).Item("acctdesc")) Then
            Else
                prtyname.Text = Cmast.Rows(0).Item("acctdesc")
            End If
            If IsDBNull(Cmast.Rows(0).Item("telno")) Then
            Else
                telno.Text = Cmast.Rows(0).Item("telno")
            End If
        End If
        ' The grid is refilled before RefrTotal runs, so the totals reflect the reloaded lines.
        PopDataGridView1()
        RefrTotal()
    End Sub
    
    ''' <summary>
    ''' Sets which controls can be used: any AddMode of 1 or more unlocks entry, and browse mode (0)
    ''' makes the form read-only.
    ''' </summary>
    Private Sub ActiForm()
        TabControl1.SelectedTab = TabPage1
        vochdate.Enabled = AddMode >= vbNull
        ' Location and sales unit can be picked only for a voucher not yet saved (CurRec 0 or
        ' less). Their code and prefix boxes are read-only in both branches and are filled from
        ' the combo.
        If AddMode >= vbNull And CurRec <= 0 Then
            locadesc.Enabled = True
            locacode.ReadOnly = True
            locaprefix.ReadOnly = True
        Else
            locadesc.Enabled = False
            locacode.ReadOnly = True
            locaprefix.ReadOnly = True
        End If

        If AddMode >= vbNull And CurRec <= 0 Then
            sunitdesc.Enabled = True
            sunitcode.ReadOnly = True
            sunitprefix.ReadOnly = True
        Else
            sunitdesc.Enabled = False
            sunitcode.ReadOnly = True
            sunitprefix.ReadOnly = True
        End If
        refno.ReadOnly = AddMode < vbNull
        corrcode.ReadOnly = AddMode < vbNull
        h_corrcode.Enabled = AddMode >= vbNull
        sperdesc.Enabled = AddMode >= vbNull
        itemdesc.Visible = AddMode >= vbNull
        itemcode.Visible = AddMode >= vbNull
        GridStock.Visible = AddMode >= vbNull
        remarks.ReadOnly = AddMode < vbNull
        itemdesc.Visible = AddMode >= vbNull
        itemcode.Visible = AddMode >= vbNull
        txtpkngunit.Visible = AddMode >= vbNull
        txtpacksize.Visible = AddMode >= vbNull
        txtwtpunit.Visible = AddMode >= vbNull
        pkngunit.Visible = AddMode >= vbNull
        packsize.Visible = AddMode >= vbNull
        cartamnt.ReadOnly = AddMode < vbNull
        txtpacksize.Visible = AddMode >= vbNull
        txtwtpunit.Visible = AddMode >= vbNull
        txtpkngunit.Visible = AddMode >= vbNull
        packsize.Visible = AddMode >= vbNull
        measunit.Visible = AddMode >= vbNull
        pkngunit.Visible = AddMode >= vbNull
        DataGridView1.ReadOnly = AddMode < vbNull
        BAdd1.Enabled = AddMode >= vbNull
        BDel1.Enabled = AddMode >= vbNull
        invdisca.ReadOnly = AddMode < vbNull
        invdiscp.ReadOnly = AddMode < vbNull
        ' CurrentRow is Nothing when the grid has no rows; with Resume Next, the failing lines are
        ' skipped and the item fields keep their previous values.
        On Error Resume Next
        If AddMode >= vbNull Then
            If IsDBNull(DataGridView1.CurrentRow.Cells("itemcode").Value) Then
                itemcode.Text = 0
            Else
                itemcode.Text = Val(DataGridView1.CurrentRow.Cells("itemcode").Value)
            End If
            If IsDBNull(DataGridView1.CurrentRow.Cells("itemdesc").Value) Then
                itemdesc.Text = ""
            Else
                itemdesc.Text = Trim(DataGridView1.CurrentRow.Cells("itemdesc").Value)
            End If
            ShowStock()
        End If
        On Error GoTo 0
        ButtRefr()
        ' In browse mode it returns here, so focus moves to the date only when the date is
        ' editable.
        If AddMode = Nothing Then Exit Sub
        If vochdate.Enabled = True Then vochdate.Focus()
    End Sub

    ''' <summary>
    ''' Disables every button first, then enables by mode. Exit stays available in all modes.
    ''' </summary>
    Private Sub ButtRefr()
        cmdNew.Enabled = False
        cmdEdt.Enabled = False
        cmdDel.Enabled = False
        cmdSav.Enabled = False
        cmdRev.Enabled = False
        cmdExt.Enabled = True
        cmdPrvw.Enabled = False
        cmdPrnt.Enabled = False
        cmdPrev.Enabled = False
        cmdNext.Enabled = False
        If AddMode = vbEmpty Then
            cmdNew.Enabled = AlowAdd
            ' Edit, Cancel and Print each need the matching right, a saved record and a voucher
            ' that is not cancelled. For example, cancelled voucher 7 leaves only New, Prev, Next
            ' and Exit.
            cmdEdt.Enabled = AlowEdt And CurRec > 0 And isCancel.Visible = False
            cmdDel.Enabled = AlowDel And CurRec > 0 And isCancel.Visible = False
            cmdPrvw.Enabled = AlowPrnt And (CurRec > 0 And isCancel.Visible = False)
            cmdPrnt.Enabled = AlowPrnt And (CurRec > 0 And isCancel.Visible = False)
            cmdSav.Enabled = False
            cmdRev.Enabled = False
            cmdExt.Enabled = True
            cmdPrev.Enabled = True
            cmdNext.Enabled = True
        Else
            ' While adding or editing, only Save, Revert and Exit are offered.
            cmdSav.Enabled = True
            cmdRev.Enabled = True
        End If
    End Sub

    
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        TabControl1.SelectedTab = TabPage1
        ' New acts only from browse mode, setting AddMode to 1 and CurRec to 0 before InitReco
        ' rebuilds the form; in add or edit mode the click does nothing.
        If AddMode = vbEmpty Then
            AddMode = vbNull
            CurRec = vbEmpty
            InitReco()
        Else
           
        End If
    End Sub

    Private Sub cmdEdt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdt.Click
        TabControl1.SelectedTab = TabPage1
        ' Edit keeps CurRec, so RefrForm's clear/load block is skipped. Only the controls are
        ' unlocked here, and the loaded values stay.
        If AddMode = vbEmpty Then AddMode = vbNull
        ActiForm()
        
    End Sub

    ''' <summary>
    ''' Cancellation marks the voucher with iscancel=1 across its tables rather than deleting rows,
    ''' and it runs only in browse mode.
    ''' </summary>
    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click
        TabControl1.SelectedTab = TabPage1
        If AddMode = vbEmpty Then
            Dim mVochDate As Date = vochdate.Value
            ' If a cancellation has already failed (misErrors > 0), this exits before asking the
            ' user again, until a voucher is shown afresh (RefrForm clears the counter with the
            ' message). The counter is also reset after the user answers Yes.
            If misErrors > 0 Then Exit Sub
            Dim res
            res = MsgBox("Are You Sure, Cancel this document ?", MsgBoxStyle.YesNo, "Question")
            If res = vbYes Then
                misErrors = 0
                mErrMessage = ""
                ' Each of the five updates uses the same type, number and branch key. exec_sql's
                ' returned text is treated as an error when it is not blank, and each later step
                ' runs only if the previous text was blank.
                mQuery = "Update ictran" & sYearTag & " set "
                mQuery = mQuery & "iscancel=1 "
                mQuery = mQuery & "Where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <= 0 Then
                    mQuery = "Update gltran" & sYearTag & " set "
                    mQuery = mQuery & "iscancel=1 "
                    mQuery = mQuery & "Where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                End If
                If Len(Trim(mErrMessage)) <= 0 Then
                    mQuery = "Update glmast" & sYearTag & " set "
                    mQuery = mQuery & "iscancel=1,"
                    mQuery = mQuery & "cancuser='" & Replace(sUserId, "'", "''") & "',"
                    ' The cancellation time is written with a 24-hour clock to the minute,
                    ' alongside the cancelling user's id.
                    mQuery = mQuery & "cancdate='" & Format(Now, "yyyy/MM/dd HH:mm") & "' "
                    mQuery = mQuery & "Where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                End If
                If Len(Trim(mErrMessage)) <= 0 Then
                    mQuery = "Update ICBatchMast" & sYearTag & " set "
                    mQuery = mQuery & "iscancel=1 Where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                End If
                If Len(Trim(mErrMessage)) <= 0 Then
                    mQuery = "Update ICBatchTran" & sYearTag & " set "
                    mQuery = mQuery & "iscancel=1 Where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                End If
                ' The ledger link is removed only when the updates above succeeded.
                If Len(Trim(mErrMessage)) <= 0 Then Call ADGLLink.RemoveGLLink(brancode.Text, vochtype.Text, vochno.Text)
                ' On failure the error text stays in txtMessage and the form stays on the voucher,
                ' still in browse mode.
                If Len(Trim(mErrMessage)) > 0 Then
                    misErrors = misErrors + 1
                    txtMessage.Text = mErrMessage
                    MsgBox("Cancellation Failed ...... " & Trim(mErrMessage))
                Else
                    ' On success the voucher number is cleared and the form returns to browse mode
                    ' with no current record before InitReco rebuilds it.
                    MsgBox("Document Cancelled Seccessfully!")
                    vochno.Text = ""
                    AddMode = vbEmpty
                    CurRec = vbEmpty
                    InitReco()
                End If
            End If
        End If
    End Sub

End Class
