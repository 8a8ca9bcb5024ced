''' <summary>
''' The lookup window: lists the rows of one kind (custcode, itemcode, brancode, vochno), narrows them as
''' the user types, and gives back the chosen row's return field, or the default when the window
''' is closed without a choice.
''' </summary>
Public Module HelpModule

    Private Function HelpQuery(ByVal helpname As String, ByVal args() As Object) As DataTable
        Select Case LCase(helpname)
            Case "custcode"
                Return getdata(dsnCompType, dsnCompStr, "select acctcode,acctdesc,telno from glaccts" & sYearTag & " where brancode=@p0 and (iscancel is null or iscancel<=0) and (ctrldetl is null or ctrldetl<>1) order by acctdesc", Val(sBranCode))
            Case "itemcode"
                Return getdata(dsnCompType, dsnCompStr, "select itemcode,itemdesc,packsize,pkngunit,saleprice from icitems" & sYearTag & " where (iscancel is null or iscancel<=0) and (inactive is null or inactive<=0) order by itemdesc")
            Case "brancode"
                Return getdata(dsnCompType, dsnCompStr, "select brancode,branname from adbranches where (iscancel is null or iscancel<=0) order by brancode")
            Case "vochno"
                ' The saved documents of one voucher type (args 0) and branch (args 1).
                Return getdata(dsnCompType, dsnCompStr, "select vochno,vochdate,prtyname,salesamnt from glmast" & sYearTag & " where vochtype=@p0 and brancode=@p1 order by vochno", args)
        End Select
        Return New DataTable
    End Function

    Public Function HelpShow(ByVal helpname As String, ByVal formname As String, ByVal mdefault As String, ByVal returnfield As String, ByVal filter As String, ByVal ParamArray args() As Object) As String
        Dim dt As DataTable = HelpQuery(helpname, args)
        Dim frm As New Form With {.Name = "HelpForm", .Text = formname & " - " & helpname, .Size = New Size(600, 400), .StartPosition = FormStartPosition.CenterParent, .KeyPreview = True}
        Dim find As New TextBox With {.Name = "find", .Dock = DockStyle.Top}
        Dim grid As New DataGridView With {.Name = "grid", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .DataSource = dt.DefaultView}
        frm.Controls.Add(grid)
        frm.Controls.Add(find)
        frm.ActiveControl = find
        ' Each typed letter keeps the rows whose columns hold the text anywhere.
        AddHandler find.TextChanged, Sub()
                                         Dim mText As String = Replace(Replace(Replace(Replace(find.Text, "'", "''"), "[", "[[]"), "*", "[*]"), "%", "[%]")
                                         Dim parts As New List(Of String)
                                         For Each col As DataColumn In dt.Columns
                                             parts.Add("Convert([" & col.ColumnName & "],'System.String') like '%" & mText & "%'")
                                         Next
                                         dt.DefaultView.RowFilter = String.Join(" or ", parts)
                                     End Sub
        AddHandler grid.CellDoubleClick, Sub() frm.DialogResult = DialogResult.OK
        AddHandler frm.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                    ' Handled, so that the grid does not move to the next row before the window closes.
                                    If e.KeyCode = Keys.Enter Then frm.DialogResult = DialogResult.OK : e.Handled = True
                                    If e.KeyCode = Keys.Escape Then frm.DialogResult = DialogResult.Cancel
                                End Sub
        Dim mResult As String = mdefault
        If frm.ShowDialog() = DialogResult.OK AndAlso grid.CurrentRow IsNot Nothing Then
            mResult = Convert.ToString(CType(grid.CurrentRow.DataBoundItem, DataRowView)(returnfield))
        End If
        frm.Dispose()
        Return mResult
    End Function
End Module
