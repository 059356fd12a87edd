' Edits a cross-reference table that maps each Meadow value to three QB list IDs: an item, an
' inventory asset account and a cost-of-goods-sold account. LoadSettings must run first. It builds
' the grid columns, binds their drop-downs to lists held by the shared settings object and then
' loads the entity's saved mappings. The Refresh button adds one row for each new product category
' returned by the API. Update checks every row, then replaces the entity's ProductXref list with a
' sorted copy of the grid and closes the form.
Imports QBSDKHelperV2

Public Class ProductItemMap

    Private parentAppSettings As AppSettingsTree
    ''' <summary>
    ''' Reset to an empty list every time the grid is set up.
    ''' </summary>
    Private meadowProductXRefList As List(Of AppClassHelper.ProductXref)
    ''' <summary>
    ''' Column positions, looked up by name once the columns exist; all row and cell access in the
    ''' form goes through these.
    ''' </summary>
    Private qbItemIdx, meadowProductIdx, qbInventoryAssetIdx, qbCostOfGoodsSoldIdx As Integer

    ''' <summary>
    ''' While True, RowEnter skips writing default values, so rows added by code keep the values
    ''' assigned to them.
    ''' </summary>
    Private initializing As Boolean

    ''' <summary>
    ''' Order matters: SetupProductMapXrefGrid assigns the column indexes that LoadCurrentItems uses
    ''' to place the saved values.
    ''' </summary>
    Friend Sub LoadSettings(appSettings As AppSettingsTree)
        lblStatus.Text = ""
        parentAppSettings = appSettings
        SetupProductMapXrefGrid()
        LoadCurrentItems()
    End Sub

    ''' <summary>
    ''' Nothing is written back unless ValidateGrid passes; on failure the form stays open with the
    ''' bad cell in edit mode.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Dim newMappings As List(Of AppClassHelper.ProductXref)
        If ValidateGrid() Then
            newMappings = New List(Of AppClassHelper.ProductXref)
            For Each row As DataGridViewRow In dgvProductMap.Rows
                If Not row.IsNewRow Then
                    Dim addmap As New AppClassHelper.ProductXref
                    addmap.MeadowValue = row.Cells(meadowProductIdx).Value.ToString.Trim
                    ' The combo columns use ListID as ValueMember, so these are list IDs, not
                    ' display names; the placeholder's ID is the empty string.
                    addmap.QBItemListID = row.Cells(qbItemIdx).Value.ToString
                    addmap.QBInventoryAssetListID = row.Cells(qbInventoryAssetIdx).Value.ToString
                    addmap.QBCostOfGoodsSoldListID = row.Cells(qbCostOfGoodsSoldIdx).Value.ToString
                    newMappings.Add(addmap)
                End If
            Next row
            ' Sorting is skipped for zero or one mapping. Otherwise the upper-cased values give a
            ' case-insensitive order, e.g. "beta" and "Alpha" compare as BETA and ALPHA, so Alpha
            ' comes first.
            If newMappings.Count > 1 Then
                newMappings.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))     'sort (ascending) by MeadowValue
            End If
            ' The whole list is replaced, so rows deleted in the grid also disappear from the
            ' entity.
            parentAppSettings.currentEntity.ProductXref = newMappings

            Me.Close()
        End If
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub SetupProductMapXrefGrid()

        Try
            'this will be used as a fake, top of the list entry for Items that are not mapped
            Dim NotSelectedProduct As New QBSDKHelper.ItemNonInventory
            NotSelectedProduct.ListID = ""
            NotSelectedProduct.FullName = "<Not Selected>"

            Dim NotSelectedAccount As New QBSDKHelper.Account
            NotSelectedAccount.ListID = ""
            NotSelectedAccount.FullName = "<Not Selected>"

            'Duplicate check
            ' These lists belong to the shared settings object and keep this form's changes after it
            ' closes. The placeholder is only inserted when the list does not already start with it,
            ' so each opening does not add another.
            If parentAppSettings.qbNonInventoryItemList.Count = 0 OrElse parentAppSettings.qbNonInventoryItemList(0).FullName <> NotSelectedProduct.FullName Then
                ' Sorting comes before the insert so the placeholder stays at index 0 whatever its
                ' text sorts as, and the next check finds it there.
                parentAppSettings.qbNonInventoryItemList.Sort(Function(x, y) x.FullName.CompareTo(y.FullName))      'Sort (ascending) by FullName
                parentAppSettings.qbNonInventoryItemList.Insert(0, NotSelectedProduct)           'make not selected the first one in the list
            End If
            'Duplicate check
            If parentAppSettings.qbInvAssetAccountList.Count = 0 OrElse parentAppSettings.qbInvAssetAccountList(0).FullName <> NotSelectedAccount.FullName Then
                parentAppSettings.qbInvAssetAccountList.Sort(Function(x, y) x.FullName.CompareTo(y.FullName))      'Sort (ascending) by FullName
                parentAppSettings.qbInvAssetAccountList.Insert(0, NotSelectedAccount)           'make not selected the first one in the list
            End If
            'Duplicate check
            If parentAppSettings.qbCOGSAccountList.Count = 0 OrElse parentAppSettings.qbCOGSAccountList(0).FullName <> NotSelectedAccount.FullName Then
                parentAppSettings.qbCOGSAccountList.Sort(Function(x, y) x.FullName.CompareTo(y.FullName))       'Sort (ascending) by FullName
                parentAppSettings.qbCOGSAccountList.Insert(0, NotSelectedAccount)
            End If

            meadowProductXRefList = New List(Of AppClassHelper.ProductXref)
            ' New rows come only from saved mappings or from Refresh; the user can delete rows but
            ' not type new ones.
            dgvProductMap.AllowUserToAddRows = False
            dgvProductMap.AllowUserToDeleteRows = True
            'setup meadow Product Type grid
            Dim colidx As Integer = 0
            CommonMethod.InsertGridTextColumn(dgvProductMap, colidx, "Meadow Product Type", "MeadowProductType", True, True, 150, "Cell", "", True, "")
            colidx += 1
            CommonMethod.InsertGridComboBoxColumn(dgvProductMap, colidx, "QB Item", "QBItem", False, True, 30, "Fill", "", False)
            colidx += 1
            CommonMethod.InsertGridComboBoxColumn(dgvProductMap, colidx, "QB Inventory Asset", "QBInventoryAsset", False, True, 30, "Fill", "", False)
            colidx += 1
            CommonMethod.InsertGridComboBoxColumn(dgvProductMap, colidx, "QB Cost of Goods Sold", "QBCostofGoodsSold", False, True, 30, "Fill", "", False)
            colidx += 1

            ' These lookups use the same strings given to the insert helpers above, so the two
            ' must stay matched for Columns(name) to find each column.
            meadowProductIdx = dgvProductMap.Columns.IndexOf(dgvProductMap.Columns("Meadow Product Type"))
            qbItemIdx = dgvProductMap.Columns.IndexOf(dgvProductMap.Columns("QB Item"))
            qbInventoryAssetIdx = dgvProductMap.Columns.IndexOf(dgvProductMap.Columns("QB Inventory Asset"))
            qbCostOfGoodsSoldIdx = dgvProductMap.Columns.IndexOf(dgvProductMap.Columns("QB Cost of Goods Sold"))
            ' The cell value holds the ListID while the drop-down shows FullName; the two accounts
            ' columns below show AccountNumberName instead.
            CType(Me.dgvProductMap.Columns(qbItemIdx), DataGridViewComboBoxColumn).DisplayMember = "FullName"
            CType(Me.dgvProductMap.Columns(qbItemIdx), DataGridViewComboBoxColumn).ValueMember = "ListID"
            CType(Me.dgvProductMap.Columns(qbItemIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qbNonInventoryItemList

            CType(Me.dgvProductMap.Columns(qbInventoryAssetIdx), DataGridViewComboBoxColumn).DisplayMember = "AccountNumberName"
            CType(Me.dgvProductMap.Columns(qbInventoryAssetIdx), DataGridViewComboBoxColumn).ValueMember = "ListID"
            CType(Me.dgvProductMap.Columns(qbInventoryAssetIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qbInvAssetAccountList

            CType(Me.dgvProductMap.Columns(qbCostOfGoodsSoldIdx), DataGridViewComboBoxColumn).DisplayMember = "AccountNumberName"
            CType(Me.dgvProductMap.Columns(qbCostOfGoodsSoldIdx), DataGridViewComboBoxColumn).ValueMember = "ListID"
            CType(Me.dgvProductMap.Columns(qbCostOfGoodsSoldIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qbCOGSAccountList


            'load grid Up with previously defined list
            initializing = True
            If meadowProductXRefList IsNot Nothing AndAlso meadowProductXRefList.Count > 0 Then
                For Each ProductMap As AppClassHelper.ProductXref In meadowProductXRefList
                    'add new row
                    Dim gridrow As Integer = dgvProductMap.Rows.Add
                    dgvProductMap.Rows(gridrow).Cells(meadowProductIdx).Value = ProductMap.MeadowValue
                    If String.IsNullOrEmpty(ProductMap.QBItemListID) Then
                        dgvProductMap.Rows(gridrow).Cells(qbItemIdx).Value = NotSelectedProduct.ListID
                    Else
                        ' A stored ID is kept only when exactly one list entry carries it; an
                        ' empty or unmatched ID becomes the placeholder's empty ID.
                        Dim sourceList = From pr In parentAppSettings.qbNonInventoryItemList Where pr.ListID = ProductMap.QBItemListID
                        If sourceList.Count = 1 Then
                            dgvProductMap.Rows(gridrow).Cells(qbItemIdx).Value = sourceList.Single.ListID
                        Else
                            'an error - keep going
                            dgvProductMap.Rows(gridrow).Cells(qbItemIdx).Value = NotSelectedProduct.ListID
                        End If
                    End If
                    If String.IsNullOrEmpty(ProductMap.QBInventoryAssetListID) Then
                        dgvProductMap.Rows(gridrow).Cells(qbInventoryAssetIdx).Value = NotSelectedAccount.ListID
                    Else
                        Dim sourceList = From pr In parentAppSettings.qbInvAssetAccountList Where pr.ListID = ProductMap.QBInventoryAssetListID
                        If sourceList.Count = 1 Then
                            dgvProductMap.Rows(gridrow).Cells(qbInventoryAssetIdx).Value = sourceList.Single.ListID
                        Else
                            'an error - keep going
                            dgvProductMap.Rows(gridrow).Cells(qbInventoryAssetIdx).Value = NotSelectedAccount.ListID
                        End If
                    End If
                    If String.IsNullOrEmpty(ProductMap.QBCostOfGoodsSoldListID) Then
                        dgvProductMap.Rows(gridrow).Cells(qbCostOfGoodsSoldIdx).Value = NotSelectedAccount.ListID
                    Else
                        Dim sourceList = From pr In parentAppSettings.qbCOGSAccountList Where pr.ListID = ProductMap.QBCostOfGoodsSoldListID
                        If sourceList.Count = 1 Then
                            dgvProductMap.Rows(gridrow).Cells(qbCostOfGoodsSoldIdx).Value = sourceList.Single.ListID
                        Else
                            'an error - keep going
                            dgvProductMap.Rows(gridrow).Cells(qbCostOfGoodsSoldIdx).Value = NotSelectedAccount.ListID
                        End If
                    End If
                Next
            Else
                'add first row blank
                If dgvProductMap.Rows.Count > 0 Then
                    dgvProductMap.Rows(0).Cells(qbItemIdx).Value = NotSelectedProduct.ListID
                    dgvProductMap.Rows(0).Cells(qbInventoryAssetIdx).Value = NotSelectedAccount.ListID
                    dgvProductMap.Rows(0).Cells(qbCostOfGoodsSoldIdx).Value = NotSelectedAccount.ListID
                End If
            End If
            initializing = False

            ' Attached once the columns exist, so the combo editors get custom drawing only after
            ' setup.
            AddHandler dgvProductMap.EditingControlShowing, AddressOf dgvProductMap_EditingControlShowing
            dgvProductMap.ClearSelection()      'make sure the dgv clears the selection

        Catch ex As Exception
            MessageBox.Show("Error setting up Meadow Product Type grid:" & ControlChars.Lf & ControlChars.Lf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs each time a cell editor appears; for the combo columns it switches on owner drawing so
    ''' Cb_DrawItem can add the tooltip hints.
    ''' </summary>
    Private Sub dgvProductMap_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is ComboBox Then
            Dim combo As ComboBox = TryCast(e.Control, ComboBox)
            If combo IsNot Nothing Then e.CellStyle.Font = New Font(DefaultFont, FontStyle.Regular)
            ' OwnerDrawFixed is what makes the combo raise DrawItem for each entry.
            combo.DrawMode = DrawMode.OwnerDrawFixed
            ' The grid reuses its editing combo, so the handlers are removed before they are added.
            RemoveHandler combo.DrawItem, AddressOf Cb_DrawItem
            RemoveHandler combo.DropDownClosed, AddressOf Cb_DropDownClosed
            AddHandler combo.DrawItem, AddressOf Cb_DrawItem
            AddHandler combo.DropDownClosed, AddressOf Cb_DropDownClosed
        End If
    End Sub

    ''' <summary>
    ''' Draws each entry's display text itself. While the list is open, it also shows a two-second
    ''' tooltip for the highlighted entry.
    ''' </summary>
    Private Sub Cb_DrawItem(sender As Object, e As DrawItemEventArgs)
        ' Index -1 means there is no list entry to draw, so nothing is painted.
        If e.Index >= 0 Then
            Dim cb As ComboBox = TryCast(sender, ComboBox)
            Dim itm As Object = cb.Items(e.Index)
            Dim itemText As String = cb.GetItemText(itm)
            Dim hint As String = ""

            ' The hint is picked by the runtime type name and read through late binding on Object;
            ' any type not named here gets the fallback text.
            If itm.GetType.UnderlyingSystemType.Name = "ItemPayment" Then
                hint = itm.Name
            ElseIf itm.GetType.UnderlyingSystemType.Name = "Account" Then
                hint = itm.FullName
            ElseIf itm.GetType.UnderlyingSystemType.Name = "ItemOtherCharge" Then
                hint = itm.FullName
            ElseIf itm.GetType.UnderlyingSystemType.Name = "ItemNonInventory" Then
                hint = itm.FullName
            Else
                hint = "List Type not defined"
            End If

            e.DrawBackground()
            Using br = New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(itemText, e.Font, br, e.Bounds)
            End Using

            ' Requiring the focus state and an open list makes the tooltip follow the entry under
            ' the highlight rather than appear for every repaint.
            If ((e.State And DrawItemState.Focus) = DrawItemState.Focus) AndAlso cb.DroppedDown Then
                ToolTip1.Show(hint, cb, 2000)
            End If

            e.DrawFocusRectangle()
        End If
    End Sub

    ''' <summary>
    ''' Hides any hint left over from Cb_DrawItem once the list closes.
    ''' </summary>
    Private Sub Cb_DropDownClosed(sender As Object, e As EventArgs)
        Dim cb = TryCast(sender, ComboBox)
        ToolTip1.Hide(cb)
    End Sub

    ''' <summary>
    ''' Copies the entity's saved mappings into new rows as raw list IDs; an ID missing from its
    ''' drop-down list raises DataError, which blanks it.
    ''' </summary>
    Private Sub LoadCurrentItems()
        If parentAppSettings.currentEntity.ProductXref IsNot Nothing AndAlso parentAppSettings.currentEntity.ProductXref.Count > 0 Then
            initializing = True
            For Each currUofMPair As AppClassHelper.ProductXref In parentAppSettings.currentEntity.ProductXref
                'add new row
                Dim newRow As Integer = dgvProductMap.Rows.Add
                dgvProductMap.Item(meadowProductIdx, newRow).Value = currUofMPair.MeadowValue
                dgvProductMap.Item(qbItemIdx, newRow).Value = currUofMPair.QBItemListID
                dgvProductMap.Item(qbInventoryAssetIdx, newRow).Value = currUofMPair.QBInventoryAssetListID
                dgvProductMap.Item(qbCostOfGoodsSoldIdx, newRow).Value = currUofMPair.QBCostOfGoodsSoldListID
            Next
            initializing = False
        End If
    End Sub

    ''' <summary>
    ''' Gives a new row empty IDs, so its drop-downs start on the placeholder entry.
    ''' </summary>
    Private Sub dgvProductMap_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvProductMap.RowEnter
        If Not initializing Then
            If dgvProductMap.Rows(e.RowIndex).IsNewRow Then
                'Set default values
                dgvProductMap.Rows(e.RowIndex).Cells(qbItemIdx).Value = ""
                dgvProductMap.Rows(e.RowIndex).Cells(qbInventoryAssetIdx).Value = ""
                dgvProductMap.Rows(e.RowIndex).Cells(qbCostOfGoodsSoldIdx).Value = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks rows in order and stops at the first one that fails. A failing row may show two
    ''' messages, one for a missing selection and one for a duplicate, with the duplicate's cell
    ''' taking focus last.
    ''' </summary>
    Private Function ValidateGrid() As Boolean
        ValidateGrid = True
        For lupe As Integer = 0 To dgvProductMap.Rows.Count - 1
            Dim dgRow As DataGridViewRow = dgvProductMap.Rows(lupe)
            If Not dgRow.IsNewRow Then
                Dim meadowValue As String = dgRow.Cells(meadowProductIdx).FormattedValue.ToString.Trim.ToUpper
                'validate quickbooks product values are selected
                If dgvProductMap.Rows(lupe).Cells(qbItemIdx).FormattedValue = "<Not Selected>" Or dgvProductMap.Rows(lupe).Cells(qbInventoryAssetIdx).FormattedValue = "<Not Selected>" Or dgvProductMap.Rows(lupe).Cells(qbCostOfGoodsSoldIdx).FormattedValue = "<Not Selected>" Then
                    MessageBox.Show("QuickBooks Item, Inventory Asset, and Cost of Goods Sold accounts must be selected")
                    ValidateGrid = False
                    If dgvProductMap.Rows(lupe).Cells(qbItemIdx).FormattedValue = "<Not Selected>" Then
                        dgvProductMap.CurrentCell = dgvProductMap.Rows(lupe).Cells(qbItemIdx)
                        dgvProductMap.BeginEdit(True)
                    ElseIf dgvProductMap.Rows(lupe).Cells(qbInventoryAssetIdx).FormattedValue = "<Not Selected>" Then
                        dgvProductMap.CurrentCell = dgvProductMap.Rows(lupe).Cells(qbInventoryAssetIdx)
                        dgvProductMap.BeginEdit(True)
                    Else
                        dgvProductMap.CurrentCell = dgvProductMap.Rows(lupe).Cells(qbCostOfGoodsSoldIdx)
                        dgvProductMap.BeginEdit(True)
                    End If
                End If
                Dim innerlupe As Integer = 0
                For Each gridRow As DataGridViewRow In dgvProductMap.Rows
                    ' innerlupe tracks the position of gridRow so the row is not compared with
                    ' itself.
                    If Not gridRow.IsNewRow And Not lupe = innerlupe Then
                        ' Comparison is trimmed and upper-cased, so " Seeds" and "SEEDS" count as
                        ' duplicates.
                        If gridRow.Cells(meadowProductIdx).FormattedValue.ToString.Trim.ToUpper = meadowValue Then
                            MessageBox.Show("The Meadow Product '" & gridRow.Cells(meadowProductIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                            ValidateGrid = False
                            dgvProductMap.CurrentCell = dgvProductMap.Rows(lupe).Cells(meadowProductIdx)
                            dgvProductMap.BeginEdit(True)
                            Exit For
                        End If
                    End If
                    innerlupe += 1
                Next
            End If
            If Not ValidateGrid Then
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Shrinks the form one row height per removal while rows remain. With the RowsAdded rule, the
    ''' first row never changes the height. Example: adding two rows grows the form by 22, and
    ''' removing both shrinks it by 22.
    ''' </summary>
    Private Sub dgvProductMap_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgvProductMap.RowsRemoved
        If dgvProductMap.Rows.Count < 1 Then
        Else
            Me.Height = Me.Height - 22
        End If
    End Sub

    ''' <summary>
    ''' Only rows beyond the first grow the form, 22 pixels per RowsAdded event.
    ''' </summary>
    Private Sub dgvProductMap_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvProductMap.RowsAdded
        If dgvProductMap.Rows.Count > 1 Then
            Me.Height = Me.Height + 22
        End If
    End Sub

    Private Sub dgvProductMap_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvProductMap.DataError
        ' Fires for cell values the grid cannot show, such as a saved ID missing from its
        ' drop-down list; the empty string matches the placeholder's ListID, so the cell shows the
        ' placeholder.
        dgvProductMap.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
    End Sub

    ''' <summary>
    ''' Pulls the distinct primary category names from the product API and adds a blank-mapped row
    ''' for each one not already in the grid. Existing rows and their selections are left alone.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        WaitCursor()

        Dim meadowProductList As New List(Of String)
        lblStatus.Text = "Refreshing Products List"
        lblStatus.Refresh()

        Try
            'get the current Meadow products - refresh list
            Dim productList As List(Of MeadowAPIHelper.MeadowAPI.Products.Product)
            ' An API failure is reported with its inner message and stack trace. The refresh then
            ' continues with an empty list, so the grid is not changed.
            Try
                productList = AppMethodHelper.MeadowAPI.GetProducts
            Catch ex As Exception
                Dim msg As String = ""
                If ex.InnerException IsNot Nothing Then
                    msg = ex.Message & ControlChars.Lf & ControlChars.Lf & ex.InnerException.Message & ControlChars.Lf & ControlChars.Lf & ex.StackTrace
                Else
                    msg = "Exception Error: " & ex.Message & ControlChars.Lf & ControlChars.Lf & ex.StackTrace
                End If
                MessageBox.Show(msg, "Exception Error", MessageBoxButtons.OK)
                productList = New List(Of MeadowAPIHelper.MeadowAPI.Products.Product)
            End Try

            Dim cat As String = ""
            For Each prod As MeadowAPIHelper.MeadowAPI.Products.Product In productList
                cat = prod.primaryCategory.name.Trim
                ' Find returns Nothing when no entry matches, so each trimmed name is added once;
                ' this check is case-sensitive.
                If meadowProductList.Find(Function(x) x = cat) Is Nothing Then
                    meadowProductList.Add(cat)
                End If
            Next
            meadowProductList.Sort(Function(x, y) x.ToUpper.CompareTo(y.ToUpper))           'Sort (ascending), ignoring case

        Catch ex As Exception
            MessageBox.Show("Exception Error: " & ex.Message, "Exception Error", MessageBoxButtons.OK)
            meadowProductList = New List(Of String)
        Finally
            NormalCursor()
        End Try

        'pull out any blank records (sort put them at the top)
        For s As Integer = (meadowProductList.Count - 1) To 0 Step -1
            If String.IsNullOrEmpty(meadowProductList(s)) Then meadowProductList.RemoveAt(s)
        Next

        If meadowProductList.Count > 0 Then
            'add the products to the grid here
            Dim found As Boolean = False
            For Each item As String In meadowProductList
                found = False
                For Each currentRow As DataGridViewRow In dgvProductMap.Rows
                    If Not currentRow.IsNewRow Then
                        ' This match ignores case and spaces. If the API returns both "Seeds" and
                        ' "seeds", only the first, in sort order, gets a row; the second then
                        ' matches it.
                        If currentRow.Cells(meadowProductIdx).Value.ToString.ToUpper.Trim = item.ToUpper.Trim Then        'item exists in the list
                            found = True
                        End If
                    End If
                Next currentRow

                If Not found Then       'Create a new row
                    ' Keeps RowEnter from overwriting the values set on this row.
                    initializing = True
                    Dim gridrow As Integer = dgvProductMap.Rows.Add
                    dgvProductMap.Rows(gridrow).Cells(meadowProductIdx).Value = item
                    dgvProductMap.Rows(gridrow).Cells(qbItemIdx).Value = ""
                    dgvProductMap.Rows(gridrow).Cells(qbInventoryAssetIdx).Value = ""
                    dgvProductMap.Rows(gridrow).Cells(qbCostOfGoodsSoldIdx).Value = ""
                    initializing = False
                End If
            Next
        End If
        lblStatus.Text = ""
        lblStatus.Refresh()
    End Sub
#Region "Wait Cursor"
    ''' <summary>
    ''' DoEvents lets the form repaint, so the wait cursor shows before the API call blocks the UI
    ''' thread.
    ''' </summary>
    Private Sub WaitCursor()
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Reverses WaitCursor; DoEvents makes the normal cursor show at once.
    ''' </summary>
    Private Sub NormalCursor()
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Application.DoEvents()
    End Sub
#End Region
End Class
