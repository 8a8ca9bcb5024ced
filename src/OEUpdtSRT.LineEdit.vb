' Recomputes one line of the DataGridView1 grid after a cell edit, and calls RefrTotal after edits
' and after user row deletions. Editing the item code looks the item up in the year-tagged icitems
' table. It copies the item's details into the row and into the detail textboxes, then takes its
' price from the item master or from icitemrate. Editing a quantity, rate, discount or tax cell
' recomputes only the cells that depend on it. The shared mQuery field holds each SQL string and
' is overwritten by every lookup.
Imports System.Data
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class OEUpdtSRT
    Inherits System.Windows.Forms.Form

#Disable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' Handles the end of a cell edit. It branches on the name of the grid's current column rather
    ''' than on e.ColumnIndex, and compares names without regard to case. The derived cells form one
    ''' chain: qty from qtyc, packsize and qtyp, then amount, discamnt, staxamnt and netamnt. Each
    ''' branch restarts the chain at the edited cell, so any cell earlier in the chain keeps its
    ''' value.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
#Enable Warning IDE1006 ' Naming Styles
        ' Runs only while AddMode is vbNull or above. The grid must also be editable and have
        ' rows, otherwise the totals are left unchanged.
        If AddMode >= vbNull Then
            ' Even when this test fails, control reaches SkipAmount, so RefrTotal still runs for
            ' every edit that passes the AddMode check.
            If DataGridView1.ReadOnly = False And DataGridView1.RowCount > 0 Then
                Dim mDtTbl As DataTable
                Dim mDtTbl1 As DataTable
                Dim mBatchRate As String
                Dim mSalePrice As Double
                ' Clears any earlier message by setting it to a single space, so only a problem
                ' found in this edit is shown.
                txtMessage.Text = " "
                With DataGridView1
                    If UCase(DataGridView1.Columns(.CurrentCell.ColumnIndex).Name) = "ITEMCODE" Then
                        ' Typing "?" in the code cell opens the item help. Its result replaces the
                        ' "?" before the lookup, so the query runs on the chosen code.
                        If DataGridView1.CurrentRow.Cells("itemcode").Value = "?" Then
                            DataGridView1.CurrentRow.Cells("itemcode").Value = HelpModule.HelpShow("itemcode", Name, "", "itemcode", "")
                        End If
                        ' Items count as active when iscancel and inactive are null or not above
                        ' zero. The code is passed through Val, so text such as "12abc" queries
                        ' item 12, and a blank cell queries item 0.
                        mQuery = "Select a.* "
                        mQuery = mQuery & "from icitems" & DLLModule.sYearTag & " a "
                        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) "
                        mQuery = mQuery & "and (a.inactive is null or a.inactive<=0) "
                        mQuery = mQuery & "and a.itemcode=" & Val(DataGridView1.CurrentRow.Cells("itemcode").Value) & " "
                        mDtTbl = DBFunctions.getdata(dsnCompType, dsnCompStr, mQuery)
                        txtMessage.Text = " "

                        ' With no matching item, the message and beep appear only when the code
                        ' cell holds non-blank text, so clearing a code is silent.
                        If mDtTbl.Rows.Count <= 0 Then
                            If Len(Trim(DataGridView1.CurrentRow.Cells("itemcode").Value)) > 0 Then
                                txtMessage.Text = "Invalid Code, please enter a valid one!"
                                .CurrentCell.Selected = True
                                Beep()
                            End If
                        Else
                            If IsDBNull(mDtTbl.Rows(0).Item("itemcode")) Then
                                ' The same message is suppressed on the grid's last row.
                                If Len(Trim(DataGridView1.CurrentRow.Cells("itemcode").Value)) > 0 And e.RowIndex <> (.Rows.Count - 1) Then
                                    txtMessage.Text = "Invalid Code, please enter a valid one!"
                                    .CurrentCell.Selected = True
                                    Beep()
                                End If
                            Else
                                ' Each master field goes to both a detail textbox and the grid
                                ' cell. A null field writes nothing, so that cell keeps whatever
                                ' the row held before, possibly from an earlier item.
                                If IsDBNull(mDtTbl.Rows(0).Item("itemdesc")) Then
                                Else
                                    itemdesc.Text = Trim(mDtTbl.Rows(0).Item("itemdesc"))
                                    DataGridView1.CurrentRow.Cells("itemdesc").Value = Trim(mDtTbl.Rows(0).Item("itemdesc"))
                                End If
                                If IsDBNull(mDtTbl.Rows(0).Item("packsize")) Then
                                Else
                                    packsize.Text = Val(mDtTbl.Rows(0).Item("packsize"))
                                    DataGridView1.CurrentRow.Cells("packsize").Value = Val(mDtTbl.Rows(0).Item("packsize"))
                                End If
                                If IsDBNull(mDtTbl.Rows(0).Item("pkngunit")) Then
                                Else
                                    pkngunit.Text = Trim(mDtTbl.Rows(0).Item("pkngunit"))
                                    DataGridView1.CurrentRow.Cells("pkngunit").Value = Trim(mDtTbl.Rows(0).Item("pkngunit"))
                                End If

                                If IsDBNull(mDtTbl.Rows(0).Item("measunit")) Then
                                Else
                                    measunit.Text = Trim(mDtTbl.Rows(0).Item("measunit"))
                                    DataGridView1.CurrentRow.Cells("measunit").Value = Trim(mDtTbl.Rows(0).Item("measunit"))
                                End If

                                If IsDBNull(mDtTbl.Rows(0).Item("staxpct")) Then
                                Else
                                    ' The tax percent is written only to the grid and has no
                                    ' detail textbox.
                                    DataGridView1.CurrentRow.Cells("staxpct").Value = Val(mDtTbl.Rows(0).Item("staxpct"))
                                End If
                                ' Reset for each lookup, so an item with no saleprice and no rate
                                ' row gets a rate of 0.
                                mBatchRate = ""
                                mSalePrice = 0
                                If IsDBNull(mDtTbl.Rows(0).Item("saleprice")) Then
                                Else
                                    mSalePrice = Val(mDtTbl.Rows(0).Item("saleprice"))
                                End If

                                ' The item code is quoted and has apostrophes doubled here, unlike
                                ' the numeric master query. The rate category is the first
                                ' pcatecode found for the account in corrcode, with null read as
                                ' 0. Only rates whose effedate is on or before the voucher date
                                ' qualify.
                                mQuery = "select * from icitemrate a "
                                mQuery = mQuery & "where a.itemcode='" & Replace(Trim(DataGridView1.CurrentRow.Cells("itemcode").Value), "'", "''") & "' "
                                mQuery = mQuery & "and a.pcatecode in(select top 1 isnull(x.pcatecode,0) as pcatecode from glaccts x "
                                mQuery = mQuery & "where x.acctcode='" & Replace(Trim(corrcode.Text), "'", "''") & "') "
                                mQuery = mQuery & "and a.effedate<='" & Format(vochdate.Value, sDtQuery) & "' "
                                ' Sorting by batchrate descending makes row 0 the highest
                                ' qualifying rate, not the most recently effective one.
                                mQuery = mQuery & "order by a.batchrate desc "
                                mDtTbl1 = DBFunctions.getdata(dsnCompType, dsnCompStr, mQuery)
                                ' With no rate row the sale price from the item master stays in
                                ' force; a rate row's batchrate replaces it.
                                If mDtTbl1.Rows.Count <= 0 Then
                                Else
                                    If IsDBNull(mDtTbl.Rows(0).Item("saleprice")) Then
                                    Else
                                        mSalePrice = Val(mDtTbl.Rows(0).Item("saleprice"))
                                    End If
                                    If IsDBNull(mDtTbl1.Rows(0).Item("batchrate")) Then
                                    Else
                                        ' mBatchRate is a String, so the number is stored as text
                                        ' and read back through Val. For example, a batchrate of
                                        ' 12.5 is stored as "12.5" and mSalePrice becomes 12.5. A
                                        ' null batchrate leaves the master sale price in place.
                                        mBatchRate = Val(mDtTbl1.Rows(0).Item("batchrate"))
                                        mSalePrice = Val(mBatchRate)
                                    End If
                                End If

                                ' Example: qtyc 2, packsize 12 and qtyp 5 give qty 2*12+5 = 29.
                                ' The rate cell is overwritten on every code edit, so a rate typed
                                ' earlier is lost when the code is re-entered.
                                DataGridView1.CurrentRow.Cells("qty").Value = Val(DataGridView1.CurrentRow.Cells("qtyc").Value) * Val(DataGridView1.CurrentRow.Cells("packsize").Value) + Val(DataGridView1.CurrentRow.Cells("qtyp").Value)
                                DataGridView1.CurrentRow.Cells("rate").Value = mSalePrice
                                DataGridView1.CurrentRow.Cells("amount").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("qty").Value) * Val(DataGridView1.CurrentRow.Cells("rate").Value), 2)
                                ' Example, taking calcDiv(5,100) as 0.05 and calcDiv(17,100) as
                                ' 0.17: rate 10.5 gives amount 304.5. Discount 5% of that is
                                ' 15.225, rounded to 15. Tax 17% of 289.5 is 49.215, rounded to
                                ' 49. Net is 304.5-15+49 = 338.5. Discount and tax round to whole
                                ' units, and Math.Round rounds midpoints to even.
                                DataGridView1.CurrentRow.Cells("discamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) * calcDiv(Val(DataGridView1.CurrentRow.Cells("discpct").Value), 100), 0)
                                DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                                DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                            End If
                        End If
                        If AddMode >= vbNull Then
                            ' Runs whether or not the lookup succeeded. The detail textboxes
                            ' therefore show what the grid row now holds, with a non-numeric code
                            ' showing as 0, before ShowStock is called.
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
                    ElseIf UCase(DataGridView1.Columns(.CurrentCell.ColumnIndex).Name) = "QTYC" Then
                        ' Editing the carton or piece count keeps the current rate and rebuilds
                        ' qty and every cell after it. The QTYP branch below does the same.
                        DataGridView1.CurrentRow.Cells("qty").Value = Val(DataGridView1.CurrentRow.Cells("qtyc").Value) * Val(DataGridView1.CurrentRow.Cells("packsize").Value) + Val(DataGridView1.CurrentRow.Cells("qtyp").Value)
                        DataGridView1.CurrentRow.Cells("amount").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("qty").Value) * Val(DataGridView1.CurrentRow.Cells("rate").Value), 2)
                        DataGridView1.CurrentRow.Cells("discamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) * calcDiv(Val(DataGridView1.CurrentRow.Cells("discpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                    ElseIf UCase(DataGridView1.Columns(.CurrentCell.ColumnIndex).Name) = "QTYP" Then
                        DataGridView1.CurrentRow.Cells("qty").Value = Val(DataGridView1.CurrentRow.Cells("qtyc").Value) * Val(DataGridView1.CurrentRow.Cells("packsize").Value) + Val(DataGridView1.CurrentRow.Cells("qtyp").Value)
                        DataGridView1.CurrentRow.Cells("amount").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("qty").Value) * Val(DataGridView1.CurrentRow.Cells("rate").Value), 2)
                        DataGridView1.CurrentRow.Cells("discamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) * calcDiv(Val(DataGridView1.CurrentRow.Cells("discpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                    ElseIf DataGridView1.Columns(.CurrentCell.ColumnIndex).Name.ToUpper = "RATE" Then
                        ' A negative rate leaves the sub before any recalculation or RefrTotal.
                        ' The negative value stays in the cell, and amount and the later cells
                        ' keep the values from the old rate. A rate of zero is accepted.
                        If Val(DataGridView1.CurrentRow.Cells("rate").Value) < 0 Then
                            txtMessage.Text = "Negative Rate is not allowed!"
                            .CurrentCell.Selected = True
                            Beep()
                            Exit Sub
                        End If
                        DataGridView1.CurrentRow.Cells("amount").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("qty").Value) * Val(DataGridView1.CurrentRow.Cells("rate").Value), 2)
                        DataGridView1.CurrentRow.Cells("discamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) * calcDiv(Val(DataGridView1.CurrentRow.Cells("discpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                    ElseIf DataGridView1.Columns(.CurrentCell.ColumnIndex).Name.ToUpper = "AMOUNT" Then
                        ' An edited amount is kept as typed and only the totals are refreshed.
                        ' Discount, tax and net are not rebuilt from it.
                        GoTo SkipAmount
                    ElseIf DataGridView1.Columns(.CurrentCell.ColumnIndex).Name.ToUpper = "DISCPCT" Then
                        ' Editing the discount percent keeps amount and rebuilds the discount, tax
                        ' and net cells.
                        DataGridView1.CurrentRow.Cells("discamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) * calcDiv(Val(DataGridView1.CurrentRow.Cells("discpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                    ElseIf DataGridView1.Columns(.CurrentCell.ColumnIndex).Name.ToUpper = "DISCAMNT" Then
                        ' The discount amount is recomputed from amount and discpct, so a typed
                        ' discount is replaced. For example, with amount 304.5 and discpct 5, a
                        ' typed 20 goes back to 15.
                        DataGridView1.CurrentRow.Cells("discamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) * calcDiv(Val(DataGridView1.CurrentRow.Cells("discpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                    ElseIf DataGridView1.Columns(.CurrentCell.ColumnIndex).Name.ToUpper = "STAXPCT" Then
                        ' Editing the tax percent keeps amount and discount and rebuilds tax and
                        ' net.
                        DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                    ElseIf DataGridView1.Columns(.CurrentCell.ColumnIndex).Name.ToUpper = "STAXAMNT" Then
                        ' As with discamnt, a typed tax amount is replaced by the value computed
                        ' from staxpct.
                        DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                    ElseIf DataGridView1.Columns(.CurrentCell.ColumnIndex).Name.ToUpper = "NETAMNT" Then
                        ' An edited net amount is kept as typed, and only the totals are
                        ' refreshed. Edits in any column not named above also fall through to the
                        ' totals with no recalculation.
                        GoTo SkipAmount
                    End If
                End With
            End If
SkipAmount:
            ' Reached by the GoTo jumps, by falling out of the branches, and after a failed grid
            ' check. It is skipped only by the negative-rate exit or when AddMode is below vbNull.
            RefrTotal()
        End If
    End Sub

    ''' <summary>
    ''' UserDeletedRow is raised after the row has left the grid, so RefrTotal sees only the
    ''' remaining rows. Unlike the cell-edit handler, it does not check AddMode.
    ''' </summary>
    Private Sub DataGridView1_UserDeletedRow(sender As Object, e As DataGridViewRowEventArgs) Handles DataGridView1.UserDeletedRow
        RefrTotal()
    End Sub

End Class
