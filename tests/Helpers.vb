Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Fills the globals as the start does, empties the documents' tables, and opens the form; answers
''' the message boxes and the picker that a step raises.
''' </summary>
Public Module Helpers
    Public Sub Setup(Optional ByVal access As String = "1111")
        DBFunctions.dsnCompType = "SQL"
        DBFunctions.dsnCompStr = "Data Source=127.0.0.1," & If(Environment.GetEnvironmentVariable("SQLSERVER_PORT"), "1433") & ";Initial Catalog=telreren;User ID=sa;Password=telreren;Encrypt=false"
        sUserId = "admin" : sAccess = access : sCompName = "Crescent Foods Ltd" : scompnameprint = "CRESCENT FOODS LTD"
        sBranCode = "1" : snoofbranches = 2 : sYearTag = "" : sFormpara = "SRT" : sMenudesc = "Sales Returns"
        sDTDefaultFMT = "dd-MMM-yyyy" : sDtQuery = "yyyy/MM/dd" : sLinkDoc = ""
        sComponentPath = IO.Path.GetDirectoryName(GetType(OEUpdtSRT).Assembly.Location)
        Assert.Equal("", exec_sql(dsnCompType, dsnCompStr, "delete from glmast;delete from ictran where vochtype<>'OPN';delete from icbatchtran;" &
                                  "delete from icbatchmast where vochtype<>'OPN';delete from gltranlink;delete from gltran;delete from adposting"))
    End Sub

    Public Function OpenForm(Optional ByVal access As String = "1111") As OEUpdtSRT
        Setup(access)
        Dim f As New OEUpdtSRT
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Runs the action and answers each message box it raises with the reply, and the picker by
    ''' pressing the keys of pick and then Enter (or closing it when pick is Nothing). Gives back
    ''' the texts of the message boxes and the picker's title.
    ''' </summary>
    Public Function Answer(ByVal action As Action, Optional ByVal reply As DialogResult = DialogResult.OK, Optional ByVal pick As String = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       f.DialogResult = reply
                                       Exit For
                                   ElseIf f.Name = "HelpForm" Then
                                       texts.Add(f.Text)
                                       If pick Is Nothing Then f.DialogResult = DialogResult.Cancel Else Press(f, pick & vbCr)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        action()
        t.Stop()
        t.Dispose()
        Return texts
    End Function

    ''' <summary>
    ''' Presses each key as the message loop hands it on: key down, then its character, to the
    ''' control that holds the window's focus, through that control's own key handling.
    ''' </summary>
    Public Sub Press(ByVal frm As Form, ByVal keys As String)
        Dim wndProc = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each ch As Char In keys
            Dim c As Control = frm
            While TypeOf c Is ContainerControl AndAlso CType(c, ContainerControl).ActiveControl IsNot Nothing
                c = CType(c, ContainerControl).ActiveControl
            End While
            Dim vk As Integer = If(ch = "-"c, Windows.Forms.Keys.OemMinus, AscW(Char.ToUpper(ch)))
            For Each m In {Message.Create(c.Handle, &H100, New IntPtr(vk), IntPtr.Zero), Message.Create(c.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)}
                If c.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then wndProc.Invoke(c, {m})
            Next
        Next
    End Sub

    ''' <summary>Types the value into the cell as a user does, which raises CellEndEdit.</summary>
    Public Sub EditCell(ByVal f As OEUpdtSRT, ByVal row As Integer, ByVal col As String, ByVal value As String)
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(row).Cells(col)
        f.DataGridView1.BeginEdit(True)
        f.DataGridView1.EditingControl.Text = value
        f.DataGridView1.EndEdit()
    End Sub

    ''' <summary>A line through Add-Row: the item code, then cartons and loose pieces.</summary>
    Public Sub AddLine(ByVal f As OEUpdtSRT, ByVal code As String, ByVal cartons As Integer, ByVal loose As Integer)
        f.BAdd1.PerformClick()
        Dim row As Integer = f.DataGridView1.Rows.Count - 1
        EditCell(f, row, "itemcode", code)
        EditCell(f, row, "qtyc", cartons)
        EditCell(f, row, "qtyp", loose)
    End Sub

    ''' <summary>A new document for the customer with the given lines, saved; gives back the messages.</summary>
    Public Function SaveNew(ByVal f As OEUpdtSRT, ByVal customer As String, ByVal ParamArray lines()() As Object) As List(Of String)
        f.cmdNew.PerformClick()
        f.corrcode.Text = customer
        For Each l In lines
            AddLine(f, l(0), l(1), l(2))
        Next
        Return Answer(Sub() f.cmdSav.PerformClick())
    End Function

    Public Function Rows(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
        Return getdata(dsnCompType, dsnCompStr, sql, args)
    End Function

    ''' <summary>Raises a control's event as WinForms does, through its protected On... method.</summary>
    Public Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub
End Module
