Imports System.IO

''' <summary>
''' The start (J1), log retention (J14) and Help > About (J13).
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub LicenceRefusalIsLoggedAndClosesTheProgram()
        TestSupport.SetModuleState()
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
    End Sub

    <Fact>
    Public Sub DeleteOldLogsKeepsTheLogsWithinRetention()
        TestSupport.SetModuleState()
        Dim oldLog As String = Path.Combine(AppMethodHelper.logFolder, "Processing_20261001.log")
        Dim newLog As String = Path.Combine(AppMethodHelper.logFolder, "Processing_20261214.log")
        File.WriteAllText(oldLog, "")
        File.WriteAllText(newLog, "")
        ' Mono on Linux reports the last write time as the creation time.
        For Each logAge In {(oldLog, -31), (newLog, -30)}
            File.SetCreationTime(logAge.Item1, Date.Now.AddDays(logAge.Item2))
            File.SetLastWriteTime(logAge.Item1, Date.Now.AddDays(logAge.Item2))
        Next

        AppMethodHelper.DeleteOldLogs(AppMethodHelper.logFile, "Processing_*.log", 30)

        Assert.False(File.Exists(oldLog))
        Assert.True(File.Exists(newLog))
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
