Public Class ProbeTests
    <Fact>
    Public Sub Probe()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        f.corrcode.Focus()
        Application.DoEvents()
        Console.WriteLine("focused corrcode: " & f.corrcode.Focused & " active " & f.ActiveControl.Name)
        f.corrcode.Text = "1010010001"
        Dim texts = Answer(Sub()
                               f.refno.Focus()
                               Application.DoEvents()
                           End Sub)
        Console.WriteLine("after lostfocus: " & f.prtyname.Text & " / " & f.telno.Text & " msgs " & String.Join("|", texts))
        Dim ok = f.GetType().GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Message.Create(f.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero), Keys.Enter})
        Application.DoEvents() : Threading.Thread.Sleep(200) : Application.DoEvents()
        Console.WriteLine("enter -> " & ok.ToString() & " active " & f.ActiveControl.Name)
        texts = Answer(Sub() Raise(f.corrcode, "OnKeyDown", New KeyEventArgs(Keys.F2)), pick:="Madina")
        Console.WriteLine("F2: " & f.corrcode.Text & " msgs " & String.Join("|", texts))
        f.BAdd1.PerformClick()
        Console.WriteLine("cols: " & String.Join(",", f.DataGridView1.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name)))
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells("H_ITEMCODE")
        texts = Answer(Sub() Raise(f.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(f.DataGridView1.Columns("H_ITEMCODE").Index, 0)), pick:="Mango")
        Console.WriteLine("H: " & f.DataGridView1.Rows(0).Cells("itemcode").Value & " " & f.DataGridView1.Rows(0).Cells("itemdesc").Value & " rate " & f.DataGridView1.Rows(0).Cells("rate").Value & " msgs " & String.Join("|", texts))
        Raise(f.DataGridView1, "OnClick", EventArgs.Empty)
        Console.WriteLine("stock grid rows " & f.GridStock.Rows.Count & " stockqty " & f.stockqty.Text & " measunit " & f.measunit.Text)
        Assert.Equal("x", "")
    End Sub
End Class
