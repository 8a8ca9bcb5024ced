Partial Public Class OEUpdtSRT
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Loads the shown document's lines into the grid through a DataTable, with the item picker
    ''' button beside the item code. Lines are added with Add-Row only, so the grid has no new-row
    ''' line of its own.
    ''' </summary>
    Private Sub PopDataGridView1()
        mQuery = "Select b.tranno,cast(b.itemcode as varchar(20)) as itemcode,c.itemdesc,c.packsize,c.pkngunit,c.measunit,"
        mQuery = mQuery & "b.porqty,b.qty,b.qtyc,b.qtyp,b.rate,b.amount,b.discpct,b.discamnt,"
        mQuery = mQuery & "b.staxpct,b.staxamnt,b.netamnt,b.porno,b.itemremarks "
        mQuery = mQuery & "From (ictran" & sYearTag & " b "
        mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode) "
        mQuery = mQuery & "where b.brancode=@p0 and b.vochtype=@p1 and b.vochno=@p2 order by b.tranno "
        Dim dt As DataTable = getdata(dsnCompType, dsnCompStr, mQuery, Val(brancode.Text), vochtype.Text, vochno.Text)
        ' New lines start at 0 in every figure, so Val reads them without a NULL.
        For Each col As DataColumn In dt.Columns
            If col.DataType IsNot GetType(String) Then col.DefaultValue = 0
        Next
        DataGridView1.AllowUserToAddRows = False
        If DataGridView1.Columns.Contains("H_ITEMCODE") Then DataGridView1.Columns.Remove("H_ITEMCODE")
        DataGridView1.DataSource = dt
        If DataGridView1.Columns.Contains("itemcode") Then
            DataGridView1.Columns.Insert(DataGridView1.Columns("itemcode").Index + 1, New DataGridViewButtonColumn With {.Name = "H_ITEMCODE", .HeaderText = "", .Text = "...", .UseColumnTextForButtonValue = True, .Width = 25})
        End If
    End Sub

    Private Sub BAdd1_Click(sender As Object, e As EventArgs) Handles BAdd1.Click
        If AddMode < vbNull Then Exit Sub
        ' The new line's number follows the last line's.
        Dim mLast As Double = 0
        If DataGridView1.Rows.Count > 0 Then mLast = Val(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells("tranno").Value)
        Dim dt As DataTable = DataGridView1.DataSource
        Dim dr As DataRow = dt.NewRow
        dr("tranno") = mLast + 1
        dt.Rows.Add(dr)
        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells("itemcode")
        DataGridView1.Focus()
        RefrTotal()
    End Sub

    Private Sub BDel1_Click(sender As Object, e As EventArgs) Handles BDel1.Click
        If AddMode < vbNull Or DataGridView1.CurrentRow Is Nothing Then Exit Sub
        CType(DataGridView1.CurrentRow.DataBoundItem, DataRowView).Delete()
        RefrTotal()
    End Sub

    Private Sub DataGridView1_Click(sender As Object, e As EventArgs) Handles DataGridView1.Click
        If AddMode < vbNull Or DataGridView1.CurrentRow Is Nothing Then Exit Sub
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
    End Sub

    Private Sub cmdFind_Click(sender As Object, e As EventArgs) Handles cmdFind.Click
        TabControl1.SelectedTab = TabPage1
        If AddMode <> vbEmpty Then Exit Sub
        Dim retval As String = HelpShow("vochno", Me.Name, "", "vochno", "", vochtype.Text, Val(brancode.Text))
        If Len(Trim(retval)) = 0 Then Exit Sub
        vochno.Text = retval
        InitReco()
    End Sub

    Private Sub cmdPrev_Click(sender As Object, e As EventArgs) Handles cmdPrev.Click
        ShowNeighbour("max", "<")
    End Sub

    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click
        ShowNeighbour("min", ">")
    End Sub

    ''' <summary>
    ''' Shows the document of this type and branch just before or after the shown number; from an
    ''' empty number, the last or the first. Where there is none, the form stays as it is.
    ''' </summary>
    Private Sub ShowNeighbour(ByVal mAggr As String, ByVal mOper As String)
        TabControl1.SelectedTab = TabPage1
        If AddMode <> vbEmpty Then Exit Sub
        mQuery = "select " & mAggr & "(vochno) from glmast" & sYearTag & " where vochtype=@p0 and brancode=@p1 and (@p2='' or vochno" & mOper & "@p2)"
        Dim mVochno As String = getitem(dsnCompType, dsnCompStr, mQuery, vochtype.Text, Val(brancode.Text), Trim(vochno.Text))
        If Len(mVochno) = 0 Then Exit Sub
        vochno.Text = mVochno
        InitReco()
    End Sub

    Private Sub cmdRev_Click(sender As Object, e As EventArgs) Handles cmdRev.Click
        TabControl1.SelectedTab = TabPage1
        If AddMode = vbEmpty Then Exit Sub
        If vochno.Text = "**NEW**" Then vochno.Text = ""
        AddMode = vbEmpty
        InitReco()
    End Sub
End Class
