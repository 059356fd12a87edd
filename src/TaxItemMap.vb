Imports System.ComponentModel
Imports AppClassHelper
Imports MeadowAPIHelper
Imports QBSDKHelperV2
Public Class TaxItemMap

#Region "Declarations and Fields"
    'These are variable that can be set outside of form load for the form.
    Private parentAppSettings As AppSettingsTree
    Private meadowTaxItemXRefList As List(Of MeadowXref)

    'variables 
    Private meadowTaxItemIdx As Integer
    Private qbTaxItemIdx As Integer
    Private initializing As Boolean

#End Region

#Region "Methods and procedures invloking the form"

    Friend Sub LoadSettings(appSettings As AppSettingsTree)
        parentAppSettings = appSettings
        lblStatus.Text = ""


        'Set up the date fields.
        txtDaysForward.Text = 30

        ' Starts the range N days back, where N is the day count; AddDays(-1) plus AddDays(-(N -
        ' 1)) is N days in total. With 30 that is today minus 30 days at midnight, so the refresh
        ' range of start plus 30 days ends at today's date.
        dtStartDate.Value = Date.Now.AddDays(-1).AddDays(-(CInt(txtDaysForward.Text) - 1)).Date


        SetupTaxItemMapXrefGrid()
        LoadCurrentItems()

    End Sub

#End Region


#Region "Button Controls and Methods"

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Call WaitCursor()
        Dim taxList = New List(Of String)

        lblStatus.Text = "Refreshing Taxes List"
        ' Forces the label to paint before the UI thread blocks.
        lblStatus.Refresh()

        Try
            'Load and build Tax list.
            'Get the list of Taxes from the API. A blank days box counts as 0 days.
            Dim MeadowList = AppMethodHelper.MeadowAPI.GetOrders(dtStartDate.Value.Date, dtStartDate.Value.AddDays(Val(txtDaysForward.Text)).Date, 0, AppMethodHelper.adjustLocalTime)
            Dim itemString As String = ""
            For Each order In MeadowList
                For Each tax In order.taxes
                    ' The key joins description, rate, type and included, so taxes that differ in
                    ' any one of these become separate entries.
                    itemString = tax.description & "-" & tax.rate & "-" & tax.type & "-" & tax.included.ToString
                    ' This match is exact and case-sensitive. Case-only variants are collapsed
                    ' later, when they are compared with the grid rows.
                    Dim t = taxList.Find(Function(x) x = itemString)
                    If t Is Nothing Then taxList.Add(itemString)
                Next
            Next
            taxList.Sort(Function(x, y) x.ToUpper.CompareTo(y.ToUpper))

        Catch ex As Exception
            Dim msg As String = ""
            'If there is an innerexception, there is more information than just the exception that resulted from this application.
            If ex.InnerException IsNot Nothing Then
                msg = ex.Message & vbLf & vbLf & ex.InnerException.Message & vbLf & vbLf & ex.StackTrace
            Else
                msg = "Exception Error: " & ex.Message & vbLf & vbLf & ex.StackTrace
            End If

            MessageBox.Show(msg, "Exception Error", MessageBoxButtons.OK)

            ' Nothing from a failed fetch is merged into the grid.
            taxList = New List(Of String) 'something went wrong so purge the list
        Finally
            Call NormalCursor()
        End Try

        'remove any empty entries here
        For idx = taxList.Count - 1 To 0 Step -1
            ' The loop walks backward so that RemoveAt does not shift entries that have not been
            ' visited yet.
            If String.IsNullOrEmpty(taxList(idx)) Then taxList.RemoveAt(idx)
        Next


        'Compare the list of taxes with the taxes in the dgv and add what is missing.
        If taxList.Count > 0 Then
            Dim found As Boolean = False
            For Each item In taxList
                found = False
                For Each row As DataGridViewRow In dgvTaxItemMap.Rows
                    If Not row.IsNewRow Then
                        ' The comparison is trimmed and ignores case, so an existing row that
                        ' differs only in case or spacing is not added again.
                        If row.Cells(meadowTaxItemIdx).Value.ToString.ToUpper.Trim = item.ToUpper.Trim Then found = True
                    End If
                Next
                If Not found Then 'item was not in the xref list so add it.
                    ' Suppresses the RowEnter handling while rows are added programmatically.
                    initializing = True
                    Dim rn As Integer = dgvTaxItemMap.Rows.Add()
                    dgvTaxItemMap.Rows(rn).Cells(meadowTaxItemIdx).Value = item
                    ' "" is the placeholder's ListID, so new rows show "<Not Selected>".
                    dgvTaxItemMap.Rows(rn).Cells(qbTaxItemIdx).Value = ""
                    initializing = False
                End If
            Next
        End If
        lblStatus.Text = ""
        lblStatus.Refresh()
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        'Validate the grid
        If ValidateGrid() Then
            Dim xrefList = New List(Of MeadowXref)
            For Each row As DataGridViewRow In dgvTaxItemMap.Rows
                If Not row.IsNewRow Then
                    Dim xref = New MeadowXref
                    xref.MeadowValue = row.Cells(meadowTaxItemIdx).Value.ToString.Trim
                    xref.QBListID = row.Cells(qbTaxItemIdx).Value.ToString
                    xrefList.Add(xref)
                End If
            Next
            ' Sorted ignoring case. A list with 0 or 1 entries needs no sort.
            If xrefList.Count > 1 Then xrefList.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))
            ' Replaces the whole saved list. Only Update saves; Exit closes without saving.
            parentAppSettings.currentEntity.TaxItemXref = xrefList
            Me.Close()
        End If

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub TaxItemMap_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

