' Declares the controls of a Windows Forms data-entry form as Friend WithEvents fields: toolbar
' and menu commands, two grids, tabs, a status bar, and text, combo and date inputs. Because each
' field is WithEvents, a handler in the class that names a field in a Handles clause is attached
' when the field is assigned. It also moves to the new instance if the field is reassigned. Friend
' access lets other code in the same assembly read or set these controls directly.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Partial Public Class OEUpdtSRT
    Inherits System.Windows.Forms.Form
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' A ToolStripStatusLabel appears only once it is in a StatusStrip's Items collection; its Text
    ''' is what the bar shows at the bottom of the form.
    ''' </summary>
    Friend WithEvents txtMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents BAdd1 As System.Windows.Forms.Button
    Friend WithEvents BDel1 As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    ''' <summary>
    ''' isCancel is a Label control, not a Boolean, so whatever it signals is held in properties
    ''' such as Text or Visible rather than in a True/False value.
    ''' </summary>
    Friend WithEvents isCancel As System.Windows.Forms.Label
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Each toolbar command is a ToolStripButton whose Click event is raised through the ToolStrip;
    ''' a handler binds to it with a clause such as Handles cmdNew.Click.
    ''' </summary>
    Friend WithEvents cmdNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdEdt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdRev As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdPrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents GeneralLedgerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompanyProfileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdSwBranch As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' GridStock is a second DataGridView beside DataGridView1; each grid keeps its own rows,
    ''' columns, selection and current cell, so code must name the right one.
    ''' </summary>
    Friend WithEvents GridStock As System.Windows.Forms.DataGridView
    Friend WithEvents itemcode As System.Windows.Forms.TextBox
    Friend WithEvents itemdesc As System.Windows.Forms.TextBox
    Friend WithEvents sunitprefix As System.Windows.Forms.TextBox
    Friend WithEvents sunitcode As System.Windows.Forms.TextBox
    Friend WithEvents txtsunitdesc As System.Windows.Forms.Label
    ''' <summary>
    ''' sunitdesc and sperdesc are ComboBoxes, so their Text can come from typing as well as from
    ''' the list unless DropDownStyle is DropDownList; SelectedIndex is -1 when no item is chosen.
    ''' </summary>
    Friend WithEvents sunitdesc As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents prtyname As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents telno As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents spercode As System.Windows.Forms.TextBox
    Friend WithEvents sperdesc As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents h_corrcode As System.Windows.Forms.Button
    Friend WithEvents corrcode As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents refno As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents remarks As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents brancode As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A DateTimePicker's Value is a DateTime structure and cannot be Nothing, so vochdate yields a
    ''' date even when the user never changes it.
    ''' </summary>
    Friend WithEvents vochdate As System.Windows.Forms.DateTimePicker
End Class
