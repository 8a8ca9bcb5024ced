Imports CrystalDecisions.CrystalReports.Engine

' The Sales Returns print layouts that RefrPrnt chooses by the sales unit prefix. Their Crystal
' layouts are not here: each names a blank placeholder layout.
Public Class OEPrntCOMM_OW
    Inherits ReportDocument
End Class

Public Class OEPrntCOMM1_BE
    Inherits ReportDocument
End Class

Public Class OEPrntCOMM1_HM
    Inherits ReportDocument
End Class

Public Class OEPrntCOMM1_AT
    Inherits ReportDocument
End Class

Public Class OEPrntCOMM_AH
    Inherits ReportDocument
End Class
