' STAND-IN for the product licence and check-in web service (APIHelper). The real service can't be
' reached from here, so the login always refuses and nothing is checked in.
Namespace APIHelper

    Public Module CheckinModule

        ''' <summary>
        ''' Always refuses: code 601 (the code the program offers re-entry for) with a message that
        ''' the licence service can't be reached.
        ''' </summary>
        Public Function ACSIProductLogin(userName As String, encryptedPassword As String, productId As Integer, isDemoRequest As Boolean, isTestWebAPI As Boolean, serviceUrl As String) As CheckinClass.ACSILoginResponse
            Return New CheckinClass.ACSILoginResponse With {
                .Code = 601,
                .Message = "The licence service can't be reached (" & serviceUrl & "): this build has only a stand-in that refuses every login."}
        End Function

        ''' <summary>
        ''' Checks nothing in and says so by returning False.
        ''' </summary>
        Public Function GeneralProductActivity(comments As String, productId As String, isTestWebAPI As Boolean, userName As String, serviceUrl As String) As Boolean
            Return False
        End Function

    End Module

    Public Class CheckinClass
        Public Class ACSILoginResponse
            Public Property Code As Integer
            Public Property Message As String
            Public Property IsDemo As Boolean
            Public Property KillDate As Date?
            Public Property CountRemaining As Integer?
            Public Property ReleaseNotesURL As String
        End Class
    End Class

End Namespace
