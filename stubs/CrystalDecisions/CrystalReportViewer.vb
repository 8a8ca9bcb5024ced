' Stand-in for the Crystal Reports viewer (CrystalDecisions.Windows.Forms): not the real product.
' It shows the report's name, its parameters and the rows it was given as plain text, and
' PrintReport writes that same text to standard output.
Imports System.Text
Imports CrystalDecisions.CrystalReports.Engine

Namespace CrystalDecisions.Windows.Forms
    Public Class CrystalReportViewer
        Inherits UserControl

        Private ReadOnly Page As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill}
        Private Report As ReportDocument

        Public Sub New()
            Controls.Add(Page)
        End Sub

        Public Property ReportSource As Object
            Get
                Return Report
            End Get
            Set(value As Object)
                Report = CType(value, ReportDocument)
                Page.Text = ReportText()
            End Set
        End Property

        ''' <summary>
        ''' Unlike the Crystal Reports viewer, which sends the report to a printer, this only writes
        ''' the same plain-text listing that the viewer shows to standard output.
        ''' </summary>
        Public Sub PrintReport()
            Console.Out.Write(ReportText())
            Console.Out.Flush()
        End Sub

        Private Function ReportText() As String
            If Report Is Nothing Then Return ""
            Dim text As New StringBuilder()
            text.AppendLine("Report: " & Report.ResourceName)
            For Each p In Report.Parameters
                text.AppendLine("Parameter " & p.Key & ": " & Convert.ToString(p.Value))
            Next
            If Report.Data IsNot Nothing Then
                Dim names As New List(Of String)
                For Each c As DataColumn In Report.Data.Columns
                    names.Add(c.ColumnName)
                Next
                text.AppendLine(String.Join(vbTab, names))
                For Each r As DataRow In Report.Data.Rows
                    text.AppendLine(String.Join(vbTab, Array.ConvertAll(r.ItemArray, Function(v) Convert.ToString(v))))
                Next
            End If
            Return text.ToString()
        End Function
    End Class
End Namespace
