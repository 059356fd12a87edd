Imports QBSDKHelperV2.QBSDKHelper
Imports AppClassHelper
Imports ApplicationUpdater
Imports APIHelper

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared as a GroupBox despite its cb prefix, so it is a container for other controls and
    ''' not a check box. WithEvents on this and the following control fields lets methods with a
    ''' Handles clause bind to their events, and assigning a new instance to such a field moves
    ''' those handlers to the new control.
    ''' </summary>
    Friend WithEvents cbInvAdjust As GroupBox
    Friend WithEvents lblInvAdjustXref As Label
    Friend WithEvents dgvInvAdjustXref As DataGridView
    Friend WithEvents lblInvAdjustProcessed As Label
    Friend WithEvents dtInvAdjustProcessed As DateTimePicker
    ''' <summary>
    ''' The field name is spelled Offest while its label field is spelled Offset, so code that
    ''' refers to this combo box must use the field name exactly as written.
    ''' </summary>
    Friend WithEvents cmbTotalSalesOffestItem As ComboBox
    Friend WithEvents lblTotalSalesOffsetItem As Label
    Friend WithEvents lblExciseInCOGS As Label
    Friend WithEvents cbExciseInCOGS As CheckBox
    Friend WithEvents lblShowDiscount As Label
    Friend WithEvents cbShowDiscount As CheckBox
    Friend WithEvents cmbDiscountItem As ComboBox
    Friend WithEvents lblDiscountItem As Label
    Friend WithEvents cmbReturnItem As ComboBox
    Friend WithEvents lblReturnItem As Label
    Friend WithEvents lblShowReturns As Label
    Friend WithEvents cbShowReturn As CheckBox
    Friend WithEvents PanQBFiles As Panel
    ''' <summary>
    ''' Controls declared Friend, like these, can be reached from any code in the same assembly, not
    ''' only from this form.
    ''' </summary>
    Friend WithEvents TxtJalvarelProduct As TextBox
    Friend WithEvents TxtRefreshToken As TextBox
    Friend WithEvents TxtAuthTicket As TextBox
    Friend WithEvents txtQBExtractorID As TextBox
    Friend WithEvents lblExtractorID As Label
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnQBOnLine As Button
    Friend WithEvents cbInactive As CheckBox
    Friend WithEvents txtQBReportPassword As TextBox
    Friend WithEvents txtQBReportUser As TextBox
    Friend WithEvents lblQBReportingPassword As Label
    Friend WithEvents lblQBReportUser As Label
    Friend WithEvents lblQBVersion As Label
    Friend WithEvents txtQBVersion As TextBox
    Friend WithEvents lblQBPathRealm As Label
    Friend WithEvents txtQBPathOrRealm As TextBox
    Friend WithEvents btnSaveQBFiles As Button
    Friend WithEvents btnQBDesktop As Button
    Friend WithEvents lblQBCompanyFile As Label
    Friend WithEvents txtQBCompanyName As TextBox
    Friend WithEvents lbQBFiles As ListBox
    Friend WithEvents lnkMapTaxes As LinkLabel
    Friend WithEvents lnkMapPayments As LinkLabel
    Friend WithEvents cmbFeesItem As ComboBox
    Friend WithEvents lblFeesItem As Label
    Friend WithEvents cmbAdjustmentItem As ComboBox
    Friend WithEvents lblAdjustmentItem As Label
    Friend WithEvents cmbCreditItem As ComboBox
    Friend WithEvents lblCreditItem As Label
    Friend WithEvents cmbLoyaltyItem As ComboBox
    Friend WithEvents lblLoyaltyItem As Label
    Friend WithEvents lblSummarySalesCOGS As Label
    Friend WithEvents cbDetailSalesCOGS As CheckBox
    Friend WithEvents txtMeadowID As TextBox
    Friend WithEvents lblMeadowID As Label
    Friend WithEvents cmbCOGSAccount As ComboBox
    Friend WithEvents lblInvAdjustCOGSAccount As Label
    Friend WithEvents cmbInvAssetAccount As ComboBox
    Friend WithEvents lblInvAssetAccount As Label
    ''' <summary>
    ''' ToolTip1 is a WithEvents component, unlike ToolTip2 at the end of the class, which is a
    ''' Private plain field. Text attached through one tooltip does not appear through the other.
    ''' </summary>
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents cmbBillShipHandleAccount As ComboBox
    Friend WithEvents lblShipHandleAccount As Label
    Friend WithEvents lnkMapProducts As LinkLabel
    Friend WithEvents lblBillMeadowIDRefNum As Label
    Friend WithEvents cbBillMeadowIDRefNum As CheckBox
    Friend WithEvents lblDebitRoundUpInterval As Label
    Friend WithEvents txtDebitRoundUpInterval As TextBox
    Friend WithEvents lblDebitRoundUp As Label
    Friend WithEvents cbDebitRoundUp As CheckBox
    Friend WithEvents btnTestAPIConnection As Button
    Friend WithEvents txtAPIClientKey As TextBox
    Friend WithEvents lblClientID As Label
    Friend WithEvents lblMedicalGroupBy As Label
    Friend WithEvents cmbGroupAdultMedicalBy As ComboBox
    Friend WithEvents lblAdultMedical As Label
    Friend WithEvents cbBreakoutAdultMedical As CheckBox
    Friend WithEvents dgvVendorXref As DataGridView
    Friend WithEvents lblVendorXref As Label
    Friend WithEvents lblBillUseVendorMap As Label
    Friend WithEvents cbBillUseVendorMap As CheckBox

    ''' <summary>
    ''' Dim at class level declares Private fields. The String fields start as Nothing until
    ''' something assigns them.
    ''' </summary>
    Dim compName As String
    Dim dbErrMessage As String
    Dim origAppFolder As String
    ''' <summary>
    ''' List fields start as Nothing, so calling a member on one before it is assigned raises a
    ''' NullReferenceException. currentQBFileInfo and initialQBFileInfo are separate fields of the
    ''' same type.
    ''' </summary>
    Dim qbFileInfoList As List(Of AppClassHelper.QBFileInfo)
    Dim currentQBFileInfo As AppClassHelper.QBFileInfo
    Dim initialQBFileInfo As AppClassHelper.QBFileInfo
    ''' <summary>
    ''' Integer fields start at 0, which is also the index of the first ListBox item. An index that
    ''' was never assigned therefore looks the same as a selection of the first entry.
    ''' </summary>
    Dim lbQBFileInfoLastIndex As Integer
    Dim entitySettingsList As List(Of AppClassHelper.MeadowEntity)
    ''' <summary>
    ''' Declared Friend, so other code in the assembly can read or replace the current entity,
    ''' unlike the Private Dim fields around it.
    ''' </summary>
    Friend currentEntity As AppClassHelper.MeadowEntity
    Dim initialEntity As AppClassHelper.MeadowEntity
    Dim qbCustomerList As List(Of Customer)
    Dim qbClassList As List(Of [Class])
    ''' <summary>
    ''' The Friend lists of QuickBooks items and accounts are visible across the assembly, while the
    ''' Dim lists stay Private to this form.
    ''' </summary>
    Friend qbItemOtherChargeList As List(Of ItemOtherCharge)
    Dim qbAllAccountList As List(Of Account)
    ''' <summary>
    ''' Typed as ItemOtherCharge rather than a separate sales-tax type, so it shares its element
    ''' type with the loyalty, fees, credit, adjustment, total-sales-offset and return lists.
    ''' </summary>
    Friend qbSalesTaxItemList As List(Of ItemOtherCharge)
    Dim qbLoyaltyItemList As List(Of ItemOtherCharge)
    Dim qbFeesItemList As List(Of ItemOtherCharge)
    Dim qbCreditItemList As List(Of ItemOtherCharge)
    Dim qbAdjustmentItemList As List(Of ItemOtherCharge)
    Dim qbTotalSalesOffsetItemList As List(Of ItemOtherCharge)
    ''' <summary>
    ''' The payment lists hold ItemPayment, while the payment-offset and debit-offset lists hold
    ''' ItemOtherCharge. The two kinds cannot go into one typed list without conversion.
    ''' </summary>
    Friend qbPaymentItemList As List(Of ItemPayment)
    Dim qbDebitPaymentItemList As List(Of ItemPayment)
    Dim qbCashlessATMItemList As List(Of ItemPayment)
    Friend qbPaymentOffsetItemList As List(Of ItemOtherCharge)
    Dim qbDebitOffsetItemList As List(Of ItemOtherCharge)
    Dim qbCreditPaymentItemList As List(Of ItemPayment)
    Dim qbSubtotalItemList As List(Of ItemSubtotal)
    Dim qbDiscountItemList As List(Of ItemDiscount)
    Dim qbReturnItemList As List(Of ItemOtherCharge)
    Dim qbBillAPAccountList As List(Of Account)
    Dim qbBillExciseCOGSAccountList As List(Of Account)
    Dim qbBillShipHandleAccountList As List(Of Account)
    Dim qbDropClearingAccountList As List(Of Account)
    Friend qbNonInventoryItemList As List(Of ItemNonInventory)
    Friend qbInvAssetAccountList As List(Of Account)
    Friend qbCOGSAccountList As List(Of Account)
    Dim qbVendorList As List(Of Vendor)
    ''' <summary>
    ''' Holds MeadowXref entries while qbVendorList holds Vendor objects, so the two lists have
    ''' different element types. The two index fields that follow start at 0, like every Integer
    ''' field here.
    ''' </summary>
    Dim meadowVendorList As List(Of MeadowXref)
    Dim meadowVendorIdx As Integer
    Dim qbVendorIdx As Integer
    Dim qbCashDropAccountList As List(Of Account)
    ''' <summary>
    ''' The cash-drop and inventory-adjustment fields below repeat the vendor pattern, pairing a
    ''' MeadowXref list and an Account list with two Integer indexes.
    ''' </summary>
    Dim meadowCashDropXRefList As List(Of MeadowXref)
    Dim meadowCashDropToFromIdx As Integer
    Dim qbCashDropAcctIdx As Integer
    Dim meadowInvAdjustReasonIdx As Integer
    Dim qbInvAdjustReasonAcctIdx As Integer
    Dim qbInvAdjustAccountList As List(Of Account)
    Dim meadowInvAdjustXRefList As List(Of MeadowXref)
    Dim lbEntityLastIndex As Integer
    Dim defaultSharedFolderPath As String
    ''' <summary>
    ''' These Boolean flags start False until assigned.
    ''' </summary>
    Dim dataChanged As Boolean
    Dim initializing As Boolean
    Dim changemode As Boolean
    ''' <summary>
    ''' DateTime is a structure, so this field is never Nothing. Until it is assigned, it holds
    ''' DateTime.MinValue.
    ''' </summary>
    Dim defaultProcessDate As DateTime
    Private ToolTip2 As ToolTip
End Class
