' Sets up a voucher-entry form. On load it builds the window title, reads the permission flags,
' fills the sales-unit, location and salesperson lists, and either preloads a linked voucher
' number or clears it. It then calls InitReco. InitReco looks the voucher up in the year-tagged
' glmast table and marks CurRec when it exists, then calls RefrForm and ActiForm.
' VariantType.Empty and VariantType.Null are used here as state markers shared by these methods.
' ProcessCmdKey turns Enter into Tab for common input controls.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class OEUpdtSRT
    Inherits System.Windows.Forms.Form

    Friend WithEvents vochtype As System.Windows.Forms.TextBox
    Friend WithEvents vochno As System.Windows.Forms.TextBox
    Friend WithEvents linkvochno As System.Windows.Forms.TextBox
    Friend WithEvents cmdPrvw As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPrnt As System.Windows.Forms.ToolStripButton
    Friend WithEvents pkngunit As System.Windows.Forms.TextBox
    Friend WithEvents txtwtpunit As System.Windows.Forms.Label
    Friend WithEvents measunit As System.Windows.Forms.TextBox
    Friend WithEvents txtpkngunit As System.Windows.Forms.Label
    Friend WithEvents txtpacksize As System.Windows.Forms.Label
    Friend WithEvents packsize As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents gnetamnt As System.Windows.Forms.TextBox
    Friend WithEvents tstaxamnt As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents invdiscp As System.Windows.Forms.TextBox
    Friend WithEvents invdisca As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents nnetamnt As System.Windows.Forms.TextBox
    Friend WithEvents cartamnt As System.Windows.Forms.TextBox
    Friend WithEvents txtcartcode As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tqty As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tnetamnt As System.Windows.Forms.TextBox
    Friend WithEvents tdiscamnt As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tamount As System.Windows.Forms.TextBox
    Friend WithEvents stockqty As System.Windows.Forms.TextBox
    Friend WithEvents txtstockqty As System.Windows.Forms.Label
    Friend WithEvents locaprefix As System.Windows.Forms.TextBox
    Friend WithEvents locacode As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents locadesc As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' These hold VariantType.Empty or VariantType.Null as markers, not types. In this code CurRec
    ''' becomes Null only when InitReco finds the voucher, and AddMode is always reset to Empty.
    ''' </summary>
    Dim ActiInit, CurRec, AddMode As VariantType
    Dim mQuery As String
    Dim mCurrDate As Date
    Dim AlowAdd, AlowEdt, AlowDel, AlowPrnt As Boolean

    Protected Overloads Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' WParam carries the virtual-key code without modifier state, so Shift+Enter or Ctrl+Enter
        ' also matches Keys.Enter.
        Dim intKeyPress As System.Windows.Forms.Keys = msg.WParam.ToInt32
        Dim Iret As Boolean
        Select Case intKeyPress
            Case Keys.Enter
                Dim strCtrlType As String
                ' The type name is upper-cased before matching, so "Checkbox".ToUpper still
                ' matches a CheckBox control.
                strCtrlType = Me.ActiveControl.GetType.Name.Trim.ToUpper
                Select Case strCtrlType
                    Case "NumericUpDown".ToUpper
                        SendKeys.Send("{tab}")
                        Iret = True
                    Case "TextBox".ToUpper
                        SendKeys.Send("{tab}")
                        Iret = True
                    Case "RadioButton".ToUpper
                        SendKeys.Send("{tab}")
                        Iret = True
                    Case "DateTimePicker".ToUpper
                        SendKeys.Send("{tab}")
                        Iret = True
                    Case "ComboBox".ToUpper
                        SendKeys.Send("{tab}")
                        Iret = True
                    Case "Checkbox".ToUpper
                        SendKeys.Send("{tab}")
                        Iret = True
                    Case "TabControl".ToUpper
                        SendKeys.Send("{tab}")
                        Iret = True
                    Case "Splitcontainer".ToUpper
                        ' For a SplitContainer, Iret stays False, so the Enter key is reported as
                        ' not handled and goes on to normal dispatch.
                        Exit Select
                    Case Else
                        Iret = MyBase.ProcessCmdKey(msg, keyData)
                End Select
            Case Else
                Iret = MyBase.ProcessCmdKey(msg, keyData)
        End Select
        Return Iret
    End Function

    Private Sub OEUpdtSRT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ModuleName As String
        Dim dtCreated As String = ""
        ' The release stamp is the last-write time of the assembly's DLL. For example, assembly X
        ' gives sComponentPath\X.dll. If that file is absent, dtCreated stays blank.
        ModuleName = Me.GetType().Assembly.GetName.Name
        ModuleName = ModuleName & ".dll"
        If IO.File.Exists(sComponentPath & "\" & ModuleName) Then
            dtCreated = IO.File.GetLastWriteTime(sComponentPath & "\" & ModuleName)
        End If
        Me.Text = sMenudesc & " @ " & sCompName & " (" & sUserId & ") Rel. " & dtCreated
        ' Each position of sAccess grants one right. For example, "1101" allows add, edit and
        ' print but not delete. Mid returns "" past the end of the string, so a shorter string
        ' leaves the trailing rights False.
        AlowAdd = Mid(sAccess, 1, 1) = "1"
        AlowEdt = Mid(sAccess, 2, 1) = "1"
        AlowDel = Mid(sAccess, 3, 1) = "1"
        AlowPrnt = Mid(sAccess, 4, 1) = "1"
        ActiInit = VariantType.Empty
        CurRec = VariantType.Empty
        AddMode = VariantType.Empty
        vochtype.Text = sFormpara
        ' The date is formatted to a string and converted back to Date, so it follows
        ' sDTDefaultFMT.
        mCurrDate = Format(Date.Now, sDTDefaultFMT)
        Me.KeyPreview = True
        ' The branch-switch button appears only when the company has more than one branch.
        cmdSwBranch.Visible = snoofbranches > 1
        brancode.Text = sBranCode
        txtsunitdesc.Visible = True : sunitcode.Visible = True : sunitdesc.Visible = True : sunitprefix.Visible = True
        CurRec = VariantType.Empty
        AddMode = VariantType.Empty
        ' The lists are bound before InitReco runs, so RefrForm and ActiForm can rely on them
        ' being filled.
        BindSalesUnits()
        BindLocations()
        BindSalePersons()
        CurRec = VariantType.Empty
        AddMode = VariantType.Empty
        ' A non-blank sLinkDoc means a voucher number was passed in. It is placed in vochno so
        ' InitReco can look it up. Otherwise RefrRows blanks vochno and no lookup happens.
        If Len(Trim(sLinkDoc)) <> 0 Then
            TabControl1.SelectedTab = TabPage1
            brancode.Text = sBranCode
            vochno.Text = sLinkDoc
        Else
            brancode.Text = sBranCode
            RefrRows()
        End If
        AddMode = VariantType.Empty
        ' AddMode must be Empty here, because InitReco searches for the voucher only in that
        ' state.
        InitReco()
    End Sub

    Private Sub BindSalePersons()
        Dim dt As DataTable = GetSalePersons()
        sperdesc.DisplayMember = "acctdesc"
        sperdesc.ValueMember = "acctcode"
        sperdesc.DataSource = dt.DefaultView
        ' The first entry is selected only when rows exist. An empty table leaves nothing
        ' selected.
        If dt.Rows.Count >= 1 Then
            sperdesc.SelectedIndex = 0
        End If
    End Sub

    Private Sub BindSalesUnits()
        Dim dt As DataTable = GetSalesUnits()
        sunitdesc.DisplayMember = "sunitdesc"
        sunitdesc.ValueMember = "sunitcode"
        sunitdesc.DataSource = dt.DefaultView
        If dt.Rows.Count >= 1 Then
            sunitdesc.SelectedIndex = 0
        End If
        ' Any error while copying SelectedValue, such as an empty list, is suppressed, so
        ' sunitcode keeps its previous text.
        On Error Resume Next
        sunitcode.Text = sunitdesc.SelectedValue
        On Error GoTo 0
    End Sub

    Private Sub BindLocations()
        Dim dt As DataTable = GetLocations()
        locadesc.DisplayMember = "locadesc"
        locadesc.ValueMember = "locacode"
        locadesc.DataSource = dt.DefaultView
        If dt.Rows.Count >= 1 Then locadesc.SelectedIndex = 0
        ' Same as for sales units: the location code is copied from the first selected entry, and
        ' errors are suppressed.
        On Error Resume Next
        locacode.Text = locadesc.SelectedValue
        On Error GoTo 0
    End Sub

    Private Sub RefrRows()
        vochno.Text = ""
    End Sub

    Private Sub InitReco()
        Dim dt As DataTable
        If AddMode = VariantType.Empty Then
            CurRec = VariantType.Empty
            AddMode = VariantType.Empty
            If Len(Trim(vochno.Text)) <> 0 Then
                ' Single quotes are doubled, so O'1 becomes 'O''1'. The branch goes through Val,
                ' so "12A" becomes 12 and a blank gives 0. The table name ends with sYearTag.
                mQuery = "Select vochtype,vochno,vochdate From glmast" & sYearTag & " where vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' and brancode=" & Val(brancode.Text) & " "
                dt = DBFunctions.getdata(dsnCompType, dsnCompStr, mQuery)
                If dt.Rows.Count >= 1 Then
                    ' Null marks that a matching voucher row exists. With no match, CurRec stays
                    ' Empty.
                    CurRec = VariantType.Null
                End If
            End If
        End If
        ' These two calls run on every path, whether or not a lookup happened.
        RefrForm()
        ActiForm()
    End Sub
End Class
