' Stand-in for the Crystal Reports engine (CrystalDecisions.CrystalReports.Engine): not the real
' product. A report keeps the rows and the parameters it is given; it renders no layout.
Imports System.Collections.Generic

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Friend Data As DataTable
        Friend Parameters As New SortedDictionary(Of Integer, Object)

        ' The layout the report class stands for; a generated report class overrides it.
        Public Overridable Property ResourceName As String
            Get
                Return Me.GetType().Name & ".rpt"
            End Get
            Set(value As String)
            End Set
        End Property

        Public Sub SetDataSource(ByVal table As DataTable)
            Data = table
        End Sub

        Public Sub SetParameterValue(ByVal index As Integer, ByVal value As Object)
            Parameters(index) = value
        End Sub

        ' Lets go of the rows and parameters once the report is done with.
        Public Sub Close()
            Data = Nothing
            Parameters.Clear()
        End Sub
    End Class
End Namespace
