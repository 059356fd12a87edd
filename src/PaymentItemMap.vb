' Builds and saves a cross-reference from the payment names found in Meadow orders to two QB list
' entries per name: a payment item and a credit-memo offset item. LoadSettings must be called
' first. It stores the settings tree, sets the date window, builds the grid columns and combo
' sources, and then loads the stored cross-reference rows. Refresh reads orders for the date
' window and appends only payment names the grid does not already hold. Update validates the grid,
' replaces the entity's whole list with the grid rows and closes the form. The initializing flag
' is raised while code adds rows.
Imports System.ComponentModel
Imports MeadowAPIHelper
Imports QBSDKHelperV2

Public Class PaymentItemMap
    ''' <summary>
    ''' Set only by LoadSettings. Every grid and save routine reads it, so it must be assigned
    ''' before any of them runs.
    ''' </summary>
    Private parentAppSettings As AppSettingsTree
    Private meadowOrderData As MeadowData
    ''' <summary>
    ''' Reset to a new empty list each time the grid is set up. Saving never reads it; saving builds
    ''' its own list from the grid.
    ''' </summary>
    Private meadowPaymentItemXRefList As List(Of AppClassHelper.PaymentXref)
    ''' <summary>
    ''' These three column positions are resolved once the columns are inserted. Every cell read and
    ''' write in the form goes through them.
    ''' </summary>
    Private meadowpaymentItemIdx As Integer
    Private qbPaymentItemIdx As Integer
    Private qbOffsetItemIdx As Integer
    ''' <summary>
    ''' True while code is filling rows, so that RowEnter does not overwrite cells that code is
    ''' setting.
    ''' </summary>
    Private initializing As Boolean

    ''' <summary>
    ''' The order of calls matters. The grid must be set up first, because LoadCurrentItems writes
    ''' into columns and indexes that setup creates.
    ''' </summary>
    Friend Sub LoadSettings(appSettings As AppSettingsTree)
        'get the application settings
        parentAppSettings = appSettings

        lblStatus.Text = ""
        'get the current number of days back to use as a base
        txtDaysForward.Text = 30

        ' The start date is today minus one day, minus a further (30 − 1) days, which gives today
        ' minus 30 days, cut to midnight.
        dtStartDate.Value = Date.Now.AddDays(-1).AddDays(-(CInt(txtDaysForward.Text) - 1)).Date

        ' Builds the columns and binds the combo lists before any stored rows are added.
        SetupPaymentItemMapXrefGrid()

        LoadCurrentItems()

    End Sub

    ''' <summary>
    ''' Adds a grid row for each new payment name. Existing rows and their selections are left as
    ''' they are, and nothing is removed.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click

        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        'get the list of Payment Types in MeadowOrders
        '   refersh the grid with that list as the first column. (assume all new)
        '   refresh the grid with the stored data
        '       remove items that are not in the list from Meadow
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        WaitCursor()

        ' Holds the distinct trimmed payment names seen across all orders in the window.
        Dim meadowPaymentList As New List(Of String)

        Dim searchText As String
        Dim rowIdx As Integer
        Dim continueOnError As Boolean

        lblStatus.Text = "Refreshing Payment Methods List"
        lblStatus.Refresh()

        'get the items from Meadow
        Try
            ' The end date is the start plus the number of days, both cut to midnight. With a
            ' start of today - 30 and 30 days, the end is today. A blank box counts as 0 days.
            Dim allOrders As List(Of MeadowAPIHelper.MeadowAPI.Orders.Order) = AppMethodHelper.MeadowAPI.GetOrders(dtStartDate.Value.Date, dtStartDate.Value.AddDays(Val(txtDaysForward.Text)).Date, 0, AppMethodHelper.adjustLocalTime)

            searchText = ""
            ' The orders are walked in the order the API returns them. Duplicates are filtered
            ' below.
            For Each order As MeadowAPIHelper.MeadowAPI.Orders.Order In allOrders
                'add a dummy payment to process empty payments
                If order.payments.Count = 0 Then
                    ' The placeholder carries the order's grand total, so an order with no
                    ' payments still produces a "Missing Payment" name that can be mapped. It is
                    ' added to the order object in the returned list.
                    Dim newPayment As New MeadowAPIHelper.MeadowAPI.Orders.Payment
                    newPayment.name = "Missing Payment"
                    newPayment.amount = order.customerGrandTotal
                    newPayment.finalAmount = order.customerGrandTotal
                    newPayment.fee = 0
                    newPayment.feePercent = 0D
                    newPayment.feeAmount = 0
                    order.payments.Add(newPayment)
                End If
                For Each payment As MeadowAPIHelper.MeadowAPI.Orders.Payment In order.payments
                    'set the search text to the normalized value for the item
                    If String.IsNullOrEmpty(payment.name) Then
                        searchText = ""
                    Else
                        searchText = payment.name.Trim
                    End If
                    ' Find returns Nothing when no entry matches. The match is exact and
                    ' case-sensitive, so "Cash" and "cash" are both kept here. The grid check
                    ' further down then drops the second one.
                    Dim findItem As String = meadowPaymentList.Find(Function(x) x = searchText)
                    If findItem Is Nothing Then
                        meadowPaymentList.Add(searchText)
                    End If
                Next
            Next

            ' Sorts so that new rows appear in alphabetical order at the bottom of the grid.
            meadowPaymentList.Sort(Function(x, y) x.CompareTo(y))
        Catch ex As Exception
            ' The inner exception's message is shown when there is one, because the outer message
            ' alone is often generic.
            Dim exceptionMessage As String = ""
            If ex.InnerException IsNot Nothing Then
                exceptionMessage = ex.Message & vbLf & vbLf & ex.InnerException.Message & vbLf & vbLf & ex.StackTrace
            Else
                exceptionMessage = "Exception Error: " & ex.Message & vbLf & vbLf & ex.StackTrace
            End If

            MessageBox.Show(exceptionMessage, "Exception Error", MessageBoxButtons.OK)
            ' An empty list means the grid is left unchanged after a failed fetch.
            meadowPaymentList = New List(Of String)
        Finally
            ' Restores the cursor on both the success and the failure path.
            NormalCursor()
        End Try

        If meadowPaymentList.Count > 0 Then
            continueOnError = False
            ' For each name, the grid is scanned for the same text, trimmed and upper-cased. The
            ' flag marks a match, and the row is added only when no match is found.
            For Each item As String In meadowPaymentList

                continueOnError = False

                For Each row As DataGridViewRow In dgvPaymentItemMap.Rows
                    If row.IsNewRow = False Then
                        If row.Cells(meadowpaymentItemIdx).Value.ToString.ToUpper.Trim = item.ToUpper.Trim Then
                            continueOnError = True
                        End If
                    End If
                Next
                'add to the grid
                If continueOnError = False Then
                    ' New rows get "" in both combo cells. That matches the ListID of the "<Not
                    ' Selected>" entry, so they display as unselected.
                    initializing = True
                    rowIdx = dgvPaymentItemMap.Rows.Add
                    dgvPaymentItemMap.Rows(rowIdx).Cells(meadowpaymentItemIdx).Value = item
                    dgvPaymentItemMap.Rows(rowIdx).Cells(qbPaymentItemIdx).Value = ""
                    dgvPaymentItemMap.Rows(rowIdx).Cells(qbOffsetItemIdx).Value = ""
                    initializing = False
                End If
            Next

        End If


        lblStatus.Text = ""
        lblStatus.Refresh()

    End Sub

    ''' <summary>
    ''' Nothing is saved unless every row passes validation. The saved list then replaces the
    ''' entity's list outright, so rows deleted in the grid disappear from the settings.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click

        If ValidateGrid() Then
            Dim newPaymentItemXRefList As New List(Of AppClassHelper.PaymentXref)

            For Each row As DataGridViewRow In dgvPaymentItemMap.Rows
                If row.IsNewRow = False Then
                    Dim newRow As New AppClassHelper.PaymentXref
                    ' The Meadow name is trimmed. The combo cells hold ListID values because
                    ' ValueMember is ListID.
                    newRow.MeadowValue = row.Cells(meadowpaymentItemIdx).Value.ToString.Trim
                    newRow.QBCMPaymentItemListID = row.Cells(qbPaymentItemIdx).Value.ToString
                    newRow.QBCMPaymentOffsetListID = row.Cells(qbOffsetItemIdx).Value.ToString
                    newPaymentItemXRefList.Add(newRow)
                End If
            Next

            ' Sorts by the upper-cased name, so the stored list is in case-insensitive order.
            If newPaymentItemXRefList.Count > 1 Then newPaymentItemXRefList.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))
            parentAppSettings.currentEntity.PaymentItemXref = newPaymentItemXRefList

            ' Closing only after a successful save keeps the form open for corrections when
            ' validation fails.
            Close()
        End If

    End Sub

    ''' <summary>
    ''' Closes without writing anything back to the settings.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Close()
    End Sub

    Private Sub PaymentItemMap_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' DoEvents lets the cursor change paint before the blocking order fetch starts.
    ''' </summary>
    Private Sub WaitCursor()
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Called from the Finally block in Refresh, so the cursor returns to normal even after an
    ''' exception.
    ''' </summary>
    Private Sub NormalCursor()
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' The placeholder check looks at index 0 by name, so calling this again on the same settings
    ''' tree does not insert a second "&lt;Not Selected&gt;". For example, [B, A] becomes [A, B] and
    ''' then [&lt;Not Selected&gt;, A, B]. A later call sees the placeholder first and skips both
    ''' steps.
    ''' </summary>
    Private Sub SetupPaymentItemMapXrefGrid()

        'Define a place holder that will be used when the item is not yet defined in the xRef.  self correcting grid.
        Dim noPaymentItem As New QBSDKHelper.ItemPayment
        noPaymentItem.ListID = ""
        noPaymentItem.Name = "<Not Selected>"
        Dim noOffsetItem As New QBSDKHelper.ItemOtherCharge
        noOffsetItem.ListID = ""
        noOffsetItem.Name = "<Not Selected>"

        ' Sorting happens before the insert, so the placeholder always stays at the top of the
        ' drop-down.
        If parentAppSettings.qbPaymentItemList.Count = 0 OrElse
                parentAppSettings.qbPaymentItemList(0).Name <> noPaymentItem.Name Then
            parentAppSettings.qbPaymentItemList.Sort(Function(x, y) x.Name.CompareTo(y.Name))
            parentAppSettings.qbPaymentItemList.Insert(0, noPaymentItem)
        End If

        If parentAppSettings.qbPaymentOffsetItemList.Count = 0 OrElse
            parentAppSettings.qbPaymentOffsetItemList(0).Name <> noOffsetItem.Name Then
            parentAppSettings.qbPaymentOffsetItemList.Sort(Function(x, y) x.Name.CompareTo(y.Name))
            parentAppSettings.qbPaymentOffsetItemList.Insert(0, noOffsetItem)
        End If

        ''''''''''''''''''''
        '  Setup the Payment Item Xref grid
        ''''''''''''''''''''
        meadowPaymentItemXRefList = New List(Of AppClassHelper.PaymentXref)

        ' Rows come only from Refresh or the stored list. Users can delete rows but cannot type in
        ' new ones.
        dgvPaymentItemMap.AllowUserToAddRows = False
        dgvPaymentItemMap.AllowUserToDeleteRows = True

        'insert the columns
        CommonMethod.InsertGridTextColumn(dgvPaymentItemMap, 0, "Meadow Payment Type", "MeadowPayment", True, True, 200, "Cell", "", True, "")
        ' Both combo columns use the same settings, so they behave alike.
        CommonMethod.InsertGridComboBoxColumn(dgvPaymentItemMap, 1, "QB Payment Item", "QBPaymentItem", False, True, 30, "Fill", "", False)
        CommonMethod.InsertGridComboBoxColumn(dgvPaymentItemMap, 2, "QB CM Offset Item", "QBCMOffsetItem", False, True, 30, "Fill", "", False)

        'get the column indexes
        meadowpaymentItemIdx = dgvPaymentItemMap.Columns.IndexOf(dgvPaymentItemMap.Columns("Meadow Payment Type"))
        qbPaymentItemIdx = dgvPaymentItemMap.Columns.IndexOf(dgvPaymentItemMap.Columns("QB Payment Item"))
        qbOffsetItemIdx = dgvPaymentItemMap.Columns.IndexOf(dgvPaymentItemMap.Columns("QB CM Offset Item"))

        '' Load the Combo columns
        DirectCast(dgvPaymentItemMap.Columns(qbPaymentItemIdx), DataGridViewComboBoxColumn).DisplayMember = "Name"
        DirectCast(dgvPaymentItemMap.Columns(qbPaymentItemIdx), DataGridViewComboBoxColumn).ValueMember = "ListID"
        DirectCast(dgvPaymentItemMap.Columns(qbPaymentItemIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qbPaymentItemList

        DirectCast(dgvPaymentItemMap.Columns(qbOffsetItemIdx), DataGridViewComboBoxColumn).DisplayMember = "Name"
        DirectCast(dgvPaymentItemMap.Columns(qbOffsetItemIdx), DataGridViewComboBoxColumn).ValueMember = "ListID"
        DirectCast(dgvPaymentItemMap.Columns(qbOffsetItemIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qbPaymentOffsetItemList

        'set the initialize flag to stop events from getting messed up
        initializing = True
        If meadowPaymentItemXRefList IsNot Nothing AndAlso meadowPaymentItemXRefList.Count > 0 Then
            For Each xRefData As AppClassHelper.PaymentXref In meadowPaymentItemXRefList
                ' For each entry, a stored ListID is kept only if exactly one item in the bound
                ' list has that ID. Zero or several matches fall back to the placeholder.
                Dim rowIdx As Integer = dgvPaymentItemMap.Rows.Add
                dgvPaymentItemMap.Rows(rowIdx).Cells(meadowpaymentItemIdx).Value = xRefData.MeadowValue

                'Fill and check for qbPaymentItem entry; set default if not found
                If String.IsNullOrEmpty(xRefData.QBCMPaymentItemListID) Then
                    '
                    'no cross reference entry, set the display to <Not Selected>
                    '
                    dgvPaymentItemMap.Rows(rowIdx).Cells(qbPaymentItemIdx).Value = noPaymentItem.ListID
                Else
                    'we have a QB Payment Type entry; make sure it is still valid
                    Dim qbPaymentItem As IEnumerable(Of QBSDKHelper.ItemPayment) = From item In parentAppSettings.qbPaymentItemList
                                                                 Where item.ListID = xRefData.QBCMPaymentItemListID
                    If qbPaymentItem.Count = 1 Then
                        'existing cross reference is valid
                        dgvPaymentItemMap.Rows(rowIdx).Cells(qbPaymentItemIdx).Value = qbPaymentItem.Single.ListID
                    Else
                        'no cross reference entry exists, set the display to <Not Selected>
                        dgvPaymentItemMap.Rows(rowIdx).Cells(qbPaymentItemIdx).Value = noPaymentItem.ListID
                    End If
                End If

                'Fill and check for qbCMOffset entry; set default if not found
                If String.IsNullOrEmpty(xRefData.QBCMPaymentOffsetListID) Then
                    '
                    'no cross reference entry, set the display to <Not Selected>
                    '
                    dgvPaymentItemMap.Rows(rowIdx).Cells(qbOffsetItemIdx).Value = noOffsetItem.ListID
                Else
                    'we have a QB Offset Item entry; make sure it is still valid
                    Dim qbOffsetItem As IEnumerable(Of QBSDKHelper.ItemOtherCharge) = From item In parentAppSettings.qbPaymentOffsetItemList
                                                                 Where item.ListID = xRefData.QBCMPaymentOffsetListID
                    If qbOffsetItem.Count = 1 Then
                        'existing cross reference is valid
                        dgvPaymentItemMap.Rows(rowIdx).Cells(qbOffsetItemIdx).Value = qbOffsetItem.Single.ListID

                    Else
                        'no cross reference entry exists, set the display to <Not Selected>
                        dgvPaymentItemMap.Rows(rowIdx).Cells(qbOffsetItemIdx).Value = noOffsetItem.ListID
                    End If
                End If


            Next

        Else
            ' No current list (First time) enter the dummy values
            If dgvPaymentItemMap.Rows.Count > 0 Then
                dgvPaymentItemMap.Rows(0).Cells(qbPaymentItemIdx).Value = noPaymentItem.ListID
                dgvPaymentItemMap.Rows(0).Cells(qbOffsetItemIdx).Value = noOffsetItem.ListID

            End If
        End If

        initializing = False

        ' The handler is attached here instead of with Handles, so it is active only once the
        ' combo columns exist.
        AddHandler dgvPaymentItemMap.EditingControlShowing, AddressOf dgvPaymentItemMap_EditingControlShowing

        dgvPaymentItemMap.ClearSelection()
    End Sub

    ''' <summary>
    ''' Switches the grid's combo editor to owner draw, so items can show a tooltip while the list
    ''' is open.
    ''' </summary>
    Private Sub dgvPaymentItemMap_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)

        If TypeOf e.Control Is ComboBox Then
            Dim cb As ComboBox = TryCast(e.Control, ComboBox)
            If cb IsNot Nothing Then
                ' Sets a regular-weight font for the cell being edited.
                e.CellStyle.Font = New Font(Control.DefaultFont, FontStyle.Regular)
            End If
            cb.DrawMode = DrawMode.OwnerDrawFixed
            ' The grid reuses its editing combo, so the handlers are removed before they are added.
            RemoveHandler cb.DrawItem, AddressOf Cb_DrawItem
            RemoveHandler cb.DropDownClosed, AddressOf Cb_DropDownClosed
            AddHandler cb.DrawItem, AddressOf Cb_DrawItem
            AddHandler cb.DropDownClosed, AddressOf Cb_DropDownClosed

        End If

    End Sub
    ''' <summary>
    ''' Runs for each visible item in the drop-down. The index is -1 when there is no item to draw,
    ''' so nothing is painted.
    ''' </summary>
    Private Sub Cb_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        If e.Index < 0 Then
            Return
        End If
        Dim cbo As ComboBox = TryCast(sender, ComboBox)
        Dim item As Object = cbo.Items(e.Index)
        Dim txt As String = cbo.GetItemText(item)
        Dim tip As String = ""

        ' The tip text is chosen by the item's runtime type name and read through late binding.
        ' ItemPayment uses Name, and Account and ItemOtherCharge use FullName.
        If item.GetType().UnderlyingSystemType.Name = "ItemPayment" Then
            tip = item.Name
        ElseIf item.GetType().UnderlyingSystemType.Name = "Account" Then
            tip = item.FullName
        ElseIf item.GetType().UnderlyingSystemType.Name = "ItemOtherCharge" Then
            tip = item.FullName
        Else
            tip = "List Type not defined"
        End If

        e.DrawBackground()
        Using br As Brush = New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(txt, e.Font, br, e.Bounds)
        End Using
        ' The tooltip appears only for the focused item while the list is dropped down, and it
        ' lasts 2000 milliseconds.
        If (e.State And DrawItemState.Focus) = DrawItemState.Focus AndAlso cbo.DroppedDown Then
            ToolTip1.Show(tip, cbo, 2000)
        End If
        e.DrawFocusRectangle()
    End Sub
    ''' <summary>
    ''' Hides any tooltip left over when the list closes.
    ''' </summary>
    Private Sub Cb_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
        Dim cbo As ComboBox = TryCast(sender, ComboBox)
        ToolTip1.Hide(cbo)
    End Sub
    ''' <summary>
    ''' Stored ListIDs are copied into the cells without checking them against the bound lists. An
    ''' ID the list lacks raises DataError, and that handler blanks the cell to "&lt;Not
    ''' Selected&gt;".
    ''' </summary>
    Private Sub LoadCurrentItems()

        If parentAppSettings.currentEntity.PaymentItemXref.Count > 0 Then
            initializing = True
            For Each xRefEntry As AppClassHelper.PaymentXref In parentAppSettings.currentEntity.PaymentItemXref
                Dim idx As Integer = dgvPaymentItemMap.Rows.Add
                dgvPaymentItemMap.Rows(idx).Cells(meadowpaymentItemIdx).Value = xRefEntry.MeadowValue
                dgvPaymentItemMap.Rows(idx).Cells(qbPaymentItemIdx).Value = xRefEntry.QBCMPaymentItemListID
                dgvPaymentItemMap.Rows(idx).Cells(qbOffsetItemIdx).Value = xRefEntry.QBCMPaymentOffsetListID
            Next
            initializing = False
        End If

    End Sub

    Private Sub dgvPaymentItemMap_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvPaymentItemMap.RowEnter
        'make sure the ComboBox column is set to the noPaymentItem.
        If initializing = False Then
            ' The cell is reset to "" only for the grid's new-row placeholder.
            If dgvPaymentItemMap.Rows(e.RowIndex).IsNewRow Then
                dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbPaymentItemIdx).Value = ""
            End If
        End If

    End Sub
    ''' <summary>
    ''' Stops at the first row that fails, so the user sees one message at a time. A row fails when
    ''' either combo still shows "&lt;Not Selected&gt;", or when its Meadow name matches another
    ''' row's name after trimming and upper-casing.
    ''' </summary>
    Private Function ValidateGrid() As Boolean

        ValidateGrid = True
        Dim nonSelectedItemsExist As Boolean = True

        For rowIdx As Integer = 0 To dgvPaymentItemMap.Rows.Count - 1
            Dim GridRow As DataGridViewRow = dgvPaymentItemMap.Rows(rowIdx)
            If GridRow.IsNewRow = False Then
                ' FormattedValue is the text shown in the cell. It is trimmed and upper-cased for
                ' a case-insensitive comparison.
                Dim meadowValue As String = GridRow.Cells(meadowpaymentItemIdx).FormattedValue.ToString.Trim.ToUpper
                Dim QBCMPaymentItemListID As String = ""

                If GridRow.Cells(qbPaymentItemIdx).Value IsNot Nothing Then QBCMPaymentItemListID = GridRow.Cells(qbPaymentItemIdx).Value.ToString.Trim.ToUpper

                ' Or evaluates both sides. The check compares the displayed text, so it depends on
                ' the placeholder name set in grid setup.
                If dgvPaymentItemMap.Rows(rowIdx).Cells(qbPaymentItemIdx).FormattedValue = "<Not Selected>" _
                    Or dgvPaymentItemMap.Rows(rowIdx).Cells(qbOffsetItemIdx).FormattedValue = "<Not Selected>" Then
                    MessageBox.Show("QuickBooks Payment Item and Offset Item must be selected")
                    ValidateGrid = False

                    ' Puts the cursor in the first unselected cell, checking the payment item
                    ' before the offset item.
                    If dgvPaymentItemMap.Rows(rowIdx).Cells(qbPaymentItemIdx).FormattedValue = "<Not Selected>" Then
                        dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(rowIdx).Cells(qbPaymentItemIdx)
                        dgvPaymentItemMap.BeginEdit(True)
                    Else
                        dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(rowIdx).Cells(qbOffsetItemIdx)
                        dgvPaymentItemMap.BeginEdit(True)
                    End If

                End If

                ' idx tracks the row position so a row is not compared with itself. For example,
                ' with rows "Cash" and " cash", row 0 matches row 1 on "CASH". The message quotes
                ' "cash", and focus goes to row 0.
                Dim idx As Integer = 0
                For Each row As DataGridViewRow In dgvPaymentItemMap.Rows
                    If row.IsNewRow = False And rowIdx <> idx Then
                        If row.Cells(meadowpaymentItemIdx).FormattedValue.ToString.Trim.ToUpper = meadowValue Then
                            MessageBox.Show("The Meadow Payment '" & row.Cells(meadowpaymentItemIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                            ValidateGrid = False
                            dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(rowIdx).Cells(meadowpaymentItemIdx)
                            dgvPaymentItemMap.BeginEdit(True)
                            Exit For
                        End If
                    End If
                    idx += 1
                Next

                ' Leaves the outer loop once a row has failed, so no further messages stack up.
                If ValidateGrid = False Then
                    Exit For
                End If

            End If
        Next

        If nonSelectedItemsExist = False Then
            If MessageBox.Show("Not all items have a QB Payment Item Selected" & vbLf & vbLf & "Are all entries correct?", "Entry Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                ValidateGrid = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Any value the combo cannot display, such as an unknown ListID, is replaced with "", which
    ''' maps to "&lt;Not Selected&gt;".
    ''' </summary>
    Private Sub dgvPaymentItemMap_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvPaymentItemMap.DataError
        dgvPaymentItemMap.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
    End Sub

    ''' <summary>
    ''' A blank box passes. Non-integers and values below 1 set Cancel, which keeps focus in the box
    ''' until the value is corrected.
    ''' </summary>
    Private Sub txtDaysForward_Validating(sender As Object, e As CancelEventArgs) Handles txtDaysForward.Validating

        Dim tmpNbr As Integer = 0
        If Not String.IsNullOrEmpty(txtDaysForward.Text.Trim) Then
            If Integer.TryParse(txtDaysForward.Text.Trim, tmpNbr) Then
                If tmpNbr < 1 Then
                    '
                    'Integer value is less than 1
                    '
                    MessageBox.Show("The Days Back greater than 0", "Invalid Value", MessageBoxButtons.OK)
                    e.Cancel = True
                End If
            Else
                '
                'item is not an Integer value
                '
                MessageBox.Show("The Meadow ID must be an integer", "Invalid Value", MessageBoxButtons.OK)
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs only after Validating passed, so CInt is safe here. It normalizes text such as " 007 "
    ''' to "7".
    ''' </summary>
    Private Sub txtDaysForward_Validated(sender As Object, e As EventArgs) Handles txtDaysForward.Validated
        If Not String.IsNullOrEmpty(txtDaysForward.Text.Trim) Then
            txtDaysForward.Text = CInt(txtDaysForward.Text).ToString
        End If

    End Sub
End Class
