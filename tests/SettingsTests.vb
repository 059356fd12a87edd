Imports System.IO
Imports AppClassHelper

''' <summary>
''' The settings model (AppClassHelper) and the main form's location list (J2).
''' </summary>
Public Class SettingsTests

    Private Shared ReadOnly SixLists As New List(Of String) From {"ProductXref", "PaymentItemXref", "TaxItemXref", "VendorXref", "CashDropXref", "InvAdjustXref"}

    Private Shared Function Location(name As String, lastReceipt As Date) As MeadowEntity
        Dim entity As New MeadowEntity With {.Id = Guid.NewGuid, .EntityName = name, .PartialEntityData = False, .MeadowID = "MDW-" & name,
            .QBFullFileName = "/data/" & name & ".xml", .ShowDiscount = True, .DebitRoundUpInterval = 5, .ReceiptLastProcessed = lastReceipt,
            .BillLastProcessed = lastReceipt.AddDays(-3)}
        entity.ProductXref.Add(New ProductXref With {.MeadowValue = "Flower", .QBItemListID = "I1", .QBInventoryAssetListID = "A1", .QBCostOfGoodsSoldListID = "C1"})
        entity.PaymentItemXref.Add(New PaymentXref With {.MeadowValue = "Cash", .QBCMPaymentItemListID = "P1", .QBCMPaymentOffsetListID = "O1"})
        entity.TaxItemXref.Add(New MeadowXref With {.MeadowValue = "Sales Tax-0.0775-SALES-False", .QBListID = "T1"})
        entity.VendorXref.Add(New MeadowXref With {.MeadowValue = "Green Farms", .QBListID = "V1"})
        Return entity
    End Function

    <Fact>
    Public Sub SavedSettingsReadBackFieldForField()
        Dim folder As String = TestSupport.TempFolder()
        Dim saved As New AppSettings With {.LogFileRetention = 45}
        Dim qbFile As New QBFileInfo With {.Id = Guid.NewGuid, .QBCompanyname = "Sample Co", .QBPathOrRealm = "/data/Sample.xml", .Active = True}
        saved.QBFileInfoList.Add(qbFile)
        saved.MeadowEntitySettings.Add(Location("Downtown", New Date(2026, 12, 10)))
        saved.Save(Path.Combine(folder, "Meadow2QBD.XML"))

        Dim loaded As New AppSettings(folder)

        Assert.Equal(45, loaded.LogFileRetention)
        Assert.True(AppMethodHelper.CompareObjects(qbFile, loaded.GetQBFile(qbFile.Id)))
        Dim savedEntity As MeadowEntity = saved.MeadowEntitySettings.Single
        Dim loadedEntity As MeadowEntity = loaded.MeadowEntitySettings.Single
        Assert.True(AppMethodHelper.CompareObjects(savedEntity, loadedEntity, SixLists))
        Assert.Equal(savedEntity.Id, loadedEntity.Id)
        Assert.Equal(savedEntity.ReceiptLastProcessed, loadedEntity.ReceiptLastProcessed)
        For Each listName As String In SixLists
            Dim savedList As IList = CType(CallByName(savedEntity, listName, CallType.Get), IList)
            Dim loadedList As IList = CType(CallByName(loadedEntity, listName, CallType.Get), IList)
            Assert.Equal(savedList.Count, loadedList.Count)
            For index As Integer = 0 To savedList.Count - 1
                Assert.True(AppMethodHelper.CompareObjects(savedList(index), loadedList(index)))
            Next
        Next
    End Sub

    <Fact>
    Public Sub FolderWithoutSettingsGivesEmptyLists()
        Dim loaded As New AppSettings(TestSupport.TempFolder())
        Assert.Empty(loaded.QBFileInfoList)
        Assert.Empty(loaded.MeadowEntitySettings)
    End Sub

    <Fact>
    Public Sub LocationListOffersTheLocationsAndShowsTheLastProcessedDates()
        Dim folder As String = TestSupport.SetModuleState()
        Dim stored As New AppSettings
        stored.QBFileInfoList.Add(New QBFileInfo With {.Id = Guid.NewGuid, .QBCompanyname = "Sample Co"})
        stored.MeadowEntitySettings.Add(Location("Downtown", New Date(2026, 12, 10)))
        stored.MeadowEntitySettings.Add(Location("Uptown", New Date(2026, 11, 30)))
        stored.Save(Path.Combine(folder, "Meadow2QBD.XML"))

        AppMethodHelper.appSettings = New AppSettings(folder)
        Dim mainForm As New Main
        TestSupport.SetPrivate(mainForm, "hideGUI", True)
        Assert.Empty(TestSupport.CloseMessageBoxes(Sub() TestSupport.CallPrivate(mainForm, "ResetForm")))

        Assert.Equal({"<Select Entity>", "Downtown", "Uptown"}, mainForm.cmbSelectLocation.Items.Cast(Of MeadowEntity).Select(Function(e) e.EntityName))
        Assert.False(mainForm.btnProcessReceipts.Enabled)

        Assert.Empty(TestSupport.CloseMessageBoxes(Sub() mainForm.cmbSelectLocation.SelectedIndex = 2))
        Assert.Equal(New Date(2026, 11, 30).ToShortDateString, mainForm.lblReceiptsProcessed.Text)
        Assert.Equal(New Date(2026, 11, 27).ToShortDateString, mainForm.lblBillsProcessed.Text)
        Assert.True(mainForm.btnProcessReceipts.Enabled)
        Assert.Contains("(Uptown)", mainForm.Text)
    End Sub

End Class
