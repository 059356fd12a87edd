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
        ' Mono's combo cell formats its value as it is, where Windows shows the display member.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            RemoveHandler grid.CellFormatting, AddressOf FormatComboCell
            AddHandler grid.CellFormatting, AddressOf FormatComboCell
        End If
    End Sub

    ''' <summary>
    ''' Formats a combo cell as the display member of the data source entry whose value member the
    ''' cell holds, as Windows does.
    ''' </summary>
    Private Sub FormatComboCell(sender As Object, e As DataGridViewCellFormattingEventArgs)
        Dim column As DataGridViewComboBoxColumn = If(e.ColumnIndex < 0, Nothing, TryCast(CType(sender, DataGridView).Columns(e.ColumnIndex), DataGridViewComboBoxColumn))
        If column IsNot Nothing AndAlso column.DataSource IsNot Nothing Then
            For Each entry As Object In CType(column.DataSource, IEnumerable)
                If Object.Equals(CallByName(entry, column.ValueMember, CallType.Get), e.Value) Then
                    e.Value = CallByName(entry, column.DisplayMember, CallType.Get)
                    e.FormattingApplied = True
                    Exit For
                End If
            Next
        End If
    End Sub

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
