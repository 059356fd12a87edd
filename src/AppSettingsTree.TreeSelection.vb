' Responds to a selection in the settings tree by showing one of three panels and loading the data
' that panel needs. The "QB Files" branch copies the stored QB file list, rebinds the list box
' through ResetQBFilesListbox, and briefly connects to the open QuickBooks company so that its
' matching entry can be selected and enabled. The "Entity" branch loads the entity settings once,
' binds a combo box to the same QB file list with a "<None>" entry in front, and may switch the
' open QB file. It then writes the screen fields into currentEntity and, the first time, into
' initialEntity. The initializing flag is raised around each selection that the code makes itself.
Imports AppClassHelper
Imports AppDBHelper
Imports APIHelper
Imports QBSDKHelperV2
Imports QBSDKHelperV2.QBSDKHelper
Imports ACSIEncryption
Imports ApplicationUpdater
Imports System.IO.Path
Imports System.IO
Imports System.IO.Directory
Imports System.IO.DirectoryInfo
Imports System.IO.File

Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form

#Region "Private Declarations"
#End Region

#Region "Controls"
#End Region


#Region "Click and Index Changes"
    ''' <summary>
    ''' Only level-1 nodes choose a panel. Their Text must match one of the three cases exactly. A
    ''' level-1 node with any other text leaves the panels as they were. A node at any other level
    ''' hides all three panels.
    ''' </summary>
    Private Sub tvSettings_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvSettings.AfterSelect
        If e.Node.Level = 1 Then
            Select Case e.Node.Text
                Case "General"
                    PanQBFiles.Visible = False
                    panEntity.Visible = False
                    panSharedFolder.Visible = True
                    panSharedFolder.BringToFront()
                Case "QB Files"
                    panSharedFolder.Visible = False
                    panEntity.Visible = False
                    PanQBFiles.Visible = True
                    PanQBFiles.BringToFront()

                    lblStatus.Text = "Retrieving QB Files ..."
                    lblStatus.Refresh()

                    ' The list is rebuilt on every visit to this node, so edits held in it are
                    ' replaced by the stored settings. The stored items are added as they are,
                    ' while the Entity branch builds a new QBFileInfo for each entry, field by
                    ' field.
                    qbFileInfoList = New List(Of QBFileInfo)()

                    If Not IsNothing(appSettings.QBFileInfoList) Then
                        For Each q As QBFileInfo In appSettings.QBFileInfoList
                            qbFileInfoList.Add(q)
                        Next

                        ' currentQBFileInfo is only replaced when stored settings exist. With no
                        ' stored list it keeps whatever it held before.
                        currentQBFileInfo = New QBFileInfo()
                    End If

                    ' ResetQBFilesListbox sorts the new list by company name and clears the
                    ' selection, so the stored index below refers to the sorted order.
                    ResetQBFilesListbox()

                    ' The flag stays raised through the index restore and the whole connection
                    ' attempt, and is lowered only after the connection is closed.
                    initializing = True
                    ' A stored index of 0 or above is restored. An index below 0 leaves the list
                    ' unselected.
                    If lbQBFileInfoLastIndex >= 0 Then
                        lbQBFiles.SelectedIndex = lbQBFileInfoLastIndex
                    Else
                        lbQBFiles.SelectedIndex = -1
                    End If


                    ' These are the button states used when no open company file matches a list
                    ' entry, including when the connection fails.
                    btnQBDesktop.Text = "Connect QB"
                    btnDelete.Enabled = False
                    btnSaveQBFiles.Enabled = False

                    ' The connection targets whatever company file QuickBooks currently has open
                    ' rather than a path from the list.
                    connInfo.UseCurrentOpenQBFile = True
                    qbconn = New QBConnection()

                    Try
                        qbconn.Open(connInfo)
                        If qbconn.isValidQBConnection(connInfo) Then
                            Dim qbCompQuery As New CompanyQuery()
                            qbComp = qbCompQuery.GetCompany(qbconn, qbResponse)

                            ' UpdateDeskTopScreenFields runs only after a valid connection and a
                            ' company query. If the open fails, the desktop fields keep their
                            ' earlier values.
                            UpdateDeskTopScreenFields()

                            If qbFileInfoList IsNot Nothing Then
                                If qbFileInfoList.Count > 0 Then
                                    'Need to find the loction of current qbfilename in listBox and select that item
                                    Dim i As Integer = 0
                                    ' The counter runs alongside the items, because the list box
                                    ' is bound to the sorted qbFileInfoList and its positions
                                    ' match the item order. The first item whose QBPathOrRealm
                                    ' equals the open company file name is selected. For example,
                                    ' a match on the third item selects index 2.
                                    For Each item As QBFileInfo In lbQBFiles.Items
                                        If item.QBPathOrRealm = qbconn.CurrentQBCompanyFileName() Then
                                            lbQBFiles.SelectedIndex = i
                                            ' A match means the open file is already saved, so the
                                            ' button offers "New" and the item can be deleted or
                                            ' saved again.
                                            btnQBDesktop.Text = "New"
                                            btnDelete.Enabled = True
                                            btnSaveQBFiles.Enabled = True
                                            Exit For
                                        End If
                                        i = i + 1
                                    Next

                                Else
                                    'make sure New is enabled
                                    btnSaveQBFiles.Enabled = True

                                End If
                            End If
                        Else

                        End If

                    Catch ex As Exception
                    Finally
                        If qbconn IsNot Nothing Then qbconn.Close()
                    End Try

                    initializing = False
                    lblStatus.Text = ""
                    lblStatus.Refresh()

                Case "Entity"

                    panSharedFolder.Visible = False
                    PanQBFiles.Visible = False
                    panEntity.Visible = True
                    panEntity.BringToFront()

                    ' Entity settings are copied from appSettings only while entitySettingsList is
                    ' Nothing. Later visits keep the in-memory list and the current field values.
                    If entitySettingsList Is Nothing Then
                        lblStatus.Text = "Retrieving data for Entity settings ..."
                        lblStatus.Refresh()

                        entitySettingsList = New List(Of MeadowEntity)()

                        If Not appSettings.MeadowEntitySettings Is Nothing Then
                            For Each meEnt As MeadowEntity In appSettings.MeadowEntitySettings
                                entitySettingsList.Add(meEnt)
                            Next
                        End If

                        currentEntity = New MeadowEntity()
                        ' The fields start as a new empty entity, the QB combo boxes with only their
                        ' "<Not Selected>" entry.
                        ResetEntity()
                    End If

                    ' The list box is rebound on every visit, even when the data was already
                    ' loaded.
                    ResetEntityListbox()

                    initializing = True
                    If lbEntityLastIndex >= 0 Then
                        lbEntity.SelectedIndex = lbEntityLastIndex
                    Else
                        lbEntity.SelectedIndex = -1
                    End If
                    initializing = False
                    ' qbFileInfoList is still Nothing only if the QB Files node has not been
                    ' visited yet. In that case a copy is built here and sorted by company name.
                    If qbFileInfoList Is Nothing Then
                        qbFileInfoList = New List(Of QBFileInfo)()
                        If Not (appSettings.QBFileInfoList Is Nothing) Then
                            For Each fil As QBFileInfo In appSettings.QBFileInfoList
                                Dim qbfi As New QBFileInfo()
                                qbfi.Id = fil.Id
                                qbfi.QBCompanyname = fil.QBCompanyname
                                qbfi.QBPathOrRealm = fil.QBPathOrRealm
                                qbfi.QBVersion = fil.QBVersion
                                qbfi.Active = fil.Active
                                qbfi.ReportingUser = fil.ReportingUser
                                qbfi.ReportingPassword = fil.ReportingPassword
                                qbfi.AuthTicket = fil.AuthTicket
                                qbfi.RefreshToken = fil.RefreshToken

                                qbFileInfoList.Add(qbfi)
                            Next
                        End If
                        qbFileInfoList.Sort(Function(a, b) a.QBCompanyname.CompareTo(b.QBCompanyname))
                    End If

                    ' The name check stops repeat visits from adding a second "<None>" row. It is
                    ' inserted after sorting, so it is the first combo item and index 0 selects
                    ' it.
                    If qbFileInfoList.Where(Function(a) a.QBCompanyname = "<None>").Count() = 0 Then
                        Dim qbfi As New QBFileInfo()
                        qbfi.QBCompanyname = "<None>"
                        qbfi.QBPathOrRealm = ""
                        qbFileInfoList.Insert(0, qbfi)

                    End If

                    initializing = True
                    ' The combo keeps its own position in the list, apart from the QB Files list
                    ' box bound to the same list.
                    cmbEntityQBFile.BindingContext = New BindingContext
                    ' Setting DataSource to Nothing first forces a full rebind, even when the same
                    ' list instance is assigned again.
                    cmbEntityQBFile.DataSource = Nothing
                    cmbEntityQBFile.DataSource = qbFileInfoList
                    cmbEntityQBFile.DisplayMember = "QBCompanyname"
                    cmbEntityQBFile.ValueMember = "QBPathOrRealm"

                    ' In a VB string comparison Nothing counts as "", so a Nothing or empty
                    ' QBFullFileName falls to index 0, the "<None>" entry.
                    If currentEntity.QBFullFileName > "" Then
                        cmbEntityQBFile.SelectedValue = currentEntity.QBFullFileName
                    Else
                        cmbEntityQBFile.SelectedIndex = 0
                    End If

                    initializing = False

                    ' An empty name disables Add and Delete. Otherwise a restored list selection
                    ' (lbEntityLastIndex of 0 or above) means an existing entity is being edited,
                    ' which shows Update and Reset. Without one, the screen shows Add and Clear.
                    If String.IsNullOrEmpty(txtEntityName.Text) Then
                        btnEntityAddUpdate.Enabled = False
                        btnEntityDelete.Enabled = False
                        btnEntityAddUpdate.Text = "Add"
                        btnEntityClear.Text = "Clear"

                    Else
                        If lbEntityLastIndex >= 0 Then
                            btnEntityAddUpdate.Text = "Update"
                            btnEntityClear.Text = "Reset"
                        Else
                            btnEntityAddUpdate.Text = "Add"
                            btnEntityClear.Text = "Clear"

                        End If
                    End If

                    'check if current qbfile and open qbfile are the same and dothe following otherwise
                    If Not Me.currentEntity.QBFullFileName Is Nothing Then
                        ' A Nothing QBFullFileName skips this block, so the open QB file is left
                        ' alone. When the entity names a different file, any open file is closed
                        ' before UpdateQBControls runs. With nothing open, only UpdateQBControls
                        ' runs.
                        If Not Me.currentEntity.QBFullFileName.Equals(ActiveQBFileAndPath) Then
                            'close current qb file
                            If Not String.IsNullOrEmpty(ActiveQBFileAndPath) Then

                                CloseQBFile()

                                lblQBFileStatus.Text = "Not Connected"
                                lblQBFileStatus.Refresh()
                            End If

                            'set current qb file to file in currently selected entity
                            UpdateQBControls()

                        End If
                    End If


                    'populate this from screen items

                    currentEntity.EntityName = txtEntityName.Text.Trim()

                    ' MeadowID keeps only a positive whole number, written back in its plain form.
                    ' " 007 " gives "7", while "0", "-3" and "abc" all give "".
                    Dim x As Integer = 0
                    If Integer.TryParse(txtMeadowID.Text.Trim(), x) Then
                        If x > 0 Then
                            currentEntity.MeadowID = CInt(txtMeadowID.Text.Trim()).ToString()
                        Else
                            currentEntity.MeadowID = ""
                        End If
                    Else
                        currentEntity.MeadowID = ""
                    End If

                    currentEntity.MeadowAPIClientKey = txtAPIClientKey.Text.Trim()
                    currentEntity.PartialEntityData = True
                    currentEntity.ExciseInCOGS = cbExciseInCOGS.Checked
                    currentEntity.DebitRoundUp = cbDebitRoundUp.Checked

                    ' An empty or non-numeric box maps to 0. A number goes through CInt, so "5"
                    ' gives 5 and "2.5" gives 2 by banker's rounding.
                    If String.IsNullOrEmpty(txtDebitRoundUpInterval.Text) Then
                        currentEntity.DebitRoundUpInterval = 0
                    Else
                        currentEntity.DebitRoundUpInterval = CInt(Val(txtDebitRoundUpInterval.Text))
                    End If
                    'QB Info

                    currentEntity.ShowDiscount = cbShowDiscount.Checked
                    currentEntity.ShowReturn = cbShowReturn.Checked
                    currentEntity.DetailSalesCOGS = cbDetailSalesCOGS.Checked

                    ' The combo's ValueMember is QBPathOrRealm, so the "<None>" entry stores "".
                    ' With no item selected, SelectedValue is Nothing.
                    currentEntity.QBFullFileName = cmbEntityQBFile.SelectedValue


                    'Recept
                    currentEntity.ReceiptLastProcessed = dtReceiptLastProcessed.Value.Date

                    ' These IDs are overwritten from whatever each combo has selected. With no
                    ' selection, SelectedValue is Nothing and the entity field receives that.
                    currentEntity.QBClassID = cmbQBClass.SelectedValue
                    currentEntity.QBReceiptCustomerItemID = cmbSalesRecCustomer.SelectedValue
                    currentEntity.QBSubtotalItemID = cmbSubtotalItem.SelectedValue
                    currentEntity.QBLoyaltyItemID = cmbLoyaltyItem.SelectedValue
                    currentEntity.QbFeesItemID = cmbFeesItem.SelectedValue
                    currentEntity.QbCreditItemID = cmbCreditItem.SelectedValue
                    currentEntity.QbAdjustmentItemID = cmbAdjustmentItem.SelectedValue
                    currentEntity.QBTotalSalesOffsetItemID = cmbTotalSalesOffestItem.SelectedValue

                    ' When the box is unchecked, the discount item ID is not cleared; it keeps its
                    ' earlier value. The return item below follows the same rule.
                    If cbShowDiscount.Checked Then
                        currentEntity.QBDiscountItemID = cmbDiscountItem.SelectedValue
                    End If


                    If cbShowReturn.Checked Then
                        currentEntity.QBReturnItemID = cmbReturnItem.SelectedValue
                    End If


                    currentEntity.BreakoutAdultMedical = cbBreakoutAdultMedical.Checked
                    If cbBreakoutAdultMedical.Checked Then
                        ' The grouping is written only when breakout is checked. The initialEntity
                        ' copy below instead follows whether a grouping item is selected.
                        currentEntity.GroupAdultMedicalBy = cmbGroupAdultMedicalBy.SelectedItem
                    End If

                    currentEntity.QBInvAdjustInvAssetAccountID = cmbInvAssetAccount.SelectedValue
                    currentEntity.QBInvAdjustCOGSAccountID = cmbCOGSAccount.SelectedValue


                    'Bill
                    If processingBills = True Then
                        currentEntity.QBBillAPAccountID = cmbBillAPAccount.SelectedValue
                        currentEntity.QBBillExciseCOGSAccountID = cmbBillExciseCOGSAccount.SelectedValue
                        currentEntity.QBBillShipHandleAccountID = cmbBillShipHandleAccount.SelectedValue


                        currentEntity.BillMeadowIDRefNum = cbBillMeadowIDRefNum.Checked

                        currentEntity.BillUseVendorMap = cbBillUseVendorMap.Checked
                        currentEntity.BillLastProcessed = dtBillLastProcessed.Value.Date
                    End If


                    'Drop
                    If processingCashDrop = True Then
                        currentEntity.QBDropClearingAccountID = cmbDropClearingAccount.SelectedValue
                        currentEntity.DropLastProcessed = dtDropLastProcessed.Value.Date
                    End If

                    'Inventory Adjust
                    If processingInvAdjustment = True Then
                        currentEntity.InvAdjustLastProcessed = dtInvAdjustProcessed.Value.Date
                    End If

                    ' initialEntity is built only while it is Nothing, and this handler never sets
                    ' it back. A later visit therefore keeps the first snapshot of the screen.
                    If initialEntity Is Nothing Then
                        lblEntityID.Text = ""
                        initialEntity = New MeadowEntity()

                        initialEntity.EntityName = txtEntityName.Text.Trim()

                        Dim y As Integer = 0
                        If Integer.TryParse(txtMeadowID.Text.Trim(), y) Then
                            If y > 0 Then
                                initialEntity.MeadowID = CInt(txtMeadowID.Text.Trim()).ToString()
                            Else
                                initialEntity.MeadowID = ""
                            End If
                        Else
                            initialEntity.MeadowID = ""
                        End If

                        initialEntity.MeadowAPIClientKey = txtAPIClientKey.Text.Trim()
                        initialEntity.PartialEntityData = True
                        initialEntity.ExciseInCOGS = cbExciseInCOGS.Checked
                        initialEntity.DebitRoundUp = cbDebitRoundUp.Checked

                        If String.IsNullOrEmpty(txtDebitRoundUpInterval.Text) Then
                            initialEntity.DebitRoundUpInterval = 0
                        Else
                            ' This is the same rule as for currentEntity. Because Val reads
                            ' leading digits, "12abc" gives 12.
                            initialEntity.DebitRoundUpInterval = CInt(Val(txtDebitRoundUpInterval.Text))
                        End If
                        'QB Info

                        initialEntity.ShowDiscount = cbShowDiscount.Checked
                        initialEntity.ShowReturn = cbShowReturn.Checked
                        initialEntity.DetailSalesCOGS = cbDetailSalesCOGS.Checked

                        initialEntity.QBFullFileName = cmbEntityQBFile.SelectedValue


                        'Recept
                        initialEntity.ReceiptLastProcessed = dtReceiptLastProcessed.Value.Date

                        initialEntity.QBClassID = cmbQBClass.SelectedValue
                        initialEntity.QBReceiptCustomerItemID = cmbSalesRecCustomer.SelectedValue
                        initialEntity.QBSubtotalItemID = cmbSubtotalItem.SelectedValue
                        initialEntity.QBLoyaltyItemID = cmbLoyaltyItem.SelectedValue
                        initialEntity.QbFeesItemID = cmbFeesItem.SelectedValue
                        initialEntity.QbCreditItemID = cmbCreditItem.SelectedValue
                        initialEntity.QbAdjustmentItemID = cmbAdjustmentItem.SelectedValue
                        initialEntity.QBTotalSalesOffsetItemID = cmbTotalSalesOffestItem.SelectedValue

                        If cbShowDiscount.Checked Then
                            initialEntity.QBDiscountItemID = cmbDiscountItem.SelectedValue
                        End If


                        If cbShowReturn.Checked Then
                            initialEntity.QBReturnItemID = cmbReturnItem.SelectedValue
                        End If

                        initialEntity.BreakoutAdultMedical = cbBreakoutAdultMedical.Checked
                        ' Unlike currentEntity, the grouping is taken whenever an item is
                        ' selected, whatever the breakout box says. With no selection it becomes
                        ' "".
                        If Not cmbGroupAdultMedicalBy.SelectedIndex < 0 Then
                            initialEntity.GroupAdultMedicalBy = cmbGroupAdultMedicalBy.SelectedItem
                        Else
                            initialEntity.GroupAdultMedicalBy = ""
                        End If

                        initialEntity.QBInvAdjustInvAssetAccountID = cmbInvAssetAccount.SelectedValue
                        initialEntity.QBInvAdjustCOGSAccountID = cmbCOGSAccount.SelectedValue

                        ' The snapshot follows the same processing flags as currentEntity. Fields
                        ' for a process that is off stay at their MeadowEntity defaults.
                        If processingBills = True Then
                            initialEntity.BillLastProcessed = dtBillLastProcessed.Value.Date

                            initialEntity.QBBillAPAccountID = cmbBillAPAccount.SelectedValue
                            initialEntity.QBBillExciseCOGSAccountID = cmbBillExciseCOGSAccount.SelectedValue
                            initialEntity.QBBillShipHandleAccountID = cmbBillShipHandleAccount.SelectedValue

                            initialEntity.BillMeadowIDRefNum = cbBillMeadowIDRefNum.Checked

                            initialEntity.BillUseVendorMap = cbBillUseVendorMap.Checked
                        End If

                        If processingCashDrop = True Then
                            initialEntity.DropLastProcessed = dtDropLastProcessed.Value.Date

                            initialEntity.QBDropClearingAccountID = cmbDropClearingAccount.SelectedValue
                        End If

                        If processingInvAdjustment = True Then
                            initialEntity.InvAdjustLastProcessed = dtInvAdjustProcessed.Value.Date
                        End If
                    End If


                    lblStatus.Text = ""
                    lblStatus.Refresh()

                    ' Selecting the whole name before focusing means the first keystroke replaces
                    ' it.
                    txtEntityName.SelectAll()
                    txtEntityName.Focus()


            End Select
        Else
            panSharedFolder.Visible = False
            PanQBFiles.Visible = False
            panEntity.Visible = False
        End If


    End Sub


    ''' <summary>
    ''' Sorts the shared QB file list, rebinds the list box to it and clears its selection. The flag
    ''' is raised throughout because each step can change the list box selection.
    ''' </summary>
    Private Sub ResetQBFilesListbox()


        initializing = True


        If qbFileInfoList IsNot Nothing Then
            ' The sort changes the list in place. It is the same list the entity combo is bound
            ' to, so the combo's order changes too.
            qbFileInfoList.Sort(Function(x, y) x.QBCompanyname.CompareTo(y.QBCompanyname))
            ' The list raises no change events, so its binding position is brought back within the
            ' list after an entry was removed.
            CType(BindingContext(qbFileInfoList), CurrencyManager).Refresh()
        End If


        ' Clearing DataSource first makes the reassignment rebind even when qbFileInfoList is the
        ' same instance as before. A Nothing list leaves the box empty.
        lbQBFiles.DataSource = Nothing
        lbQBFiles.DataSource = qbFileInfoList
        lbQBFiles.DisplayMember = "QBCompanyname"
        ' Selections return the entry's Id, unlike the entity combo, which returns QBPathOrRealm.
        lbQBFiles.ValueMember = "Id"
        lbQBFiles.SelectedIndex = -1
        initializing = False

    End Sub

    ''' <summary>
    ''' Blanks every QB file text box and puts the buttons back into the "Connect QB" state with
    ''' Save and Delete off.
    ''' </summary>
    Private Sub ClearQBInfoFields()

        txtQBCompanyName.Text = ""
        txtQBPathOrRealm.Text = ""
        txtQBVersion.Text = ""

        txtQBReportPassword.Text = ""
        txtQBReportUser.Text = ""
        txtQBExtractorID.Text = ""
        TxtAuthTicket.Text = ""
        TxtRefreshToken.Text = ""
        TxtJalvarelProduct.Text = ""
        btnQBDesktop.Text = "Connect QB"


        btnSaveQBFiles.Enabled = False
        btnDelete.Enabled = False
        ' Unlike ResetQBFilesListbox, this clears the list selection without raising the
        ' initializing flag.
        lbQBFiles.SelectedIndex = -1

    End Sub

#End Region

End Class
