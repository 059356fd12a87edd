Imports System.IO

''' <summary>
''' The start, log retention and Help > About.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub LicenceRefusalIsLoggedAndClosesTheProgram()
        Dim folder As String = TestSupport.SetModuleState()
        Global.Meadow2QBD.My.MySettings.Default.ACSIUserName = "user"
        Global.Meadow2QBD.My.MySettings.Default.ACSIEncryptedPassword = "password"

        ' The refusal (code 601) offers re-entry; No closes the form.
        Dim shownMain As New Main
        Dim shown = TestSupport.CloseMessageBoxes(Sub() shownMain.Show(), DialogResult.No)
        Assert.Contains("Error Code: 601", shown.Single)
        Assert.Contains("Re-enter login credentials?", shown.Single)
        Assert.True(shownMain.IsDisposed)
        Dim log As String = File.ReadAllText(AppMethodHelper.logFile)
        Assert.Contains("Error Code: 601  Error Message: The licence service can't be reached", log)

        ' With "hide" the refusal is only logged.
        Dim hiddenMain As New Main
        TestSupport.SetPrivate(hiddenMain, "hideGUI", True)
        Assert.Empty(TestSupport.CloseMessageBoxes(Sub() hiddenMain.Show()))
        Assert.True(hiddenMain.IsDisposed)

        ' A start that fails, here on an unreadable settings file, is logged as well.
        File.WriteAllText(Path.Combine(folder, "Meadow2QBD.XML"), "not settings")
        Dim failedMain As New Main
        TestSupport.SetPrivate(failedMain, "hideGUI", True)
        Assert.Empty(TestSupport.CloseMessageBoxes(Sub() failedMain.Show()))
        Assert.True(failedMain.IsDisposed)
        Assert.Contains("ERROR  Exception while starting: ", File.ReadAllText(AppMethodHelper.logErrorFile))
    End Sub

    <Fact>
    Public Sub DeleteOldLogsKeepsTheLogsWithinRetention()
        TestSupport.SetModuleState()
        ' The logs as EstablishFoldersAndFiles names them, 31 and 30 days old.
        Dim today As String = Date.Now.ToString("yyyyMMdd")
        Dim logs As New List(Of String)
        For Each age As Integer In {-31, -30}
            For Each logName As String In {AppMethodHelper.logFile, AppMethodHelper.logErrorFile}
                Dim log As String = Path.Combine(AppMethodHelper.logFolder, logName.Split("\"c).Last.Replace(today, Date.Now.AddDays(age).ToString("yyyyMMdd")))
                File.WriteAllText(log, "")
                ' Mono on Linux reports the last write time as the creation time.
                File.SetCreationTime(log, Date.Now.AddDays(age))
                File.SetLastWriteTime(log, Date.Now.AddDays(age))
                logs.Add(log)
            Next
        Next

        ' As Main_Load prunes them.
        AppMethodHelper.DeleteOldLogs(AppMethodHelper.logFile, "Processing_Error_*.log", 30)
        AppMethodHelper.DeleteOldLogs(AppMethodHelper.logFile, "Processing_*.log", 30)

        Assert.Equal({False, False, True, True}, logs.Select(Function(log) File.Exists(log)))
    End Sub

    <Fact>
    Public Sub AboutShowsTheTitleAndVersion()
        Dim shownMain As New Main
        Dim about As String = Nothing
        TestSupport.HandleForms(Of AboutBox1)(
            Sub() TestSupport.CallPrivate(shownMain, "HelpAboutMenuItem_Click", shownMain, EventArgs.Empty),
            Sub(box)
                about = box.Text & vbLf & box.lblInfo.Text
                box.Close()
            End Sub)
        Assert.Contains("About Meadow to QuickBooks Desktop", about)
        Assert.Contains("Version 1.0.0.0", about)
    End Sub

End Class
