Imports System.Reflection

Imports Meadow2QBD.CommonMethod
Imports Meadow2QBD.DiagnosticMethod

Imports QBSDKHelperV2
Imports QBSDKHelperV2.QBSDKHelper

Module AppMethodHelper

	''' <summary>
	''' The application product number to allow Updater to retrieve correct updates.
	''' </summary>
	Public Const PRODID As String = "56"

	''' <summary>
	''' The application Excel Map ID.
	''' </summary>
	Public Const EXCELMAPID As String = "56"

	''' <summary>
	''' The number of days to keep processing log files before deleting.
	''' </summary>
	Public Const LogFileRetention As Integer = 30

	'''<summary>
	''' The demo company name.
	'''</summary>
	Public demoLocation As String = ""

	''' <summary>
	''' The URL to the application web site release notes. Set before application starts.
	''' </summary>
	Public releaseNotesURL As String = ""

	''' <summary>
	''' The full path and file name of the QB data file currently open in QB. Will be an 
	''' empty string if not company file is open.
	''' </summary>
	Public ActiveQBFileAndPath As String

	''' <summary>
	''' The amount of time (positive or negative) to add to the posting time when posting a report
	''' to remote location. Setting independent of package for easier updates.
	''' </summary>
	Public adjustLocalTime As Integer = 0

	''' <summary>
	''' Determines whether or not the application should using any currently open QB file
	''' or to use the file in it's settings.
	''' </summary>
	Public useCurrentOpenQBFile As Boolean = False

	''' <summary>
	''' The name of the QB application.
	''' </summary>
	Public QBApp As String = "Meadow to QBD"

	''' <summary>
	''' The QBConnection object.
	''' </summary>
	Public qbconn As QBConnection

	''' <summary>
	''' The QBConnectionInfo object.
	''' </summary>
	Public connInfo As QBConnectionInfo

	''' <summary>
	''' The Company object.
	''' </summary>
	Public qbComp As Company

	''' <summary>
	''' The Company Name object.
	''' </summary>
	Public qbCompName As String

	''' <summary>
	''' The QBResponse object.
	''' </summary>
	Public qbResponse As QBResponse

	''' <summary>
	''' The base folder.
	''' </summary>
	Public baseFolder As String

	''' <summary>
	''' The application folder.
	''' </summary>
	Public appFolder As String

	''' <summary>
	''' The log folder.
	''' </summary>
	Public logFolder As String

	''' <summary>
	''' The local application data folder.
	''' </summary>
	Public localAppFolder As String

	''' <summary>
	''' The processing log file name.
	''' </summary>
	Public logFile As String

	''' <summary>
	''' The error log file name.
	''' </summary>
	Public logErrorFile As String

	''' <summary>
	''' The path to the app's shared files. Such as Excel Map and XML Settings.
	''' </summary>
	Public appSharedUNCLocation As String

	''' <summary>
	''' The full path and file name of the XML Settings file.
	''' </summary>
	Public strXMLAppSettingsFullFileName As String

	''' <summary>
	''' The application settings object.
	''' </summary>
	Public appSettings As AppClassHelper.AppSettings

	''' <summary>
	''' The MeadowAPI object.
	''' </summary>
	Public MeadowAPI As MeadowAPIHelper.MeadowAPI

	''' <summary>
	''' The list of Meadow Adult Medical Group names used to sort Meadow invoice sales when creating check.
	''' </summary>
	Public MeadowAdultMedicalGroupByList As List(Of String)

	Public isTestWebAPI As Boolean = False

	Public processingBills As Boolean = True

	Public processingVendorCredits As Boolean = False

	Public processingCashDrop As Boolean = False

	Public processingInvAdjustment As Boolean = False

	Public qbPathAndFileName As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), My.Application.Info.CompanyName)

	Public isMeadowSandbox As Boolean = False


	''' <summary>
	''' Deletes processing logs older than designated number of days.
	''' </summary>
	Public Sub DeleteOldLogs(logFileName As String, baseFileName As String, LogFileRetention As Integer)
		' The cutoff is compared by date only. With a 30-day retention, a file created exactly 30
		' days ago is kept, and one created 31 days ago is deleted.
		Dim cutOffTime As Date = Now
		cutOffTime = cutOffTime.AddDays(-(LogFileRetention))
		Dim cutOffDate As Date = cutOffTime.Date

		' Reads the module-level logFolder, so EstablishFoldersAndFiles must run first. The
		' parameter LogFileRetention hides the module constant of the same name.
		Dim logDirectory As IO.DirectoryInfo = New IO.DirectoryInfo(logFolder)

		LogEntry(logFileName, "Deleting " & baseFileName & " files older than " & cutOffDate.ToShortDateString, False)

		' baseFileName is a GetFiles search pattern, so it can carry wildcards to match every
		' daily log of one kind.
		For Each foundFile As IO.FileInfo In logDirectory.GetFiles(baseFileName)
			' Age is taken from the creation time, not the last write time, so a log that is still
			' appended to is judged by the day it was first created.
			cutOffTime = foundFile.CreationTime
			If cutOffTime.Date < cutOffDate Then
				LogEntry(logFileName, "   " & foundFile.Name & " deleted", False)
				IO.File.Delete(foundFile.FullName)
			End If
		Next

	End Sub

	''' <summary>
	''' Establishes base and application folders in the Common Data Folder: C:\Users\All Users. Establishes
	''' processing, error, and sync log folder and files names.
	''' </summary>
	Public Sub EstablishFoldersAndFiles()
		'create the log folder and file
		If My.Settings.CommonDataFolder Is Nothing OrElse
			String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
			baseFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), My.Application.Info.CompanyName)
			appFolder = IO.Path.Combine(baseFolder, My.Application.Info.ProductName)
			'save app folder
			My.Settings.CommonDataFolder = appFolder
			My.Settings.Save()
		Else
			baseFolder = My.Settings.CommonDataFolder
			appFolder = My.Settings.CommonDataFolder
		End If

		' When the folder comes from settings, baseFolder and appFolder are the same path, and
		' Logs sits directly under it.
		logFolder = IO.Path.Combine(appFolder, "Logs")

		'create the base and app folders if they don't exist and app folder saved
		If Not (String.IsNullOrEmpty(My.Settings.CommonDataFolder)) Then

			If Not My.Computer.FileSystem.DirectoryExists(baseFolder) Then
				My.Computer.FileSystem.CreateDirectory(baseFolder)
			End If

			If Not My.Computer.FileSystem.DirectoryExists(appFolder) Then
				My.Computer.FileSystem.CreateDirectory(appFolder)
			End If

			If Not My.Computer.FileSystem.DirectoryExists(logFolder) Then
				My.Computer.FileSystem.CreateDirectory(logFolder)
			End If
		End If

		'set core log files
		logFile = logFolder & "\Processing_" & Date.Now.ToString("yyyyMMdd") & ".log"
		' The names include the day the method was called, for example Processing_yyyyMMdd.log. A
		' run that crosses midnight keeps writing to the starting day's files.
		logErrorFile = logFolder & "\Processing_Error_" & Date.Now.ToString("yyyyMMdd") & ".log"

	End Sub


	''' <summary>
	''' Compares the public properties of two objects and returns False at the first difference. If
	''' either object is Nothing, the result stays True. Any exception during the comparison also
	''' yields False, including a property that exists on source1's type but not on source2's.
	''' </summary>
	Public Function CompareObjects(source1 As Object, source2 As Object, Optional excludeList As List(Of String) = Nothing) As Boolean
		Dim result As Boolean = True

		Try
			If source1 IsNot Nothing AndAlso source2 IsNot Nothing Then

				If excludeList Is Nothing Then
					excludeList = New List(Of String)
				End If

				' Properties come from source1's type only, so properties that exist only on
				' source2 are never compared.
				Dim ObjType As Type = source1.GetType()

				'create an array of properties
				Dim props As PropertyInfo() = ObjType.GetProperties()
				For Each prop As PropertyInfo In props                                    'for each item in properties
					Dim propertyName As String = prop.Name                                'gets the property name
					If Not excludeList.Contains(propertyName) Then                          'if the property name is not found in the exclude list
						' A KeyValuePair is compared by Key and Value rather than as a whole,
						' because the late-bound <> below works on simple values and not on these
						' structures.
						If prop.PropertyType.Name.ToString.Contains("KeyValuePair") Then
							If prop.GetValue(source1).Key <> prop.GetValue(source2).Key _
								Or prop.GetValue(source1).Value <> prop.GetValue(source2).Value Then
								result = False
								Exit For
							End If
						ElseIf prop.PropertyType.Name = "KVP" Then
							If prop.GetValue(source1).Key <> prop.GetValue(source2).Key _
								Or prop.GetValue(source1).Value <> prop.GetValue(source2).Value Then
								result = False
								Exit For
							End If
						Else
							' Late-bound comparison of the boxed values. Two values that cannot be
							' compared with <> throw, and the Catch turns that into False.
							If prop.GetValue(source1) <> prop.GetValue(source2) Then
								result = False
								Exit For
							End If
						End If
					End If
				Next

			End If
		Catch ex As Exception
			result = False
		End Try

		Return result

	End Function

	''' <summary>
	''' Creates an updated UNC path when passed a mapped drive letter.
	''' </summary>
	''' <param name="filePath">The path to be converted.</param>
	''' <returns>File path converted to UNC format.</returns>
	Public Function ConvertToUncPath(filePath As String) As String
		' GetPathRoot returns "Z:\" for "Z:\Data\co.qbw", and removing the backslash gives "Z:",
		' which matches the Caption format of Win32_LogicalDisk.
		Dim originalPath As String = System.IO.Path.GetPathRoot(filePath).Replace("\", "")
		Dim uncPath As String = originalPath

		' Attempt to get a list of mapped network drives.
		Dim query As New System.Management.ObjectQuery("select * from Win32_LogicalDisk")
		Using searcher As New System.Management.ManagementObjectSearcher(query)
			For Each drive As System.Management.ManagementObject In searcher.Get()

				' In Win32_LogicalDisk, DriveType 4 is a network drive. Local drives are never
				' matched, so their paths come back unchanged.
				If drive("DriveType").ToString = "4" Then
					If originalPath = drive("Caption").ToString Then
						' ProviderName holds the share the drive is mapped to, for example
						' "\\server\share".
						uncPath = drive("ProviderName").ToString
						Exit For
					End If
				End If
			Next
		End Using

		' "Z:\Data\co.qbw" becomes "\\server\share\Data\co.qbw". When no mapped drive matches,
		' uncPath equals originalPath and the path is returned as given.
		Return filePath.Replace(originalPath, uncPath)
	End Function

	''' <summary>
	''' Returns True only when a response comes back. An empty URL, a failed connection, or an error
	''' status that makes GetResponse throw all give False.
	''' </summary>
	Public Function CheckWebAddress(URL As String) As Boolean
		'check URL
		Dim Available As Boolean = True

		If Not String.IsNullOrEmpty(URL) Then
			Try
				Dim objRequest As Net.WebRequest = Net.WebRequest.Create(URL)
				Dim objResponse As Net.WebResponse = objRequest.GetResponse()
				objResponse.Close()
			Catch ex As Exception
				Available = False
			End Try
		Else
			Available = False
		End If

		Return Available
	End Function

#Region "Get QuickBooks Lists"

	''' <summary>
	''' Every list query below uses the module-level qbconn and qbResponse, so a connection must be
	''' established before calling. Failures are rethrown as a plain Exception that carries the
	''' original message and stack trace as text.
	''' </summary>
	Public Function GetAccountList(Optional activeStatus As ActiveStatus = Nothing, Optional accountTypeList As List(Of AccountType) = Nothing) As List(Of Account)
		Dim result As New List(Of Account)
		Dim accountQuery As New AccountQuery

		Try
			'return only active accounts by default
			accountQuery.ActiveStatus = activeStatus

			'Should you encounter "This object (QBDSDKHelper) has NOT been initialized" error at runtime,
			'suffix the namespace name to the QuickBooks Desktop object. Ex QBDSDKHelper.Account()
			If accountTypeList IsNot Nothing AndAlso accountTypeList.Count > 0 Then
				'Filter by account type(s)
				accountQuery.AccountTypeList = accountTypeList
			End If

			result = accountQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetAccountList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

	Public Function GetClassList(Optional activeStatus As ActiveStatus = Nothing, Optional fullNameList As List(Of String) = Nothing) As List(Of QBSDKHelper.Class)
		Dim result As New List(Of [Class])
		Dim classQuery As New ClassQuery

		Try
			'return only active classes by default
			classQuery.ActiveStatus = activeStatus

			'Should you encounter "This object (QBDSDKHelper) has NOT been initialized" error at runtime,
			'suffix the namespace name to the QuickBooks Desktop object. Ex QBDSDKHelper.Account()
			If fullNameList IsNot Nothing Then
				classQuery.FullNameList = fullNameList
			End If

			result = classQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetClassList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

	Public Function GetCustomerList(Optional activeStatus As ActiveStatus = Nothing, Optional fullNameList As List(Of String) = Nothing) As List(Of QBSDKHelper.Customer)
		Dim result As New List(Of QBSDKHelper.Customer)
		Dim customerQuery As New CustomerQuery

		Try
			'return only active customers by default
			customerQuery.ActiveStatus = activeStatus

			'Should you encounter "This object (QBDSDKHelper) has NOT been initialized" error at runtime,
			'suffix the namespace name to the QuickBooks Desktop object. Ex QBDSDKHelper.Account()
			If fullNameList IsNot Nothing Then
				customerQuery.FullNameList = fullNameList
			End If

			result = customerQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetCustomerList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

	Public Function GetVendorList(Optional activeStatus As ActiveStatus = Nothing, Optional fullNameList As List(Of String) = Nothing) As List(Of QBSDKHelper.Vendor)
		Dim result As New List(Of QBSDKHelper.Vendor)
		Dim vendorQuery As New VendorQuery

		Try
			'return only active vendors by default
			vendorQuery.ActiveStatus = activeStatus

			'Should you encounter "This object (QBDSDKHelper) has NOT been initialized" error at runtime,
			'suffix the namespace name to the QuickBooks Desktop object. Ex QBDSDKHelper.Account()
			If fullNameList IsNot Nothing Then
				vendorQuery.FullNameList = fullNameList
			End If

			result = vendorQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetVendorList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

	Public Function GetItemDiscountList(Optional activeStatus As ActiveStatus = Nothing) As List(Of ItemDiscount)
		Dim result As New List(Of ItemDiscount)
		Dim itemDiscountQuery As New ItemDiscountQuery

		Try
			'return only active items by default
			itemDiscountQuery.ActiveStatus = activeStatus

			result = itemDiscountQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetItemDiscountList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

	Public Function GetItemOtherChargeList(Optional activeStatus As ActiveStatus = Nothing) As List(Of ItemOtherCharge)
		Dim result As New List(Of ItemOtherCharge)
		Dim itemOtherChargeQuery As New ItemOtherChargeQuery

		Try
			'return only active items by default
			itemOtherChargeQuery.ActiveStatus = activeStatus

			result = itemOtherChargeQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetItemOtherChargeList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

	Public Function GetItemNonInventoryList(Optional activeStatus As ActiveStatus = Nothing, Optional fullNameList As List(Of String) = Nothing) As List(Of ItemNonInventory)
		Dim result As New List(Of ItemNonInventory)
		Dim itemNonInventoryQuery As New ItemNonInventoryQuery

		Try
			'return only active items by default
			itemNonInventoryQuery.ActiveStatus = activeStatus

			' An empty name list is treated like Nothing, so it does not filter the query.
			If fullNameList IsNot Nothing AndAlso fullNameList.Count > 0 Then
				'Filter by full name(s)
				itemNonInventoryQuery.FullNameList = fullNameList
			End If

			result = itemNonInventoryQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetItemNonInventoryList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

	Public Function GetItemPaymentList(Optional activeStatus As ActiveStatus = Nothing) As List(Of ItemPayment)
		Dim result As New List(Of ItemPayment)
		Dim itemPaymentQuery As New ItemPaymentQuery

		Try
			'return only active items by default
			itemPaymentQuery.ActiveStatus = activeStatus

			result = itemPaymentQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetItemPaymentList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

	Public Function GetItemSubtotalList(Optional activeStatus As ActiveStatus = Nothing) As List(Of ItemSubtotal)
		Dim result As New List(Of ItemSubtotal)
		Dim itemSubtotalQuery As New ItemSubtotalQuery

		Try
			'return only active items by default
			itemSubtotalQuery.ActiveStatus = activeStatus

			result = itemSubtotalQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetItemSubtotalList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

	''' <summary>
	''' Both lists are assigned as given, including Nothing, with no check for empty.
	''' </summary>
	Public Function GetDataExtDefList(ownerIdList As List(Of String), assignToObjectList As List(Of AssignToObject)) As List(Of DataExtDef)
		Dim result As New List(Of DataExtDef)
		Dim dataExtDefQuery As New DataExtDefQuery

		Try
			'return only at least the business owner's data ext (owner guid)
			dataExtDefQuery.OwnerIDList = ownerIdList

			'return only data ext for specified objects (like bills and vendors)
			dataExtDefQuery.AssignToObjectList = assignToObjectList

			result = dataExtDefQuery.QueryList(qbconn, qbResponse)

		Catch ex As Exception
			Throw New Exception("GetDataExtDefList Error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
		End Try

		Return result

	End Function

#End Region


End Module

Public Class CommonClass

#Region "Class Definitions"

	Public Class ConfigItem
		Public Sub New()
			ConfigName = ""
			ConfigDescription = ""
			ConfigDataType = ""
			ConfigDataMinLength = 0
			ConfigDataMaxLength = 0
		End Sub

		Public Property ConfigName As String
		Public Property ConfigDescription As String
		Public Property ConfigDataType As String
		Public Property ConfigDataMinLength As Integer
		Public Property ConfigDataMaxLength As Integer
		Public Property ConfigDataEncrypted As Boolean
	End Class

	Public Class ErrorItem
		Public Sub New()
			LineNumber = 0
			Status = ""
			Message = ""
		End Sub

		Public Property LineNumber As Integer
		Public Property Status As String
		Public Property Message As String
	End Class

	Public Class ReportItem
		Public Sub New()
			Title = ""
		End Sub

		Public Property Title As String
		Public Property ReportFileName As String
		Public Property DataFileName As String
		Public Property Expires As Boolean
		Public Property ExpireDate As Date
	End Class

#End Region

	Public Class CalendarColumn
		Inherits DataGridViewColumn
		Public Sub New()
			MyBase.New(New CalendarCell())
		End Sub
		''' <summary>
		''' Any template cell type that fails the check below is rejected. Nothing is allowed
		''' through, which clears the template.
		''' </summary>
		Public Overrides Property CellTemplate As DataGridViewCell
			Get
				Return MyBase.CellTemplate
			End Get
			Set(value As DataGridViewCell)
				' Ensure that the cell used for the template is a CalendarCell.
				If value IsNot Nothing AndAlso
					Not GetType(CalendarCell).IsAssignableFrom(value.[GetType]()) Then
					Throw New InvalidCastException("Must be a CalendarCell")
				End If
				MyBase.CellTemplate = value
			End Set
		End Property
	End Class

	Public Class CalendarCell
		Inherits DataGridViewTextBoxCell

		Public Sub New()
			' Use the short date format.
			Style.Format = "d"
		End Sub
		Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
			' Set the value of the editing control to the current cell value.
			MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
			' The cast holds because EditType makes the grid create a CalendarEditingControl for
			' this cell.
			Dim ctl As CalendarEditingControl = CType(DataGridView.EditingControl, CalendarEditingControl)

			' A cell with no value opens the picker on the current date and time instead of
			' failing the date conversion.
			If Me.Value Is Nothing Then
				ctl.Value = CDate(Me.DefaultNewRowValue)
			Else
				ctl.Value = CDate(Me.Value)
			End If
		End Sub
		Public Overrides ReadOnly Property EditType() As Type
			Get
				' Return the type of the editing control that CalendarCell uses.
				Return GetType(CalendarEditingControl)
			End Get
		End Property
		Public Overrides ReadOnly Property ValueType() As Type
			Get
				' Return the type of the value that CalendarCell contains.
				Return GetType(Date)
			End Get
		End Property
		Public Overrides ReadOnly Property DefaultNewRowValue() As Object
			Get
				' Use the current date and time as the default value.
				Return Date.Now
			End Get
		End Property
	End Class

	Public Class CalendarEditingControl
		Inherits DateTimePicker
		Implements IDataGridViewEditingControl

		Private dataGridViewControl As DataGridView
		Private valueIsChanged As Boolean = False
		Private rowIndexNum As Integer

		Public Sub New()
			Format = DateTimePickerFormat.[Short]
		End Sub

		Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
			Get
				Return Me.Value.ToShortDateString()
			End Get
			Set(value As Object)
				Try
					Me.Value = DateTime.Parse(CStr(value))

				Catch
					' In the case of an exception, just use the current date and time.
					Me.Value = DateTime.Now
				End Try
			End Set
		End Property
		Public Function GetEditingControlFormattedValue(context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
			Return Me.Value.ToShortDateString()
		End Function
		Public Sub ApplyCellStyleToEditingControl(dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
			Me.Font = dataGridViewCellStyle.Font
			Me.CalendarForeColor = dataGridViewCellStyle.ForeColor
			Me.CalendarMonthBackground = dataGridViewCellStyle.BackColor
		End Sub
		Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
			Get
				Return rowIndexNum
			End Get
			Set(value As Integer)
				rowIndexNum = value
			End Set
		End Property
		Public Function EditingControlWantsInputKey(key As Keys, dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
			' Let the DateTimePicker handle the keys listed.
			Select Case key And Keys.KeyCode
				Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Home, Keys.[End], Keys.PageDown, Keys.PageUp
					Return True
				Case Else
					Return Not dataGridViewWantsInputKey
			End Select
		End Function
		Public Sub PrepareEditingControlForEdit(selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
			' No preparation needs to be done.
		End Sub
		Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
			Get
				Return False
			End Get
		End Property
		Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
			Get
				Return dataGridViewControl
			End Get
			Set(value As DataGridView)
				dataGridViewControl = value
			End Set
		End Property
		Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
			Get
				Return valueIsChanged
			End Get
			Set(value As Boolean)
				valueIsChanged = value
			End Set
		End Property
		Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
			Get
				Return MyBase.Cursor
			End Get
		End Property
		Protected Overrides Sub OnValueChanged(eventargs As EventArgs)
			' Notify the DataGridView that the contents of the cell have changed.
			valueIsChanged = True
			Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
			MyBase.OnValueChanged(eventargs)
		End Sub
	End Class

End Class
