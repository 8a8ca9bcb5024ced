''' <summary>The window that shows a report in its viewer.</summary>
Public Class ShowReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents CrystalReportViewer1 As CrystalDecisions.Windows.Forms.CrystalReportViewer

    Public Sub New()
        ' Docking to Fill makes the viewer cover the whole window and resize with it, so no layout
        ' code is needed.
        CrystalReportViewer1 = New CrystalDecisions.Windows.Forms.CrystalReportViewer With {.Name = "CrystalReportViewer1", .Dock = DockStyle.Fill}
        Controls.Add(CrystalReportViewer1)
        Name = "ShowReport"
        Text = "Report"
        Size = New Size(900, 600)
    End Sub
End Class
