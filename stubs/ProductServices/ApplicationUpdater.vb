' STAND-IN for the product updater (ApplicationUpdater). There is no update service here, so it
' never finds an update.
Namespace ApplicationUpdater

    Public Class ApplicationUpdater

        Public Sub New(productId As String, isTestWebAPI As Boolean, serviceUrl As String)
        End Sub

        ''' <summary>
        ''' Finds no update and installs nothing.
        ''' </summary>
        Public Sub InstallUpdate(installing As Boolean, appFolder As String, commonDataFolder As String, logFile As String, isTestMode As Boolean, isTestWebAPI As Boolean)
        End Sub

    End Class

End Namespace
