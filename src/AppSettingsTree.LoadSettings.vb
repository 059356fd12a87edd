' Prepares the settings form for one company: LoadSettings resets status text and change flags,
' fills the shared folder and log retention boxes, prunes the tree when general setup is
' unfinished, sets default processing dates and drops entity tabs for features that are off. The
' initializing flag is raised around stretches where code, not the user, changes controls, and
' SetupVendorXrefGrid saves and restores that flag rather than clearing it. WaitCursor and
' NormalCursor pump pending messages so cursor changes show before or after long work.
Imports QBSDKHelperV2.QBSDKHelper
Imports AppClassHelper

Partial Public Class AppSettingsTree
  Inherits System.Windows.Forms.Form


  Friend Sub LoadSettings(ByVal passedComp As String, Optional ByVal generalSetupComplete As Boolean = True)
    Try
      compName = passedComp
      ' Gives January 1 of the current year; day and month are both 01, so the culture's date
      ' order does not matter to CDate.
      defaultProcessDate = CDate("01/01/" & Date.Now.Year.ToString)
      Text = My.Application.Info.Title & " Settings"
      If Not String.IsNullOrEmpty(compName) Then
        Text &= " (" & compName & ")"
      End If
      lblStatus.Text = ""
      lblQBFileStatus.Text = ""
      dataChanged = False
      initializing = True
      txtSharedFolder.Text = ""
      If String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
        txtSharedFolder.Text = appFolder
      Else
        txtSharedFolder.Text = My.Settings.CommonDataFolder
      End If

      ' Keeps only the first top-level node, and under it the first child plus any child titled
      ' General; both loops run backward so each removal leaves unvisited indexes unchanged.
      If Not generalSetupComplete Then
        Dim nodeCount As Integer
        Dim nodeDeleteIdx As Integer
        'Remove all but General tab
        If tvSettings.Nodes.Count > 0 Then
          nodeCount = tvSettings.Nodes.Count - 1
          For nodeDeleteIdx = nodeCount To 1 Step -1
            tvSettings.Nodes(nodeDeleteIdx).Remove()
          Next
        End If
        For childIdx As Integer = tvSettings.Nodes(0).Nodes.Count - 1 To 1 Step -1
          Dim no As TreeNode = tvSettings.Nodes(0).Nodes(childIdx)
          If no.Text <> "General" Then no.Remove()
        Next
      End If
      initializing = False
      SetControlsSizeAndLocation()

      ' A stored retention of 0 is treated as unset and falls back to the AppMethodHelper default.
      If appSettings.LogFileRetention = 0 Then
        txtLogRetention.Text = AppMethodHelper.LogFileRetention.ToString
      Else
        txtLogRetention.Text = appSettings.LogFileRetention.ToString
      End If
      ' -1 marks that no entity or file item has been selected yet.
      lbEntityLastIndex = -1
      lbQBFileInfoLastIndex = -1
      initializing = True
      dtReceiptLastProcessed.Value = defaultProcessDate
      ' Each optional feature either gets the default date or loses its tab in tcEntity, so
      ' disabled features never show a page.
      If processingBills Then
        dtBillLastProcessed.Value = defaultProcessDate
        lblVendorXref.Visible = cbBillUseVendorMap.Checked
        dgvVendorXref.Visible = cbBillUseVendorMap.Checked
      Else
        tcEntity.TabPages.Remove(tcEntityBills)
      End If
      If processingCashDrop Then
        dtDropLastProcessed.Value = defaultProcessDate
      Else
        tcEntity.TabPages.Remove(tcEntityCashDrop)
      End If
      If processingInvAdjustment Then
        dtInvAdjustProcessed.Value = defaultProcessDate
      Else
        tcEntity.TabPages.Remove(tcEntityInvAdjust)
      End If
      btnDelete.Enabled = False
      lnkMapProducts.Enabled = False
      lnkMapPayments.Enabled = False
      lnkMapTaxes.Enabled = False
      initializing = False
      origAppFolder = appFolder
      AdjustControlPositions()
      ' The tree has the focus first, as on Windows. Mono would give it to the Entity panel, whose
      ' Validating then runs on the first click in the tree before any entity is set.
      ActiveControl = tvSettings
    Catch ex As Exception
      ' Errors are shown rather than rethrown, so the form can stay open with only part of it set
      ' up.
      MessageBox.Show("Error Initializing AppSettingsTree Form: " & vbLf & vbLf & ex.Message, "Initialize Error", MessageBoxButtons.OK)
    End Try
  End Sub

  Private Sub WaitCursor()
    Cursor = Cursors.WaitCursor
    UseWaitCursor = True
    ' DoEvents lets the new cursor paint before the caller starts blocking work.
    Application.DoEvents()
  End Sub

  Private Sub NormalCursor()
    UseWaitCursor = False
    Cursor = Cursors.Default
    Application.DoEvents()
  End Sub

  Private Sub SetControlsSizeAndLocation()
    tvSettings.ExpandAll()
  End Sub

  Private Sub SetupVendorXrefGrid()
    ' A missing list becomes empty, so the grid still binds with no QuickBooks vendors.
    If qbVendorList Is Nothing Then qbVendorList = New List(Of Vendor)
    If qbVendorList.Count > 1 Then qbVendorList.Sort(Function(x, y) x.Name.CompareTo(y.Name))
    Dim blankVendor As New Vendor
    blankVendor.ListID = ""
    blankVendor.Name = "<None>"
    ' The blank vendor has an empty ListID, and mappings with no match or no QuickBooks ID are set
    ' to it so they show as <None>.
    If qbVendorList.Count > 0 Then qbVendorList.Insert(0, blankVendor)
    meadowVendorList = currentEntity.VendorXref
    ' Columns are built once; later calls only rebind the combo source and refill rows, with the
    ' indexes found by header name.
    If dgvVendorXref.Columns.Count = 0 Then
      dgvVendorXref.AutoGenerateColumns = False
      dgvVendorXref.AllowUserToAddRows = False
      dgvVendorXref.AllowUserToDeleteRows = True
      CommonMethod.InsertGridTextColumn(dgvVendorXref, 0, "Meadow Vendor", "MeadowVendor", False, True, 140, "Fill", "", True, "")
      CommonMethod.InsertGridComboBoxColumn(dgvVendorXref, 1, "QB Vendor", "QBVendor", False, True, 30, "Fill", "", False)
      meadowVendorIdx = dgvVendorXref.Columns.IndexOf(dgvVendorXref.Columns("Meadow Vendor"))
      qbVendorIdx = dgvVendorXref.Columns.IndexOf(dgvVendorXref.Columns("QB Vendor"))
    End If
    CType(dgvVendorXref.Columns(qbVendorIdx), DataGridViewComboBoxColumn).DisplayMember = "Name"
    CType(dgvVendorXref.Columns(qbVendorIdx), DataGridViewComboBoxColumn).ValueMember = "ListID"
    CType(dgvVendorXref.Columns(qbVendorIdx), DataGridViewComboBoxColumn).DataSource = qbVendorList
    ' Saving the flag keeps a caller that is already initializing from having it cleared early.
    Dim saveInit As Boolean = initializing
    initializing = True
    dgvVendorXref.Rows.Clear()
    If meadowVendorList IsNot Nothing AndAlso meadowVendorList.Count > 0 Then
      For Each meadowVendor As MeadowXref In meadowVendorList
        Dim newRowIdx As Integer = dgvVendorXref.Rows.Add()
        dgvVendorXref.Rows(newRowIdx).Cells(meadowVendorIdx).Value = meadowVendor.MeadowValue
        If String.IsNullOrEmpty(meadowVendor.QBListID) Then
          dgvVendorXref.Rows(newRowIdx).Cells(qbVendorIdx).Value = blankVendor.ListID
        Else
          ' The vendor is chosen only on exactly one ListID match; zero or several matches fall
          ' back to the blank vendor.
          Dim qVendor = qbVendorList.Where(Function(v) v.ListID = meadowVendor.QBListID)
          If qVendor.Count = 1 Then
            dgvVendorXref.Rows(newRowIdx).Cells(qbVendorIdx).Value = qVendor.Single.ListID
          Else
            dgvVendorXref.Rows(newRowIdx).Cells(qbVendorIdx).Value = blankVendor.ListID
          End If
        End If
      Next
    Else
      If dgvVendorXref.Rows.Count > 0 Then dgvVendorXref.Rows(0).Cells(qbVendorIdx).Value = blankVendor.ListID
    End If
    initializing = saveInit
    ' Clearing the selection leaves no row highlighted after the refill.
    dgvVendorXref.ClearSelection()
  End Sub

  Private Sub AdjustControlPositions()
  End Sub

End Class