#End Region

#Region "Wait and Normal Cursor Routines"

    ''' <summary>
    ''' Sets the cursor to the wait cursor.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WaitCursor()
        Cursor = Cursors.WaitCursor
        UseWaitCursor = True
        ' Lets the cursor change paint before the blocking API call.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sets the cursor back to the normal cursor.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NormalCursor()
        UseWaitCursor = False
        Cursor = Cursors.Default
        Application.DoEvents()
    End Sub

#End Region


#Region "Tax Item DGV Processing"
    Private Sub SetupTaxItemMapXrefGrid()

        'Insert a placeholder item at the top of the QB tax item list
        Dim taxItemPlaceholder = New QBSDKHelper.ItemOtherCharge
        taxItemPlaceholder.ListID = ""
        taxItemPlaceholder.Name = "<Not Selected>"
        ' The sales tax item list is kept in the shared settings, so it is checked to avoid
        ' inserting a second placeholder.
        If parentAppSettings.qbSalesTaxItemList.Count > 0 AndAlso parentAppSettings.qbSalesTaxItemList(0).Name = taxItemPlaceholder.Name Then
            'do nothing as it already has a placeholder value.
        Else
            ' Sorts before inserting so the placeholder stays at index 0.
            parentAppSettings.qbSalesTaxItemList.Sort(Function(x, y) x.Name.CompareTo(y.Name))
            parentAppSettings.qbSalesTaxItemList.Insert(0, taxItemPlaceholder)
        End If

        'Start with an empty cross reference list
        meadowTaxItemXRefList = New List(Of MeadowXref)

        ' Rows come only from refresh and the saved settings; users can delete them but not add
        ' them.
        dgvTaxItemMap.AllowUserToAddRows = False
        dgvTaxItemMap.AllowUserToDeleteRows = True

        'Insert the columns
        CommonMethod.InsertGridTextColumn(dgvTaxItemMap, 0, "Meadow Tax", "MeadowTax", True, True, 200, "Cell", "", True, "")
        CommonMethod.InsertGridComboBoxColumn(dgvTaxItemMap, 1, "QB Tax Item", "QBTaxItem", False, True, 30, "Fill", "", False)

        'Get the column references
        meadowTaxItemIdx = dgvTaxItemMap.Columns.IndexOf(dgvTaxItemMap.Columns("Meadow Tax"))
        qbTaxItemIdx = dgvTaxItemMap.Columns.IndexOf(dgvTaxItemMap.Columns("QB Tax Item"))

        'Add the values
        CType(dgvTaxItemMap.Columns(qbTaxItemIdx), DataGridViewComboBoxColumn).DisplayMember = "Name"
        CType(dgvTaxItemMap.Columns(qbTaxItemIdx), DataGridViewComboBoxColumn).ValueMember = "ListID"
        ' Because ValueMember is ListID, the cell value is the ListID, and "" selects the
        ' placeholder.
        CType(dgvTaxItemMap.Columns(qbTaxItemIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qbSalesTaxItemList

        'Load the grid with the current settings
        initializing = True
        'Add the saved items
        If meadowTaxItemXRefList IsNot Nothing AndAlso meadowTaxItemXRefList.Count > 0 Then
            For Each meadowItem In meadowTaxItemXRefList
                Dim rn As Integer = dgvTaxItemMap.Rows.Add()
                dgvTaxItemMap.Rows(rn).Cells(meadowTaxItemIdx).Value = meadowItem.MeadowValue
                If String.IsNullOrEmpty(meadowItem.QBListID) Then
                    dgvTaxItemMap.Rows(rn).Cells(qbTaxItemIdx).Value = taxItemPlaceholder.ListID
                Else
                    Dim t = (From x As QBSDKHelper.ItemOtherCharge In parentAppSettings.qbSalesTaxItemList
                             Where x.ListID = meadowItem.QBListID)
                    If t.Count = 1 Then
                        dgvTaxItemMap.Rows(rn).Cells(qbTaxItemIdx).Value = t.Single.ListID
                    Else
                        dgvTaxItemMap.Rows(rn).Cells(qbTaxItemIdx).Value = taxItemPlaceholder.ListID
                    End If
                End If
            Next
        Else
            'Set the QB Tax Item of the first row to the placeholder
            If dgvTaxItemMap.Rows.Count > 0 Then
                dgvTaxItemMap.Rows(0).Cells(qbTaxItemIdx).Value = taxItemPlaceholder.ListID
            End If
        End If
        initializing = False

        ' The handler is attached in code, so this method must run only once per form instance.
        AddHandler dgvTaxItemMap.EditingControlShowing, New DataGridViewEditingControlShowingEventHandler(AddressOf dgvTaxItemMap_EditingControlShowing)
        dgvTaxItemMap.ClearSelection()
    End Sub


    ''' <summary>
    ''' When edit control is showing, register for some events
    ''' </summary>
    ''' <param name="sender">The grid.</param>
    ''' <param name="e">Details of the editing control.</param>
    Private Sub dgvTaxItemMap_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        ' If its the ComboBox column we're interested in
        If TypeOf e.Control Is ComboBox Then
            Dim cb As ComboBox = TryCast(e.Control, ComboBox)
            ' Set to normal font instead of the Cell font which is showing bold
            If cb IsNot Nothing Then
                ' The editing combo would otherwise inherit the bold cell font.
                e.CellStyle.Font = New Font(DefaultFont, FontStyle.Regular)
            End If

            ' Make it Owner Drawn
            cb.DrawMode = DrawMode.OwnerDrawFixed
            ' Add event handlers to draw and close the ComboBox. The grid reuses its editing combo,
            ' so they are removed first.
            RemoveHandler cb.DrawItem, New DrawItemEventHandler(AddressOf Cb_DrawItem)
            RemoveHandler cb.DropDownClosed, New EventHandler(AddressOf Cb_DropDownClosed)
            AddHandler cb.DrawItem, New DrawItemEventHandler(AddressOf Cb_DrawItem)
            AddHandler cb.DropDownClosed, New EventHandler(AddressOf Cb_DropDownClosed)
        End If
    End Sub
    ''' <summary>
    ''' Draw the ComboBox item
    ''' </summary>
    ''' <param name="sender">The ComboBox.</param>
    ''' <param name="e">What to draw.</param>
    Private Sub Cb_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        ' Index is -1 when there is no item to draw.
        If e.Index < 0 Then
            Return
        End If

        Dim cb As ComboBox = TryCast(sender, ComboBox)
        Dim obj As Object = cb.Items.Item(e.Index)
        Dim getItemText As String = cb.GetItemText(obj)
        Dim tt As String = ""
        ' Matches by type name, so any other item type gets the fallback tooltip text.
        Select Case obj.GetType.UnderlyingSystemType.Name
            Case = "ItemOtherCharge"
                tt = obj.FullName

            Case Else
                tt = "List Type not defined"
        End Select
        e.DrawBackground()
        Using br As New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(getItemText, e.Font, br, e.Bounds)
        End Using
        If (e.State And DrawItemState.Focus) = DrawItemState.Focus AndAlso cb.DroppedDown Then
            ' Shows the tooltip only for the focused item while the list is open, for 2 seconds.
            Me.ToolTip1.Show(tt, cb, 2000)
        End If
        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' To make the tooltip disappear we close it when the dropdown closes
    ''' </summary>
    ''' <param name="sender">Our ComboBox.</param>
    ''' <param name="e">An eventarg type not used.</param>
    Private Sub Cb_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
        Dim cb As ComboBox = TryCast(sender, ComboBox)
        ' Hides the tooltip now rather than leaving it until its timeout.
        Me.ToolTip1.Hide(cb)
    End Sub

    Private Sub LoadCurrentItems()
        'load the Saved Tax Item XRefList to the grid.
        If parentAppSettings.currentEntity.TaxItemXref.Count > 0 Then
            initializing = True
            For Each taxXref In parentAppSettings.currentEntity.TaxItemXref
                Dim rn As Integer = dgvTaxItemMap.Rows.Add
                dgvTaxItemMap.Rows(rn).Cells(meadowTaxItemIdx).Value = taxXref.MeadowValue
                dgvTaxItemMap.Rows(rn).Cells(qbTaxItemIdx).Value = taxXref.QBListID
            Next
            initializing = False
        End If
    End Sub

    Private Sub dgvTaxItemMap_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTaxItemMap.RowEnter
        If initializing Then
            'do nothing
        Else
            If dgvTaxItemMap.Rows(e.RowIndex).IsNewRow Then
                dgvTaxItemMap.Rows(e.RowIndex).Cells(qbTaxItemIdx).Value = ""
            End If
        End If
    End Sub

    Private Function ValidateGrid() As Boolean
        Dim result As Boolean = True
        ' Stays True only while every row checked so far has a QB tax item; it is set to False,
        ' not True, when one is missing.
        Dim markedAsNone As Boolean = True
        For rowIdx = 0 To dgvTaxItemMap.Rows.Count - 1

            Dim row As DataGridViewRow = dgvTaxItemMap.Rows(rowIdx)
            If row.IsNewRow = False Then
                Dim meadowItem As String = row.Cells(meadowTaxItemIdx).FormattedValue.ToString.Trim.ToUpper
                Dim qbTaxitem As String = ""
                If row.Cells(qbTaxItemIdx).Value Is Nothing Then
                    'Do not set the value here as it will change the Grid
                Else
                    ' Reads Value, not FormattedValue, because the combo cell's formatted text for
                    ' the placeholder is "<Not Selected>", while its value is the empty ListID
                    ' that marks the row as unmapped.
                    qbTaxitem = row.Cells(qbTaxItemIdx).Value.ToString.Trim.ToUpper
                End If

                ' The first row with a blank Meadow tax ends the scan. A row with a blank QB item
                ' is still checked for duplicates, and so are the rows after it.
                If (String.IsNullOrEmpty(meadowItem) Or String.IsNullOrEmpty(qbTaxitem)) Then
                    If String.IsNullOrEmpty(meadowItem) Then
                        MessageBox.Show("The Meadow Tax Item cannot be blank")
                        dgvTaxItemMap.CurrentCell = dgvTaxItemMap.Rows(rowIdx).Cells(meadowTaxItemIdx)
                        dgvTaxItemMap.BeginEdit(True)
                        result = False
                        Exit For
                    Else
                        ' A blank QB item is not an error by itself; it only raises the
                        ' confirmation prompt after the loop.
                        markedAsNone = False
                    End If
                End If

                'Now we need to check the stuff that is not null for duplicates
                Dim idx As Integer = 0

                For Each row2 As DataGridViewRow In dgvTaxItemMap.Rows()
                    ' idx tracks row2's position so a row is not compared with itself. The
                    ' comparison is trimmed and ignores case, matching how the refresh merge
                    ' matches rows.
                    If row2.IsNewRow = False And Not rowIdx = idx Then
                        If row2.Cells(meadowTaxItemIdx).FormattedValue.ToString.Trim.ToUpper = meadowItem Then
                            MessageBox.Show("The Meadow Tax '" & row2.Cells(meadowTaxItemIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                            result = False
                            dgvTaxItemMap.CurrentCell = dgvTaxItemMap.Rows(rowIdx).Cells(meadowTaxItemIdx)
                            dgvTaxItemMap.BeginEdit(True)
                            Exit For
                        End If
                    End If
                    idx += 1
                Next

                If Not result Then Exit For

            End If
        Next

        ' The prompt appears at most once. Answering Yes lets Update save the unmapped rows with
        ' an empty QBListID.
        If Not markedAsNone Then
            If MessageBox.Show("Not all items have a QB Tax Item Selected" & vbLf & vbLf &
                               "Are all entries correct?", "Entry Warning",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                result = False
            End If
        End If

        Return result
    End Function

    Private Sub dgvTaxItemMap_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvTaxItemMap.DataError
        ' A saved ListID that is no longer in the combo's data source raises DataError here.
        ' Resetting the cell to "" shows the placeholder instead.
        dgvTaxItemMap.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value = ""
    End Sub
#End Region

#Region "Validating Controls"
    Private Sub txtDaysForward_Validating(sender As Object, e As CancelEventArgs) Handles txtDaysForward.Validating

        'Validating the number of days for collecting taxes
        Dim days As Integer = 0
        If Not String.IsNullOrEmpty(txtDaysForward.Text.Trim) Then
            If Integer.TryParse(txtDaysForward.Text.Trim, days) Then
                ' Zero and negative values are rejected; a blank value is accepted.
                If days < 1 Then
                    MessageBox.Show("The Days Back greater than 0", "Invalid Value", MessageBoxButtons.OK)
                    e.Cancel = True
                End If
            Else
                MessageBox.Show("The Meadow ID must be an integer", "Invalid Value", MessageBoxButtons.OK)
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub txtDaysForward_Validated(sender As Object, e As EventArgs) Handles txtDaysForward.Validated
        'Number of days is valid
        If Not String.IsNullOrEmpty(txtDaysForward.Text.Trim) Then
            ' Normalizes the text, for example " 007" becomes "7". This runs only after Validating
            ' passes, so CInt cannot fail here.
            txtDaysForward.Text = CInt(txtDaysForward.Text).ToString
        End If
    End Sub

#End Region

End Class
