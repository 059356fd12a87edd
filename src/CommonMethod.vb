Imports System.IO

''' <summary>
''' Logging and grid helpers shared by the forms and processing code.
''' </summary>
Public Module CommonMethod

    ''' <summary>
    ''' Appends a time-stamped line to the log file. Error entries are marked as such.
    ''' </summary>
    Public Sub LogEntry(logFileName As String, message As String, Optional isError As Boolean = False)
        File.AppendAllText(logFileName, Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & If(isError, "  ERROR  ", "  ") & message & vbCrLf)
    End Sub

    ''' <summary>
    ''' Inserts a text column at the index. The column name is also its header, so callers can
    ''' find it with Columns(columnName).
    ''' </summary>
    Public Sub InsertGridTextColumn(grid As DataGridView, columnIndex As Integer, columnName As String, dataPropertyName As String, isReadOnly As Boolean, isVisible As Boolean, width As Integer, autoSizeMode As String, format As String, isSortable As Boolean, nullValue As String)
        Dim column As New DataGridViewTextBoxColumn
        column.SortMode = If(isSortable, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
        column.DefaultCellStyle.NullValue = nullValue
        InsertGridColumn(grid, column, columnIndex, columnName, dataPropertyName, isReadOnly, isVisible, width, autoSizeMode, format)
    End Sub

    ''' <summary>
    ''' Inserts a combo box column at the index. The caller sets its data source, display and value
    ''' members.
    ''' </summary>
    Public Sub InsertGridComboBoxColumn(grid As DataGridView, columnIndex As Integer, columnName As String, dataPropertyName As String, isReadOnly As Boolean, isVisible As Boolean, width As Integer, autoSizeMode As String, format As String, isSortable As Boolean)
        Dim column As New DataGridViewComboBoxColumn
        column.SortMode = If(isSortable, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
        InsertGridColumn(grid, column, columnIndex, columnName, dataPropertyName, isReadOnly, isVisible, width, autoSizeMode, format)
        ' Mono's combo cell shows the value it holds, opens its editor on the first entry and stores
        ' the name picked, where Windows shows, selects and stores through the display and value
        ' members. These handlers, added with a grid's first combo column, do it the Windows way. The
        ' binding context is made now, because Mono makes it at the first edit and ends that edit.
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso grid.Columns.OfType(Of DataGridViewComboBoxColumn).Count = 1 Then
            Dim context As BindingContext = grid.BindingContext
            AddHandler grid.CellFormatting, AddressOf FormatComboCell
            AddHandler grid.EditingControlShowing, AddressOf SelectComboEntry
            AddHandler grid.CellValueChanged, AddressOf StoreComboValue
        End If
    End Sub

    Private Sub FormatComboCell(sender As Object, e As DataGridViewCellFormattingEventArgs)
        Dim name As Object = ComboEntryMember(sender, e.ColumnIndex, e.Value, False)
        If name IsNot Nothing Then
            e.Value = name
            e.FormattingApplied = True
        End If
    End Sub

    Private Sub SelectComboEntry(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is ComboBox Then CType(e.Control, ComboBox).SelectedValue = If(CType(sender, DataGridView).CurrentCell.Value, "")
    End Sub

    Private Sub StoreComboValue(sender As Object, e As DataGridViewCellEventArgs)
        Dim cell As DataGridViewCell = If(e.RowIndex < 0, Nothing, CType(sender, DataGridView).Item(e.ColumnIndex, e.RowIndex))
        If cell IsNot Nothing AndAlso ComboEntryMember(sender, e.ColumnIndex, cell.Value, False) Is Nothing Then
            Dim value As Object = ComboEntryMember(sender, e.ColumnIndex, cell.Value, True)
            If value IsNot Nothing Then cell.Value = value
        End If
    End Sub

    ''' <summary>
    ''' Looks the value up in the data source of a combo column: as a value member (fromDisplay
    ''' False), giving the entry's display member, or as a display member, giving its value member.
    ''' Nothing when the column is no combo column or no entry matches.
    ''' </summary>
    Private Function ComboEntryMember(grid As DataGridView, columnIndex As Integer, value As Object, fromDisplay As Boolean) As Object
        Dim column As DataGridViewComboBoxColumn = If(columnIndex < 0, Nothing, TryCast(grid.Columns(columnIndex), DataGridViewComboBoxColumn))
        If column IsNot Nothing AndAlso column.DataSource IsNot Nothing Then
            For Each entry As Object In CType(column.DataSource, IEnumerable)
                If Object.Equals(CallByName(entry, If(fromDisplay, column.DisplayMember, column.ValueMember), CallType.Get), value) Then
                    Return CallByName(entry, If(fromDisplay, column.ValueMember, column.DisplayMember), CallType.Get)
                End If
            Next
        End If
        Return Nothing
    End Function

    Private Sub InsertGridColumn(grid As DataGridView, column As DataGridViewColumn, columnIndex As Integer, columnName As String, dataPropertyName As String, isReadOnly As Boolean, isVisible As Boolean, width As Integer, autoSizeMode As String, format As String)
        column.Name = columnName
        column.HeaderText = columnName
        column.DataPropertyName = dataPropertyName
        column.ReadOnly = isReadOnly
        column.Visible = isVisible
        column.Width = width
        ' "Fill" shares the grid's free width; "Cell" sizes the column to its cells.
        Select Case autoSizeMode
            Case "Fill"
                column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Case "Cell"
                column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End Select
        column.DefaultCellStyle.Format = format
        grid.Columns.Insert(columnIndex, column)
    End Sub

End Module
