Imports System.IO
Imports AppClassHelper

''' <summary>
''' The main form's location list and the start's setup prompt.
''' </summary>
Public Class SettingsTests

    ''' <summary>
    ''' Builds a complete location (PartialEntityData False) whose bill date is three days before
    ''' its receipt date, so the two date labels can be told apart.
    ''' </summary>
    Private Shared Function Location(name As String, lastReceipt As Date) As MeadowEntity
        Return New MeadowEntity With {.Id = Guid.NewGuid, .EntityName = name, .PartialEntityData = False,
            .ReceiptLastProcessed = lastReceipt, .BillLastProcessed = lastReceipt.AddDays(-3)}
    End Function

    <Fact>
    Public Sub LocationListOffersTheLocationsAndShowsTheLastProcessedDates()
        Dim folder As String = TestSupport.SetModuleState()
        Dim stored As New AppSettings
        stored.QBFileInfoList.Add(New QBFileInfo With {.Id = Guid.NewGuid, .QBCompanyname = "Sample Co"})
        stored.MeadowEntitySettings.Add(Location("Downtown", New Date(2026, 12, 10)))
        stored.MeadowEntitySettings.Add(Location("Uptown", New Date(2026, 11, 30)))
        ' The settings are saved to the file that AppSettings(folder) reads back below, replacing
        ' the empty settings that SetModuleState loaded.
        stored.Save(Path.Combine(folder, "Meadow2QBD.XML"))

        AppMethodHelper.appSettings = New AppSettings(folder)
        Dim mainForm As New Main
        TestSupport.SetPrivate(mainForm, "hideGUI", True)
        ' With a QB file and two complete locations stored, ResetForm shows no message box.
        Assert.Empty(TestSupport.CloseMessageBoxes(Sub() TestSupport.CallPrivate(mainForm, "ResetForm")))

        ' The placeholder entry comes first, then the locations in stored order, and processing
        ' stays disabled until one is chosen.
        Assert.Equal({"<Select Entity>", "Downtown", "Uptown"}, mainForm.cmbSelectLocation.Items.Cast(Of MeadowEntity).Select(Function(e) e.EntityName))
        Assert.False(mainForm.btnProcessReceipts.Enabled)

        ' Index 2 is Uptown, since index 0 is the placeholder.
        Assert.Empty(TestSupport.CloseMessageBoxes(Sub() mainForm.cmbSelectLocation.SelectedIndex = 2))
        Assert.Equal(New Date(2026, 11, 30).ToShortDateString, mainForm.lblReceiptsProcessed.Text)
        ' From Location: 2026-11-30 minus three days gives 2026-11-27.
        Assert.Equal(New Date(2026, 11, 27).ToShortDateString, mainForm.lblBillsProcessed.Text)
        Assert.True(mainForm.btnProcessReceipts.Enabled)
        Assert.Contains("(Uptown)", mainForm.Text)
    End Sub

    <Fact>
    Public Sub DecliningTheSetupEndsThePromptsAndClosesTheMainForm()
        ' No locations are stored here, so ResetForm takes the incomplete-setup path.
        TestSupport.SetModuleState()
        Dim mainForm As Main = TestSupport.ShowMainWithoutLoad()
        Dim shown As List(Of String)
        ' Should the prompt come back on every No, a complete location added after 2 s ends it, so
        ' that the test fails instead of hanging.
        Using giveUp As New Timer With {.Interval = 2000}
            AddHandler giveUp.Tick,
                Sub()
                    ' Stopping first makes the handler add the location only once.
                    giveUp.Stop()
                    AppMethodHelper.appSettings.MeadowEntitySettings.Add(New MeadowEntity With {.Id = Guid.NewGuid, .EntityName = "Stop", .PartialEntityData = False})
                End Sub
            giveUp.Start()
            ' CloseMessageBoxes answers the YesNo prompt with No, as no answers are passed.
            shown = TestSupport.CloseMessageBoxes(Sub() TestSupport.CallPrivate(mainForm, "ResetForm"))
        End Using

        Assert.Equal("The setup process is incomplete. Do you want to complete the setup?", shown.First)
        ' The test allows the prompt to be shown at most twice.
        Assert.InRange(shown.Count, 1, 2)
        ' Declining disposes the main form.
        Assert.True(mainForm.IsDisposed)
    End Sub


End Class
