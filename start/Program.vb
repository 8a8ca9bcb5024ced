Imports TELREREN

''' <summary>
''' Does the menu program's part: fills the globals from App.config and opens the Sales Returns form.
''' </summary>
Module Program
    ''' <summary>
    ''' All globals are set before the form is created, because OEUpdtSRT builds its queries and
    ''' report header from sYearTag, sDtQuery, the company fields and the connection settings.
    ''' </summary>
    Sub Main()
        ' A key missing from App.config gives Nothing, and that is stored as it is.
        Dim s = ConfigurationManager.AppSettings
        DBFunctions.dsnCompType = s("dsnCompType")
        DBFunctions.dsnCompStr = s("dsnCompStr")
        DLLModule.sUserId = s("sUserId")
        DLLModule.sAccess = s("sAccess")
        DLLModule.sCompName = s("sCompName")
        DLLModule.scompnameprint = s("scompnameprint")
        DLLModule.sCompaddr = s("sCompaddr")
        DLLModule.sComptelno = s("sComptelno")
        DLLModule.sCompUrl = s("sCompUrl")
        DLLModule.sCompemailid = s("sCompemailid")
        DLLModule.sCompgstno = s("sCompgstno")
        DLLModule.sCompntnno = s("sCompntnno")
        DLLModule.sBranCode = s("sBranCode")
        ' Val turns a missing or non-numeric setting into 0.
        DLLModule.snoofbranches = Val(s("snoofbranches"))
        DLLModule.sYearTag = s("sYearTag")
        DLLModule.sFormpara = s("sFormpara")
        DLLModule.sMenudesc = s("sMenudesc")
        DLLModule.sDTDefaultFMT = s("sDTDefaultFMT")
        DLLModule.sDtQuery = s("sDtQuery")
        DLLModule.sLinkDoc = s("sLinkDoc")
        ' This comes from the folder that holds the assembly containing OEUpdtSRT, not from
        ' App.config.
        DLLModule.sComponentPath = IO.Path.GetDirectoryName(GetType(OEUpdtSRT).Assembly.Location)
        ' Application.Run blocks until the form closes, so the program ends when the Sales Returns
        ' form is closed.
        Application.Run(New OEUpdtSRT)
    End Sub
End Module
