Imports System.IO
Imports System.Xml.Serialization

Namespace Global.AppClassHelper

    ''' <summary>
    ''' Maps one Meadow value (vendor, tax, cash drop or adjustment reason) to a QuickBooks list item.
    ''' Amount is only used while processing and is not part of the mapping.
    ''' </summary>
    Public Class MeadowXref
        Public Property MeadowValue As String = ""
        Public Property QBListID As String
        Public Property Amount As Decimal?
    End Class

    ''' <summary>
    ''' Maps one Meadow payment type to the QuickBooks payment item and its credit memo offset item.
    ''' The amounts are only used while processing.
    ''' </summary>
    Public Class PaymentXref
        Public Property MeadowValue As String
        Public Property Amount As Decimal? = 0
        Public Property FeeAmount As Decimal? = 0
        Public Property DebitRoundUpAmount As Decimal? = 0
        Public Property QBCMPaymentItemListID As String
        Public Property QBCMPaymentOffsetListID As String
        Public Property QBDepositAccountListID As String
        Public Property QBPaymentMethodListID As String
    End Class

    ''' <summary>
    ''' Maps one Meadow product category to the QuickBooks non-inventory item, inventory asset and
    ''' cost of goods sold accounts.
    ''' </summary>
    Public Class ProductXref
        Public Property MeadowValue As String
        Public Property QBItemListID As String
        Public Property QBInventoryAssetListID As String
        Public Property QBCostOfGoodsSoldListID As String
    End Class

    ''' <summary>
    ''' A QuickBooks company file known to the application.
    ''' </summary>
    Public Class QBFileInfo
        Public Property Id As Guid?
        Public Property QBCompanyname As String
        Public Property QBPathOrRealm As String
        Public Property QBVersion As String
        Public Property Active As Boolean
        Public Property ReportingUser As String
        Public Property ReportingPassword As String
        Public Property AuthTicket As String
        Public Property RefreshToken As String
    End Class

    ''' <summary>
    ''' The settings of one Meadow location (entity): its QuickBooks file, list items, accounts,
    ''' options, last processed dates and cross-references.
    ''' </summary>
    Public Class MeadowEntity
        Public Sub New()
            ProductXref = New List(Of ProductXref)
            PaymentItemXref = New List(Of PaymentXref)
            TaxItemXref = New List(Of MeadowXref)
            VendorXref = New List(Of MeadowXref)
            CashDropXref = New List(Of MeadowXref)
            InvAdjustXref = New List(Of MeadowXref)
        End Sub

        Public Property Id As Guid?
        Public Property EntityName As String
        Public Property PartialEntityData As Boolean?
        Public Property MeadowID As String
        Public Property MeadowAPIClientKey As String
        Public Property QBFullFileName As String
        Public Property QBClassID As String
        Public Property QBReceiptCustomerItemID As String
        Public Property QBSubtotalItemID As String
        Public Property QBLoyaltyItemID As String
        Public Property QbFeesItemID As String
        Public Property QbCreditItemID As String
        Public Property QbAdjustmentItemID As String
        Public Property QBTotalSalesOffsetItemID As String
        Public Property QBDiscountItemID As String
        Public Property QBReturnItemID As String
        Public Property QBInvAdjustInvAssetAccountID As String
        Public Property QBInvAdjustCOGSAccountID As String
        Public Property QBBillAPAccountID As String
        Public Property QBBillExciseCOGSAccountID As String
        Public Property QBBillShipHandleAccountID As String
        Public Property QBDropClearingAccountID As String
        Public Property ExciseInCOGS As Boolean?
        Public Property DebitRoundUp As Boolean
        Public Property DebitRoundUpInterval As Integer
        Public Property ShowDiscount As Boolean?
        Public Property ShowReturn As Boolean?
        Public Property DetailSalesCOGS As Boolean
        Public Property BreakoutAdultMedical As Boolean?
        Public Property GroupAdultMedicalBy As String
        Public Property BillMeadowIDRefNum As Boolean?
        Public Property BillUseVendorMap As Boolean?
        Public Property ReceiptLastProcessed As Date
        Public Property BillLastProcessed As Date
        Public Property BillCreditLastProcessed As Date
        Public Property DropLastProcessed As Date
        Public Property InvAdjustLastProcessed As Date
        Public Property ProductXref As List(Of ProductXref)
        Public Property PaymentItemXref As List(Of PaymentXref)
        Public Property TaxItemXref As List(Of MeadowXref)
        Public Property VendorXref As List(Of MeadowXref)
        Public Property CashDropXref As List(Of MeadowXref)
        Public Property InvAdjustXref As List(Of MeadowXref)
    End Class

    ''' <summary>
    ''' The application settings, kept as the XML file "ProductName.XML" in the shared folder.
    ''' </summary>
    Public Class AppSettings
        Public Sub New()
            QBFileInfoList = New List(Of QBFileInfo)
            MeadowEntitySettings = New List(Of MeadowEntity)
        End Sub

        ''' <summary>
        ''' Reads the settings file in the folder. A missing file gives empty settings.
        ''' </summary>
        Public Sub New(settingsFolder As String)
            Me.New()
            Dim fullFileName As String = Path.Combine(settingsFolder, Global.Meadow2QBD.My.Application.Info.ProductName & ".XML")
            If File.Exists(fullFileName) Then
                Using reader As New StreamReader(fullFileName)
                    Dim stored As AppSettings = CType(New XmlSerializer(GetType(AppSettings)).Deserialize(reader), AppSettings)
                    LogFileRetention = stored.LogFileRetention
                    QBFileInfoList = stored.QBFileInfoList
                    MeadowEntitySettings = stored.MeadowEntitySettings
                End Using
            End If
        End Sub

        Public Property LogFileRetention As Integer
        Public Property QBFileInfoList As List(Of QBFileInfo)
        Public Property MeadowEntitySettings As List(Of MeadowEntity)

        ''' <summary>
        ''' Writes the settings to the XML file.
        ''' </summary>
        Public Sub Save(fullFileName As String)
            Using writer As New StreamWriter(fullFileName)
                Call New XmlSerializer(GetType(AppSettings)).Serialize(writer, Me)
            End Using
        End Sub

        ''' <summary>
        ''' Returns the stored QB file with the Id, or an empty one when there is none.
        ''' </summary>
        Public Function GetQBFile(id As Guid?) As QBFileInfo
            Return If(QBFileInfoList.Find(Function(qbFile) Nullable.Equals(qbFile.Id, id)), New QBFileInfo)
        End Function
    End Class

End Namespace
