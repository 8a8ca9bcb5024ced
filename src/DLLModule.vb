''' <summary>
''' What the menu program hands to this component before it opens a form: the working year,
''' the user and his rights, the company's details, the branch and the form's parameters.
''' </summary>
Public Module DLLModule
    Public sYearTag As String = ""
    Public sComponentPath As String = ""
    Public sMenudesc As String = ""
    Public sCompName As String = ""
    Public scompnameprint As String = ""
    Public sCompaddr As String = ""
    Public sComptelno As String = ""
    Public sCompUrl As String = ""
    Public sCompemailid As String = ""
    Public sCompgstno As String = ""
    Public sCompntnno As String = ""
    Public sUserId As String = ""
    Public sAccess As String = ""
    Public sFormpara As String = ""
    Public sDTDefaultFMT As String = ""
    Public sDtQuery As String = ""
    Public snoofbranches As Integer = 1
    Public sBranCode As String = ""
    Public sLinkDoc As String = ""
End Module
