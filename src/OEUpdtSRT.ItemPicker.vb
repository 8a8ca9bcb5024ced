' Item lookup and line pricing for the form's item grid. A click on the H_ITEMCODE column opens
' the HelpShow lookup and reads the chosen item from the year's item table. It then picks a rate
' from icitemrate when one applies and recomputes the row's quantity, amount, discount, tax and
' net. F2 on the ITEMCODE column runs the same lookup but only fills the code. Both handlers do
' nothing unless AddMode is at least vbNull, and the click path ends by copying the row's code and
' description to the header boxes and calling ShowStock.
Partial Public Class OEUpdtSRT
    Inherits System.Windows.Forms.Form

#Region "DatagridEvents"
    Private Sub DataGridView1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        ' Cancel is set on every data error, so the grid's own error handling for a bad cell value
        ' does not run.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' The lookup and recalculation run only on a click in the help column. Clicks on any other
    ''' column, or on an empty grid, change nothing.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Only runs in add or edit mode (AddMode vbNull or above).
        If AddMode < vbNull Then Exit Sub
        With DataGridView1
            If .Rows.Count < 1 Then Exit Sub
            ' The column name is upper-cased first, so any casing of H_ITEMCODE matches.
            If UCase(DataGridView1.Columns(.CurrentCell.ColumnIndex).Name) = "H_ITEMCODE" Then
                DataGridView1.CurrentRow.Cells("itemcode").Value = HelpShow("itemcode", [Name], "", "itemcode", "")
                ' sYearTag is appended to the table name, so the item is read from the table for
                ' the current year tag. Cancelled items (iscancel above zero) are excluded.
                mQuery = "Select * from icitems" & sYearTag & " "
                mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
                ' Val turns the code into a number, so a non-numeric entry is searched as 0. The
                ' code is not quoted here, though the rate query below quotes it.
                mQuery += "and itemcode=" & Val(DataGridView1.CurrentRow.Cells("itemcode").Value) & " "
                Dim icitems As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
                txtMessage.Text = " "
                If icitems.Rows.Count <= 0 Then
                    ' A blank code finds no item but raises no message; only a non-blank code that
                    ' is not found is flagged.
                    If Len(Trim(DataGridView1.CurrentRow.Cells("itemcode").Value)) > 0 Then
                        txtMessage.Text = "Invalid Code, please enter a valid one!"
                        .CurrentCell.Selected = True
                        Beep()
                    End If
                Else
                    ' A matched row with a null code is flagged only when the click is not on the
                    ' grid's last row.
                    If IsDBNull(icitems.Rows(0).Item("itemcode")) Then
                        If Len(Trim(DataGridView1.CurrentRow.Cells("itemcode").Value)) > 0 And e.RowIndex <> .Rows.Count - 1 Then
                            txtMessage.Text = "Invalid Code, please enter a valid one!"
                            .CurrentCell.Selected = True
                            Beep()
                        End If
                    Else
                        ' Each field is copied only when it is not null, so a null column leaves
                        ' the cell's previous value in place.
                        If IsDBNull(icitems.Rows(0).Item("itemdesc")) Then
                        Else
                            itemdesc.Text = Trim(icitems.Rows(0).Item("itemdesc"))
                            DataGridView1.CurrentRow.Cells("itemdesc").Value = Trim(icitems.Rows(0).Item("itemdesc"))
                        End If
                        If IsDBNull(icitems.Rows(0).Item("packsize")) Then
                        Else
                            packsize.Text = Val(icitems.Rows(0).Item("packsize"))
                            DataGridView1.CurrentRow.Cells("packsize").Value = Val(icitems.Rows(0).Item("packsize"))
                        End If
                        If IsDBNull(icitems.Rows(0).Item("pkngunit")) Then
                        Else
                            pkngunit.Text = Trim(icitems.Rows(0).Item("pkngunit"))
                            DataGridView1.CurrentRow.Cells("pkngunit").Value = Trim(icitems.Rows(0).Item("pkngunit"))
                        End If
                        If IsDBNull(icitems.Rows(0).Item("measunit")) Then
                        Else
                            measunit.Text = Trim(icitems.Rows(0).Item("measunit"))
                            DataGridView1.CurrentRow.Cells("measunit").Value = Trim(icitems.Rows(0).Item("measunit"))
                        End If
                        If IsDBNull(icitems.Rows(0).Item("staxpct")) Then
                        Else
                            DataGridView1.CurrentRow.Cells("staxpct").Value = Val(icitems.Rows(0).Item("staxpct"))
                        End If
                        Dim mBatchRate As String = ""
                        Dim mSaleRate As Double = 0
                        ' The item's saleprice is the default rate when icitemrate gives nothing
                        ' usable.
                        If IsDBNull(icitems.Rows(0).Item("saleprice")) Then
                        Else
                            mSaleRate = Val(icitems.Rows(0).Item("saleprice"))
                        End If
                        'grab from icitemrate
                        mQuery = "select * from icitemrate a "
                        ' Rates are kept only for this item in the price category of the account
                        ' in corrcode, with effedate on or before the voucher date. The subquery
                        ' maps a null category to 0.
                        mQuery = mQuery & "where a.itemcode='" & Replace(Trim(DataGridView1.CurrentRow.Cells("itemcode").Value), "'", "''") & "' "
                        mQuery += "and a.pcatecode in(select top 1 isnull(x.pcatecode,0) as pcatecode from glaccts x "
                        mQuery = mQuery & "where x.acctcode='" & Replace(Trim(corrcode.Text), "'", "''") & "') "
                        mQuery = mQuery & "and a.effedate<='" & Format(vochdate.Value, sDtQuery) & "' "
                        ' Sorting by batchrate descending makes row 0 the highest matching rate,
                        ' not the most recent one.
                        mQuery += "order by a.batchrate desc "
                        Dim icitemrate As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
                        If icitemrate.Rows.Count <= 0 Then
                        Else
                            If IsDBNull(icitems.Rows(0).Item("saleprice")) Then
                            Else
                                mSaleRate = Val(icitems.Rows(0).Item("saleprice"))
                            End If
                            ' A non-null batchrate replaces saleprice. For example, saleprice 100
                            ' and batchrate 95 give a rate of 95.
                            If IsDBNull(icitemrate.Rows(0).Item("batchrate")) Then
                            Else
                                mBatchRate = Val(icitemrate.Rows(0).Item("batchrate"))
                                mSaleRate = Val(mBatchRate)
                            End If
                        End If
                        ' Quantity is cartons times pack size plus loose pieces. For example, qtyc
                        ' 2, packsize 12 and qtyp 3 give 27.
                        DataGridView1.CurrentRow.Cells("qty").Value = Val(DataGridView1.CurrentRow.Cells("qtyc").Value) * Val(DataGridView1.CurrentRow.Cells("packsize").Value) + Val(DataGridView1.CurrentRow.Cells("qtyp").Value)
                        DataGridView1.CurrentRow.Cells("rate").Value = mSaleRate
                        ' Amount is rounded to 2 decimals: 27 at a rate of 95 gives 2565.
                        DataGridView1.CurrentRow.Cells("amount").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("qty").Value) * Val(DataGridView1.CurrentRow.Cells("rate").Value), 2)
                        ' The discount is rounded to a whole number. If calcDiv yields 0.05 for
                        ' discpct 5, then 2565 gives 128.25, which becomes 128.
                        DataGridView1.CurrentRow.Cells("discamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) * calcDiv(Val(DataGridView1.CurrentRow.Cells("discpct").Value), 100), 0)
                        ' Tax is charged on the amount after discount and rounded to a whole
                        ' number. With a factor of 0.17, 2437 gives 414.29, which becomes 414.
                        DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                        ' Net is the amount minus the discount plus the tax: 2565 - 128 + 414 =
                        ' 2851.
                        DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                    End If
                End If
                ' The header boxes are refreshed from the current row even when the lookup failed,
                ' so they show whatever the cell now holds.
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
            End If
        End With
    End Sub

    ''' <summary>
    ''' F2 fills the item code only. Description, price and totals are not loaded here; they are
    ''' loaded through the H_ITEMCODE click.
    ''' </summary>
    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        If AddMode < vbNull Then Exit Sub
        Select Case e.KeyCode
            Case Keys.F2
                With DataGridView1
                    If .Rows.Count >= 1 Then
                        If UCase(DataGridView1.Columns(.CurrentCell.ColumnIndex).Name) = "ITEMCODE" Then
                            DataGridView1.CurrentRow.Cells("itemcode").Value = HelpShow("itemcode", [Name], "", "itemcode", "")
                        End If
                        ' Focus is returned to the grid after the lookup, even when the current
                        ' column is not ITEMCODE.
                        .Focus()
                    End If
                End With
        End Select
    End Sub
#End Region
End Class
