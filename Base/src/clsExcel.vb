' Drives Excel through late-bound COM automation, keeping one application, one current workbook
' and one current sheet in three fields that the automation methods read and replace. A caller
' first gets the application with ConnectToExcel or StartExcel, then picks a workbook
' (OpenWorkbook, IsFileOpen_SetWorkbook, GetWorkbookAndActiveSheet) and a sheet (GetSheet,
' SetMySheetByNameOrNumber), and only then reads rows or columns, colours cells, edits cell
' comments, resizes cells or saves. ExportToExcel and GetDataFromExcel stand apart from that
' state: the first runs its own short-lived Excel instance to write a DataTable, the second reads
' a file through the Jet OLE DB provider without automation. Shutdown goes through CloseWorkbook,
' QuitExcel, Dispose, or the process-killing helpers, which find an instance by the caption
' StartExcel gives it.
Option Explicit On
Imports System.IO
Imports System.Runtime.InteropServices

Public Class clsExcel
#Region " Excel Events "
	Public Event clsExcelEvent(ByVal Text As String)
#End Region

#Region " Private Declares "
	'Some Windows API declarations. Note: These are unmanaged
	Public Declare Function EndTask Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
	''' <summary>
	''' These declarations are called only from EnsureProcessKilled; FindWindow is bound to the ANSI
	''' entry point FindWindowA.
	''' </summary>
	Public Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
	Public Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
	Public Declare Function SetLastError Lib "kernel32.dll" (ByVal dwErrCode As Integer) As IntPtr

	''' <summary>
	''' Shared state: the application, the current workbook inside it and the current sheet inside
	''' that workbook. Methods that take a sheet or workbook name resolve it against the next field
	''' up, so the application must be set before the workbook, and the workbook before the sheet.
	''' </summary>
	Private m_oExcelApp As Object
	Private m_oMyWorkBook As Object
	Private m_oMySheet As Object
#End Region
#Region " Constants "
	''' <summary>
	''' Excel enumeration values written out as numbers because every Excel object here is typed As
	''' Object and so has no access to Excel's own enums; only a few, such as xlLastCell, xlSolid,
	''' xlNormal, xlCenter and xlNoChange, are used in this class.
	''' </summary>
	Public Const xlLastCell As Integer = 11
	Public Const xlSolid = 1
	Public Const xlNormal = -4143
	Public Const xlNoChange As Integer = 1
	Public Const xlAutomatic As Integer = -4105
	Public Const xlNone As Integer = -4142
	Public Const xlEdgeLeft As Integer = 7
	Public Const xlEdgeTop As Integer = 8
	Public Const xlEdgeBottom As Integer = 9
	Public Const xlEdgeRight As Integer = 10
	Public Const xlInsideVertical As Integer = 11
	Public Const xlInsideHorizontal As Integer = 12
	Public Const xlContinuous As Integer = 1
	Public Const xlMedium As Integer = -4138
	Public Const xlTop As Integer = -4160
	Public Const xlLeft As Integer = -4131
	Public Const xlRight As Integer = -4152
	Public Const xlCenter As Integer = -4108
	Public Const xlBottom As Integer = -4107
	Public Const xlUp As Integer = -4162
	Public Const xlDown As Integer = -4121
	Public Const msoTrue As Integer = -1
	Public Const xlThin As Integer = 2
	Public Const xlColorIndexNone As Integer = -4142
	Public Const xlColorIndexAutomatic As Integer = -4105
	Public Const xlBackgroundOpaque As Integer = 3
	Public Const xlBackgroundTransparent As Integer = 2
	Public Const xlOpaque As Integer = 3
	Public Const xlTransparent As Integer = 2
	Public Const xlCalculationManual As Integer = -4135
	Public Const xlCalculationAutomatic As Integer = -4105
	Public Const xlPatternSolid As Integer = 1
	Public Const xlCellTypeFormulas As Integer = -4123
	Public Const xlPaperLetter As Integer = 1
	Public Const xlPaperLegal As Integer = 5
	Public Const xlPaperA4 As Integer = 9
	Public Const xlPortrait As Integer = 1
	Public Const xlLandscape As Integer = 2
	Public Const xlDownThenOver As Integer = 1
	Public Const xlHairline As Integer = 1
#End Region

#Region " Constructor / Destructor "
	Public Sub New()
	End Sub
#End Region

#Region " Public Properties "

	Public ReadOnly Property oMyWorkBook() As Object
		Get
			Return Me.m_oMyWorkBook
		End Get
	End Property

	''' <summary>
	''' Returns how many processes have this name rather than a Boolean: GetProcessesByName gives an
	''' empty array when none match, UBound of that is -1, so the result is 0; two matches give 2.
	''' </summary>
	Function IsProcessRunning(ByVal sProcessName As String) As Integer
		Dim aProcesses As System.Diagnostics.Process()
		aProcesses = System.Diagnostics.Process.GetProcessesByName(sProcessName)
		IsProcessRunning = UBound(aProcesses) + 1
	End Function

	''' <summary>
	''' Returns 0 on failure, 1 when Excel was started or one running instance was attached, or the
	''' number of running Excel processes when there are several. The three process-count cases are
	''' tested in order; any exception is handed to clsError.FormatErrorText and yields 0.
	''' </summary>
	Function ConnectToExcel(ByVal bDisplayAlerts As Boolean, ByVal bInteractive As Boolean, ByVal bVisible As Boolean, Optional ByVal bStartExcelIfNotRunning As Boolean = True) As Integer
		Dim oProcessException As System.Exception
		Dim oExcelProcess As System.Diagnostics.Process
		Try

			Dim aExcelProcesses As System.Diagnostics.Process() 'To hold all whichever Excel processes that are running

			aExcelProcesses = System.Diagnostics.Process.GetProcessesByName("EXCEL")

			' No Excel process: a new instance is created only when bStartExcelIfNotRunning allows
			' it, and the result of StartExcel becomes 1 or 0.
			If UBound(aExcelProcesses) = -1 Then
				If bStartExcelIfNotRunning Then
					If StartExcel(bDisplayAlerts, bInteractive, bVisible) Then
						Return (1)
					Else
						Return (0)
					End If
				Else
					Return (0)
				End If
			ElseIf UBound(aExcelProcesses) = 0 Then
				' Exactly one process: GetObject with no path attaches to the running instance
				' instead of starting a new one.
				m_oExcelApp = GetObject(, "Excel.Application")
				' Visible is written unless the caller wants it visible and it already is, so an
				' already visible window is left untouched.
				If bVisible And m_oExcelApp.Visible = True Then
					'' nothing
				Else
					m_oExcelApp.Visible = bVisible
				End If
				' With no open workbook the workbook and sheet fields are cleared and
				' DisplayAlerts and Interactive are left as they were, yet the result is still 1,
				' so callers must check oMyWorkBook before reading or writing cells.
				If m_oExcelApp.ActiveWorkbook Is Nothing Then
					m_oMyWorkBook = Nothing
					m_oMySheet = Nothing
				Else
					m_oExcelApp.DisplayAlerts = bDisplayAlerts
					m_oExcelApp.Interactive = bInteractive
					m_oExcelApp.Visible = bVisible
					Me.m_oMyWorkBook = m_oExcelApp.ActiveWorkbook
					Me.m_oMySheet = Me.m_oMyWorkBook.ActiveSheet
				End If

				Return (1)
			ElseIf UBound(aExcelProcesses) >= 1 Then
				' GetObject is called once per process and only the last result is kept in
				' m_oExcelApp.
				For Each oExcelProcess In aExcelProcesses
					m_oExcelApp = GetObject(, "Excel.Application")
					m_oExcelApp.Visible = True
				Next

				m_oExcelApp.DisplayAlerts = bDisplayAlerts
				m_oExcelApp.Interactive = bInteractive
				m_oExcelApp.Visible = bVisible


				If m_oExcelApp.ActiveWorkbook Is Nothing Then
					AddWorkbook()
				End If
				Me.m_oMyWorkBook = m_oExcelApp.ActiveWorkbook
				Me.m_oMySheet = Me.m_oMyWorkBook.ActiveSheet
				' For example three Excel processes give UBound 2 and a result of 3.
				Return (UBound(aExcelProcesses) + 1)
			End If

		Catch oProcessException
			clsError.FormatErrorText(oProcessException, "")
			Return (0)
		End Try

	End Function
	Public Property ExcelApp() As Object
		Get
			Return m_oExcelApp
		End Get
		Set(ByVal Value As Object)
			m_oExcelApp = Value
		End Set
	End Property
	Public Property MyWorkBook() As Object
		Get
			Return m_oMyWorkBook
		End Get
		Set(ByVal Value As Object)
			' Value is an index into Workbooks (a workbook name or a number), not a workbook
			' object.
			m_oMyWorkBook = m_oExcelApp.Workbooks(Value)
		End Set
	End Property
	Public Property MySheet() As Object
		Get
			Return m_oMySheet
		End Get
		Set(ByVal Value As Object)
			' Value indexes the sheets of the current workbook, so MyWorkBook has to be set first.
			m_oMySheet = m_oMyWorkBook.Sheets(Value)
		End Set
	End Property
	Public WriteOnly Property DisplayAlerts()
		Set(ByVal Value)
			' Errors are swallowed, including the one raised when no application is connected yet,
			' so setting this never fails for the caller.
			Try
				m_oExcelApp.DisplayAlerts = Value
			Catch oAlertException As Exception
			End Try
		End Set
	End Property
	Public WriteOnly Property ScreenUpdating()
		Set(ByVal Value)
			Try
				m_oExcelApp.ScreenUpdating = Value
			Catch oAlertException As Exception
			End Try
		End Set
	End Property
	Public Function AddWorkbook() As Boolean
		Try
			' The new workbook becomes the current one and its active sheet becomes the current
			' sheet; a failed Add raises, is reported through clsError and gives False.
			m_oMyWorkBook = m_oExcelApp.Workbooks.Add
			m_oMySheet = m_oMyWorkBook.ActiveSheet
			If m_oMyWorkBook Is Nothing Then
				Return (False)
			Else
				Return (True)
			End If
		Catch ex As Exception
			clsError.FormatErrorText(ex, "")
			Return (False)
		End Try
	End Function
	Public Function AddSheet(ByVal sSheetName As String) As Object
		Try
			' The new sheet goes before the first worksheet, so it becomes the first tab. It
			' becomes the current sheet before the rename, so if renaming fails (for example to a
			' name already in use) the current sheet is still the new one under Excel's default
			' name, and that sheet is returned.
			AddSheet = m_oMyWorkBook.Sheets.Add(Before:=m_oMyWorkBook.Worksheets(1))
			m_oMySheet = AddSheet
			AddSheet.Name = sSheetName.Trim
		Catch oAddSheetException As Exception
			clsError.FormatErrorText(oAddSheetException, "")
		End Try
	End Function
	Public Sub PrintSheetName(ByVal sSheetName As String)
		Try
			' The named sheet is activated before printing, which changes the workbook's active
			' sheet but not m_oMySheet.
			m_oMyWorkBook.Sheets(sSheetName).Activate()
			m_oMyWorkBook.ActiveSheet.PrintOut()
		Catch oPrintError As Exception
			clsError.FormatErrorText(oPrintError, "")
		End Try
	End Sub
#End Region

	Public Function StartExcel(ByVal bDisplayAlerts As Boolean, ByVal bInteractive As Boolean, ByVal bVisible As Boolean) As Boolean
		Dim oStartExcelException As Exception
		Try
			' CreateObject always starts a separate instance rather than attaching to a running
			' one.
			m_oExcelApp = CreateObject("Excel.Application")
			If m_oExcelApp Is Nothing Then
				Return (False)
			Else
				m_oExcelApp.DisplayAlerts = bDisplayAlerts
				m_oExcelApp.Interactive = bInteractive
				m_oExcelApp.Visible = bVisible

				Me.m_oMyWorkBook = m_oExcelApp.ActiveWorkbook

				' When the instance has no workbook one is added and the window caption is set to
				' a fresh upper-case GUID; CloseTHISExcelSession later passes that caption to
				' FindWindow to find this instance's window.
				If Me.m_oMyWorkBook Is Nothing Then
					m_oExcelApp.workbooks.add
					m_oExcelApp.Caption = System.Guid.NewGuid.ToString().ToUpper
					Me.m_oMyWorkBook = m_oExcelApp.ActiveWorkbook
				End If

				Me.m_oMySheet = Me.m_oMyWorkBook.ActiveSheet

				Return (True)
			End If
		Catch oStartExcelException
			clsError.FormatErrorText(oStartExcelException, "")
			Return (False)
		End Try
	End Function
	Public Function QuitExcel() As Boolean
		Try
			' Having no application counts as success; the fields are not cleared, so Dispose is
			' still needed to release them.
			If m_oExcelApp Is Nothing Then
				Return (True)
			Else
				m_oExcelApp.Quit()
				Return (True)
			End If
		Catch oQuitException As System.Exception

			Return (False)
		End Try
	End Function
	Public Function OpenWorkbook(ByVal sFileName As String, Optional ByVal bUpdateLinks As Boolean = False, Optional ByVal bReadOnly As Boolean = False, Optional ByVal sFormat As String = "", Optional ByVal sPassword As String = "", Optional ByVal sWriteResPassword As String = "", Optional ByVal bIgnoreReadOnlyRecommended As Boolean = True) As Boolean
		Try
			' An empty format is left out, so Excel uses its own.
			Me.m_oMyWorkBook = m_oExcelApp.Workbooks.Open(sFileName, UpdateLinks:=bUpdateLinks, ReadOnly:=bReadOnly, Format:=IIf(sFormat = "", System.Type.Missing, sFormat), Password:=sPassword, WriteResPassword:=sWriteResPassword, IgnoreReadOnlyRecommended:=bIgnoreReadOnlyRecommended)
			If m_oMyWorkBook Is Nothing Then
				Return (False)
			Else
				Return (True)
			End If
		Catch oOpenWorkbookException As System.Exception
			' Unlike the other methods, an open failure is shown to the user in a message box
			' instead of going to clsError.
			MsgBox(oOpenWorkbookException.Message, MsgBoxStyle.Critical, "")
			Return (False)
		End Try
	End Function
	Public Function GetWorkbookAndActiveSheet(Optional ByRef sOpenedWorkBookName As String = "") As Boolean
		Try
			' The workbook is cleared first, so a failed lookup leaves no stale workbook behind.
			' An empty name takes the active workbook; a name that is not open makes Workbooks
			' raise, and with no active workbook the ActiveSheet read raises; both give False.
			Me.m_oMyWorkBook = Nothing
			If sOpenedWorkBookName <> "" Then
				Me.m_oMyWorkBook = m_oExcelApp.Workbooks(sOpenedWorkBookName)
			Else
				Me.m_oMyWorkBook = m_oExcelApp.ActiveWorkbook
			End If
			Me.m_oMySheet = Me.m_oMyWorkBook.ActiveSheet
			If m_oMyWorkBook Is Nothing Then
				Return (False)
			Else
				Return (True)
			End If
		Catch oWorkbookException As System.Exception
			Return (False)
		End Try
	End Function
#Region " Enumerations "
	''' <summary>
	''' Collects the open workbooks of the current application into an array that always ends with
	''' one spare slot, which the last ReDim removes.
	''' </summary>
	Public Function GetAllWorkbooks() As Object()
		Dim oWorkbook As Object
		Dim aWorkbookList(0) As Object
		If Not m_oExcelApp Is Nothing Then
			For Each oWorkbook In m_oExcelApp.Workbooks
				' The current spare slot is filled and a new spare one added. With two workbooks
				' the array goes [wb1, spare] then [wb1, wb2, spare], and the final trim leaves
				' two items.
				aWorkbookList(UBound(aWorkbookList)) = oWorkbook
				ReDim Preserve aWorkbookList(UBound(aWorkbookList) + 1)
			Next
		End If

		' With no application or no workbooks this trims the one-slot array to upper bound -1,
		' giving an empty array.
		ReDim Preserve aWorkbookList(UBound(aWorkbookList) - 1)
		GetAllWorkbooks = aWorkbookList
	End Function
	Public Function IsFileOpen_SetWorkbook(ByVal sFileName As String) As Boolean
		Dim oWorkbook As Object
		' Only the file name is compared, so a path in another folder still matches an open
		' workbook of the same name; the first match becomes the current workbook, and the current
		' sheet is left unchanged.
		sFileName = Path.GetFileName(sFileName)
		If Not m_oExcelApp Is Nothing Then
			For Each oWorkbook In m_oExcelApp.Workbooks
				If sFileName = oWorkbook.Name Then
					m_oMyWorkBook = oWorkbook
					Return (True)
				End If
			Next
		End If
		Return (False)
	End Function
	Public Function GetAllSheets() As Object()
		Dim oSheet As Object
		Dim aSheetList(0) As Object
		' Uses the same spare-slot growth as GetAllWorkbooks; Sheets also holds chart sheets. The
		' current workbook must be set, as nothing here checks for it.
		For Each oSheet In Me.m_oMyWorkBook.Sheets
			aSheetList(UBound(aSheetList)) = oSheet
			ReDim Preserve aSheetList(UBound(aSheetList) + 1)
		Next
		ReDim Preserve aSheetList(UBound(aSheetList) - 1)
		Return (aSheetList)
	End Function
	Public Function SetMySheetByNameOrNumber(ByRef sSheetName As String) As Boolean
		m_oMySheet = Nothing
		' An empty name selects the active sheet. There is no Try here, so an unknown name raises
		' to the caller.
		If sSheetName <> "" Then
			Me.m_oMySheet = Me.m_oMyWorkBook.Sheets(sSheetName)
		Else
			Me.m_oMySheet = Me.m_oMyWorkBook.ActiveSheet
		End If
		If m_oMySheet Is Nothing Then
			Return (False)
		Else
			Return (True)
		End If
	End Function
	Public Function SetMySheetByNameOrNumber(ByVal iSheetNumber As Integer) As Boolean
		m_oMySheet = Nothing
		' Zero or a negative number selects the active sheet; a number beyond the last sheet
		' raises to the caller.
		If iSheetNumber > 0 Then
			Me.m_oMySheet = Me.m_oMyWorkBook.Sheets(iSheetNumber)
		Else
			Me.m_oMySheet = Me.m_oMyWorkBook.ActiveSheet
		End If
		If m_oMySheet Is Nothing Then
			Return (False)
		Else
			Return (True)
		End If
	End Function
	Public Function GetSheet(Optional ByRef iSheetNumber As Short = 0, Optional ByRef sSheetName As String = "") As Boolean
		Try
			Me.m_oMySheet = Nothing
			' A positive number wins over the name; with neither, the active sheet is used. Any
			' lookup failure returns False with the current sheet left as Nothing.
			If iSheetNumber > 0 Then
				Me.m_oMySheet = Me.m_oMyWorkBook.Sheets(iSheetNumber)
			Else
				If sSheetName <> "" Then
					Me.m_oMySheet = Me.m_oMyWorkBook.Sheets(sSheetName)
				Else
					Me.m_oMySheet = Me.m_oMyWorkBook.ActiveSheet
				End If
			End If
			If m_oMySheet Is Nothing Then
				Return (False)
			Else
				Return (True)
			End If
		Catch oWorkbookException As System.Exception
			Return (False)
		End Try
	End Function
	Public Function ReadColumn(ByRef sColumn As String, ByRef sValuesRead() As String, Optional ByRef iStartAtRow As Integer = 0, Optional ByRef iLastRowNumber As Integer = 0) As Boolean
		If Me.m_oMySheet Is Nothing = False Then
			' Rows are 1-based, so a start of 0 or less becomes 1. iStartAtRow and iLastRowNumber
			' are ByRef, so the caller sees both adjusted values.
			If iStartAtRow < 1 Then iStartAtRow = 1

			Try
				If iLastRowNumber < 1 Then
					' Reading UsedRange first makes Excel update the last-cell position that
					' SpecialCells(xlLastCell) reports below. A last row above 0 from the caller
					' skips this search.
					Me.m_oExcelApp.Workbooks(Me.m_oMyWorkBook.Name).Worksheets(Me.m_oMySheet.Name).UsedRange
					' The row found here is written back to the caller through ByRef.
					iLastRowNumber = Me.m_oMySheet.Cells.SpecialCells(xlLastCell).Row
				End If
			Catch oNoCellFound As Exception
				MsgBox("Error: cannot read Excel file. Please make sure the sheet is not protected!")
			End Try

			' The array is sized by last row number so that an index equals its row number; index
			' 0 and rows before the start stay Nothing. If the search failed the last row stays 0,
			' the array gets one slot and the loop reads nothing.
			ReDim sValuesRead(iLastRowNumber)
			If IsNumeric(sColumn) Then
				' A numeric column such as "3" becomes "C", and because sColumn is ByRef the
				' caller's variable is changed too.
				sColumn = ColumnLetter(sColumn)
			End If
			For iRow = iStartAtRow To sValuesRead.Length - 1
				sValuesRead(iRow) = Me.m_oMySheet.Range(sColumn & iRow).Value2
				' Empty cells give Nothing from Value2 and are stored as "", so every row read
				' holds a string.
				If sValuesRead(iRow) Is Nothing Then
					sValuesRead(iRow) = ""
				End If
			Next
			ReadColumn = True
		End If
	End Function

	Public Function ReadColumn(ByRef sColumn As String, ByRef dtValuesRead As System.Data.DataTable, Optional ByRef iStartAtRow As Integer = 0, Optional ByRef iLastRowNumber As Integer = 0) As Boolean
		Dim oRowReaded As System.Data.DataRow

		If Me.m_oMySheet Is Nothing = False Then
			If iStartAtRow < 1 Then iStartAtRow = 1

			Try
				If iLastRowNumber < 1 Then
					Me.m_oExcelApp.Workbooks(Me.m_oMyWorkBook.Name).Worksheets(Me.m_oMySheet.Name).UsedRange
					iLastRowNumber = Me.m_oMySheet.Cells.SpecialCells(xlLastCell).Row
				End If
			Catch oNoCellFound As Exception
				MsgBox("Error: cannot read Excel file. Please make sure the sheet is not protected!")
			End Try

			If IsNumeric(sColumn) Then
				sColumn = ColumnLetter(sColumn)
			End If
			' A missing table is created, and a table with no columns gets one named after the
			' column letter. Each row from the start row to the last row is appended as a new
			' DataRow, so calling this twice on one table doubles its rows.
			If dtValuesRead Is Nothing Then
				dtValuesRead = New System.Data.DataTable
			End If
			If dtValuesRead.Columns.Count = 0 Then dtValuesRead.Columns.Add(sColumn)

			For iRow = iStartAtRow To iLastRowNumber
				oRowReaded = dtValuesRead.Rows.Add()
				oRowReaded(0) = Me.m_oMySheet.Range(sColumn & iRow).Value2
				If oRowReaded(0) Is Nothing Then
					oRowReaded(0) = ""
				End If
			Next
			ReadColumn = True
		End If
	End Function


	Public Function GetLastRow(ByVal sSheetName As String) As Integer
		Try
			' Unlike the sheet-based readers this looks the sheet up by name in the current
			' workbook. Any failure, such as an unknown sheet, gives 1.
			Me.m_oExcelApp.Workbooks(Me.m_oMyWorkBook.Name).Worksheets(sSheetName).UsedRange
			Return (Me.m_oExcelApp.Workbooks(Me.m_oMyWorkBook.Name).Worksheets(sSheetName).Cells.SpecialCells(xlLastCell).Row)
		Catch oNoCellFound As Exception
			GetLastRow = 1
		End Try
	End Function
	Public Function ReadRow(ByRef sRow As String, ByRef sValuesRead() As String, Optional ByRef iStartAtColumn As Integer = 0, Optional ByRef iLastColumnNumber As Integer = 0) As Boolean
		Dim sColumForRow As String
		If Me.m_oMySheet Is Nothing = False Then
			If iStartAtColumn < 1 Then iStartAtColumn = 1

			Try
				If iLastColumnNumber < 1 Then
					Me.m_oExcelApp.Workbooks(Me.m_oMyWorkBook.Name).Worksheets(Me.m_oMySheet.Name).UsedRange
					iLastColumnNumber = Me.m_oMySheet.Cells.SpecialCells(xlLastCell).Column
				End If
			Catch oNoCellFound As Exception
				MsgBox("Error: cannot read Excel file. Please make sure the sheet is not protected and that the selection is not a chart!")
			End Try

			' ReDim Preserve keeps values the caller already had in the array while resizing it to
			' the last column number, so index equals column number.
			ReDim Preserve sValuesRead(iLastColumnNumber)
			For iColumn = iStartAtColumn To sValuesRead.Length - 1
				sColumForRow = ColumnLetter(iColumn)
				' The row number is joined to the column letter to form the address; row "5" with
				' columns 1 to 3 reads A5, B5 and C5.
				sValuesRead(iColumn) = Me.m_oMySheet.Range(sColumForRow & sRow).Value2
				If sValuesRead(iColumn) Is Nothing Then
					sValuesRead(iColumn) = ""
				End If
			Next
			ReadRow = True
		End If
	End Function

	Public Function ReadRow(ByRef sRow As String, ByRef dtValuesRead As System.Data.DataTable, Optional ByRef iStartAtColumn As Integer = 0, Optional ByRef iLastColumnNumber As Integer = 0) As Boolean
		Dim oRowReaded As System.Data.DataRow
		Dim iCellReadCounter As Integer
		Dim sColumForRow As String
		If Me.m_oMySheet Is Nothing = False Then
			If iStartAtColumn < 1 Then iStartAtColumn = 1

			Try
				If iLastColumnNumber < 1 Then
					Me.m_oExcelApp.Workbooks(Me.m_oMyWorkBook.Name).Worksheets(Me.m_oMySheet.Name).UsedRange
					iLastColumnNumber = Me.m_oMySheet.Cells.SpecialCells(xlLastCell).Column
				End If
			Catch oNoCellFound As Exception
				MsgBox("Error: cannot read Excel file. Please make sure the sheet is not protected and that the selection is not a chart!")
			End Try

			Dim i As Integer
			' Columns are created only for an empty table: one per column read, so a start of 2
			' and a last column of 5 give 4 columns. Later calls reuse those columns and each call
			' appends exactly one row, which is how ImportSheetData builds one table from many
			' rows.
			If dtValuesRead.Columns.Count = 0 Then
				For i = 0 To iLastColumnNumber - iStartAtColumn
					dtValuesRead.Columns.Add()
				Next
			End If


			oRowReaded = dtValuesRead.Rows.Add()
			iCellReadCounter = -1
			For iColumn = iStartAtColumn To iLastColumnNumber
				iCellReadCounter += 1
				' Each cell has its own Try, so one failing cell, such as a column past the
				' table's column count, is reported through clsError and the rest of the row is
				' still read.
				Try
					sColumForRow = ColumnLetter(iColumn)
					oRowReaded(iCellReadCounter) = Me.m_oMySheet.Range(sColumForRow & sRow).Value2
					If oRowReaded(iCellReadCounter) Is Nothing Then
						oRowReaded(iCellReadCounter) = ""
					End If
				Catch oReadCellException As Exception
					clsError.FormatErrorText(oReadCellException, "")
				End Try

			Next
			ReadRow = True
		End If
	End Function

	Public Sub ColorInterior(ByRef iRow As Integer, ByRef sColumn As String, ByRef iColor As Short)
		' iColor is an index into the workbook palette (ColorIndex), not an RGB value. A numeric
		' column is turned into its letter and written back through ByRef.
		If IsNumeric(sColumn) Then
			sColumn = ColumnLetter(sColumn)
		End If
		With Me.m_oMySheet.Range(sColumn & iRow).Interior
			.ColorIndex = iColor
			.Pattern = xlSolid
		End With
	End Sub
	Public Sub ColorInterior(ByRef iRow As Integer, ByRef iColumn As Integer, ByRef iColor As Short)
		Dim sColumn As String = ColumnLetter(iColumn)
		With Me.m_oMySheet.Range(sColumn & iRow).Interior
			.ColorIndex = iColor
			.Pattern = xlSolid
		End With
	End Sub
	Public Function ColumnLetter(ByVal ColumnNumber As Integer) As String
		Dim lRemainder As Long
		ColumnLetter = ""
		While ColumnNumber <> 0
			' Bijective base 26 with no zero digit. For 28: remainder 1 + 27 Mod 26 = 2 ("B"),
			' then (28 - 2) \ 26 = 1 gives remainder 1 ("A"), so "AB". For 26: remainder 26 ("Z")
			' and 0 left, so "Z". Zero gives "".
			lRemainder = 1 + (ColumnNumber - 1) Mod 26
			ColumnNumber = (ColumnNumber - lRemainder) \ 26
			ColumnLetter = Chr(64 + lRemainder) & ColumnLetter
		End While
	End Function
	Public Function CommentGetText(ByRef iRow As Integer, ByRef iColumn As Integer) As String
		Dim oCommmentText As Object
		oCommmentText = Me.m_oMySheet.Cells(iRow, iColumn).Comment
		If Not oCommmentText Is Nothing Then
			' A cell without a comment gives "" instead of raising.
			Return (m_oMySheet.Cells(iRow, iColumn).Comment.Text)
		End If
		Return ("")
	End Function
	Public Sub CommentAddReplace(ByRef iRow As Integer, ByRef iColumn As Integer, ByVal sComment As String)
		Dim oCommmentText As Object

		oCommmentText = Me.m_oMySheet.Cells(iRow, iColumn).Comment
		If oCommmentText Is Nothing Then
			oCommmentText = Me.m_oMySheet.Cells(iRow, iColumn).AddComment()
			oCommmentText.Text(Text:=sComment)
		Else
			' An existing comment is deleted and a new one added, not edited in place, so the
			' result is the same whether or not the cell had a comment.
			oCommmentText.Delete()
			oCommmentText = Me.m_oMySheet.Cells(iRow, iColumn).AddComment()
			oCommmentText.Text(Text:=sComment)
		End If
	End Sub
	Public Function SetWorkbookAndSheet(ByVal sOpenedWorkBookName As String, ByVal sSheetName As String) As String
		Try
			Me.m_oMyWorkBook = Nothing
			Me.m_oMySheet = Nothing
			' Both fields are cleared first, so an empty name gives the "not found" messages
			' below. A name that is not open makes the lookup raise, which returns "" instead of a
			' message; callers should test for "OK".
			If sOpenedWorkBookName <> "" Then
				Me.m_oMyWorkBook = m_oExcelApp.Workbooks(sOpenedWorkBookName)
			End If
			If m_oMyWorkBook Is Nothing Then
				Return ("Excel file not found.")
			End If
			If sSheetName <> "" Then
				Me.m_oMySheet = Me.m_oMyWorkBook.Sheets(sSheetName)
			End If
			If m_oMySheet Is Nothing Then
				Return ("Excel sheet not found.")
			End If
			Return ("OK")
		Catch oWorksheetException As System.Exception
			clsError.FormatErrorText(oWorksheetException, "")
			Return ("")
		End Try
	End Function

	Function SaveAs(ByVal sPathAndName As String) As Boolean
		Try

			If m_oMyWorkBook Is Nothing Then
				Return (False)
			End If

			' Saves in Excel's default workbook format (xlNormal) with no passwords and no backup;
			' a missing workbook gives False instead of raising.
			m_oMyWorkBook.SaveAs(Filename:=sPathAndName, FileFormat:=xlNormal, Password:="", WriteResPassword:="", ReadOnlyRecommended:=False, CreateBackup:=False)

			Return (True)

		Catch oSaveException As System.Exception
			clsError.FormatErrorText(oSaveException, "")
			Return (False)
		End Try
	End Function

	Public Function GetDataFromExcel(ByVal a_sFilepath As String, Optional ByVal sSheetName As String = "") As DataSet
		Dim m_dsData As New DataSet
		' Reads the file through the Jet OLE DB provider, independent of the automation fields. If
		' the connection cannot be opened the empty DataSet is returned, and the message goes only
		' to the console.
		Dim oConnection As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & a_sFilepath & ";Extended Properties= Excel 8.0")

		Dim oSheetData As System.Data.OleDb.OleDbDataAdapter
		Try
			oConnection.Open()
		Catch ex As System.Data.OleDb.OleDbException
			Console.WriteLine(ex.Message)
			Return m_dsData
		Catch ex As System.Exception
			Console.WriteLine(ex.Message)
			Return m_dsData
		End Try

		' With no sheet name every table listed in the provider's schema is filled into its own
		' DataTable named as the provider reports it. A table that fails is logged to the console
		' and skipped, so the DataSet may hold fewer tables than the file has sheets.
		If sSheetName = "" Then
			Dim oSchemaTable As System.Data.DataTable
			oSchemaTable = oConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, Nothing)
			If oSchemaTable Is Nothing = False OrElse oSchemaTable.Rows.Count > 0 Then
				For i As Integer = 0 To oSchemaTable.Rows.Count - 1
					Try
						Dim sheetName As String = oSchemaTable.Rows(i).Item("table_name").ToString()
						oSheetData = New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" & sheetName & "]", oConnection)
						oSheetData.Fill(m_dsData, sheetName)
					Catch ex As System.Data.DataException
						Console.WriteLine(ex.Message)
					Catch ex As System.Exception
						Console.WriteLine(ex.Message)
					End Try
				Next
			End If
			oConnection.Close() 'close the connection
			Return m_dsData
		End If

		Try
			'Sheet names cannot contain a closing bracket, so one here could only end the identifier early
			oSheetData = New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" & sSheetName.Replace("]", "") & "$]", oConnection)
			' The query names the sheet with "$" appended, but the resulting DataTable is named by
			' the plain sheet name.
			oSheetData.Fill(m_dsData, sSheetName)
		Catch ex As System.Data.DataException
			Console.WriteLine(ex.Message)
		Catch ex As System.Exception
			Console.WriteLine(ex.Message)
		End Try
		oConnection.Close() 'close the connection
		Return (m_dsData)

	End Function
	Public Function CloseWorkbook(ByVal bSaveChanges As Boolean) As Boolean
		Try
			If m_oMyWorkBook Is Nothing Then
				Return (False)
			End If

			' The workbook field is not cleared after closing, so it still refers to the closed
			' workbook until it is replaced.
			Me.m_oMyWorkBook.Close(SaveChanges:=bSaveChanges)

			Return (True)
		Catch oClosesException As System.Exception
			Return (False)
		End Try
	End Function
	Public Function CloseWorkbook(ByVal sWorkBookName As String, ByVal bSaveChanges As Boolean) As Boolean
		Try
			If m_oMyWorkBook Is Nothing Then
				Return (False)
			End If

			' Closes by file name through the application's Workbooks, but still requires a
			' current workbook to be set, else it returns False.
			m_oExcelApp.Workbooks(Path.GetFileName(sWorkBookName)).Close(SaveChanges:=bSaveChanges)

			Return (True)
		Catch oClosesException As System.Exception
			Return (False)
		End Try
	End Function
	Public Function ExportToExcel(ByVal a_sFilename As String, ByVal a_sData As DataSet, ByVal a_sFileTitle As String, ByRef a_sErrorMessage As String) As Boolean
		Dim bExportToExcel As Boolean
		a_sErrorMessage = String.Empty
		bExportToExcel = False
		Dim dsData As DataSet
		dsData = Nothing
		Dim objApp As Object
		Dim objBook As Object
		Dim objSheet As Object
		Dim objRange As Object
		Dim sRange As String
		Dim eRange As String
		Dim sLastColumn As String

		Try
			dsData = a_sData
			objApp = Nothing
			objBook = Nothing
			objSheet = Nothing
			objRange = Nothing

			Try
				' A separate Excel instance is created just for this export, so the shared fields
				' are never touched. Alerts are off so that SaveAs can overwrite an existing file
				' without a prompt. The steps run in order: create, add a workbook, save to the
				' target path, fill the range, format the header, autofit, set the caption, save,
				' and then the Finally block closes and releases everything.
				objApp = CreateObject("Excel.Application")
				objApp.AlertBeforeOverwriting = False
				objApp.DisplayAlerts = False
				objBook = objApp.Workbooks.Add(System.Type.Missing)
				' The seventh argument is AccessMode. Saving here fixes the target path, so the later
				' Save writes to a_sFilename.
				objBook.SaveAs(a_sFilename, , , , , , xlNoChange, , , , )

				objSheet = objApp.ActiveWorkbook.ActiveSheet
				sRange = "A1"
				' Only the first table of the DataSet is exported. Its column count picks the last
				' column letter, so five columns give "E".
				sLastColumn = ColumnLetter(dsData.Tables(0).Columns.Count)
				' Every column of the table is written. The header adds one row, so 10 data rows of
				' five columns give A1:E11.
				eRange = sLastColumn & (dsData.Tables(0).Rows.Count + 1).ToString

				objRange = objSheet.Range(sRange, eRange)

				' One Value2 assignment of a two-dimensional array writes the whole block in a
				' single call instead of one cell at a time.
				objRange.Value2 = GetData(dsData.Tables(0))
				'Header row in bold and centred
				objSheet.Range("A1", sLastColumn & "1").Font.Bold = True
				objSheet.Range("A1", sLastColumn & "1").HorizontalAlignment = xlCenter

				objSheet.Range(sRange, eRange).EntireColumn.AutoFit()

				If String.IsNullOrEmpty(a_sFileTitle) Then
					objApp.Caption = "untitled"
				Else
					objApp.Caption = a_sFileTitle
				End If


				objBook.Save()

				bExportToExcel = True
			Catch ex As COMException
				' Known COM error codes are turned into readable messages; any other code is
				' reported with its message and number.
				If ex.ErrorCode = -2147221164 Then
					a_sErrorMessage = "Error in export: Please install Microsoft Office (Excel) to use the Export to Excel feature."
				ElseIf ex.ErrorCode = -2146827284 Then
					a_sErrorMessage = "Error in export: Excel allows only 65,536 maximum rows in a sheet."
				Else
					a_sErrorMessage = "Error in export: " & ex.Message & System.Environment.NewLine & " Error: " & ex.ErrorCode.ToString
				End If


			Catch ex As Exception
				a_sErrorMessage = "Error in export: " & ex.Message
			Finally
				' Cleanup runs inside its own Try so that a failure here cannot hide the export
				' result or a message set above. References are released child before parent:
				' range, sheet, book, application.
				Try
					If Not (objBook Is Nothing) Then
						objBook.Close(Nothing, Nothing, Nothing)
					End If
					objApp.Workbooks.Close()
					objApp.Quit()
					If Not (objRange Is Nothing) Then
						Marshal.ReleaseComObject(objRange)
					End If
					If Not (objSheet Is Nothing) Then
						Marshal.ReleaseComObject(objSheet)
					End If
					If Not (objBook Is Nothing) Then
						Marshal.ReleaseComObject(objBook)
					End If
					If Not (objApp Is Nothing) Then
						Marshal.ReleaseComObject(objApp)
					End If
				Catch
				End Try
				objSheet = Nothing
				objBook = Nothing
				objApp = Nothing
				' Collecting and then waiting for finalizers lets any remaining runtime wrappers
				' release their COM references, so the export's Excel process can end.
				System.GC.Collect()
				System.GC.WaitForPendingFinalizers()
			End Try
		Catch ex As Exception
			a_sErrorMessage = "Error in export: " & ex.Message
		End Try
		Return (bExportToExcel)
	End Function

	Private Function GetData(ByVal a_dtData As System.Data.DataTable) As Object(,)
		' The array has one more row than the table: row 0 holds column captions and data row r of
		' the table goes into row r + 1, matching the A1 start of the export range.
		Dim exData(a_dtData.Rows.Count, a_dtData.Columns.Count - 1) As [Object]
		Try
			'Write the Column Names in the first Row of the exData
			For i As Integer = 0 To a_dtData.Columns.Count - 1
				exData(0, i) = a_dtData.Columns(i).Caption
			Next

			Dim dtTemp As Date
			Dim dtText As String = String.Empty

			For i As Integer = 1 To a_dtData.Rows.Count
				For j As Integer = 0 To a_dtData.Columns.Count - 1
					' dtTemp is a Date and dtText stays a String throughout, so GetType on them
					' gives the Date and String types to compare each column's DataType with.
					If a_dtData.Columns(j).DataType Is dtTemp.GetType Then
						If Not a_dtData.Rows(i - 1)(j) Is System.DBNull.Value Then
							' The value is parsed back from its text; if parsing fails TryParse
							' leaves dtTemp at Date.MinValue, and that is written. Dates are
							' written as text in the fixed MM/dd/yy hh:mm tt pattern.
							Date.TryParse(a_dtData.Rows(i - 1)(j).ToString, dtTemp)
							exData(i, j) = dtTemp.ToString("MM/dd/yy hh:mm tt")
						Else
							exData(i, j) = a_dtData.Rows(i - 1)(j)
						End If
					ElseIf a_dtData.Columns(j).DataType Is dtText.GetType Then
						If Not a_dtData.Rows(i - 1)(j) Is System.DBNull.Value Then
							' Carriage returns are removed and line feeds kept. DBNull values in
							' every column type are passed through as they are.
							dtText = a_dtData.Rows(i - 1)(j).ToString.Replace(Chr(13), "")
							exData(i, j) = dtText
						Else
							exData(i, j) = a_dtData.Rows(i - 1)(j)
						End If
					Else
						exData(i, j) = a_dtData.Rows(i - 1)(j)
					End If
				Next
			Next
		Catch ex As Exception
			Console.WriteLine(ex.Message)
		End Try
		Return exData
	End Function


	Public Function CloseAllExcelSessions() As Short
		Dim objProcess As System.Diagnostics.Process
		' Ends every process with this name, not only the instances this class created, and
		' returns how many were killed; a process that cannot be killed is skipped without
		' counting.
		Dim objProcessList As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("Excel")
		CloseAllExcelSessions = 0
		For Each objProcess In objProcessList
			Try
				objProcess.Kill()
				objProcess.Close()
				CloseAllExcelSessions += 1
			Catch oCloserException As Exception
			End Try
		Next
	End Function

	Public Sub CloseTHISExcelSession()
		' Relies on the caption StartExcel assigned being found by FindWindow as a window title;
		' if no window matches, EnsureProcessKilled returns without doing anything.
		EnsureProcessKilled(Nothing, m_oExcelApp.caption)
	End Sub

	Public Sub EnsureProcessKilled(ByVal MainWindowHandle As IntPtr, ByVal Caption As String)
		'Two necessary parameters, one is the windowhandle, and the other the caption
		SetLastError(0)
		' Object.Equals compares the boxed handle values, so a zero handle means "look the window
		' up by caption".
		If Object.Equals(MainWindowHandle, IntPtr.Zero) Then

			MainWindowHandle = FindWindow(Nothing, Caption)

		End If
		If Object.Equals(MainWindowHandle, IntPtr.Zero) Then
			Return
		End If
		Dim processId As Integer
		' The window handle gives the id of the process that owns it, which is then used to reach
		' the process through System.Diagnostics.
		Dim threadId As Integer = GetWindowThreadProcessId(MainWindowHandle, processId)
		If processId = 0 Then
			'This Excel wasn't started with interop services, killing it the hard way.
			If EndTask(MainWindowHandle) = 0 Then
				Throw New ApplicationException("Failed to close.")
			End If
			Return
		End If
		Dim objProcess As Process = Process.GetProcessById(processId)

		' A close request is sent to the main window first; Refresh drops the cached process state
		' so HasExited reflects the current state. HasExited is checked right after the request
		' without waiting, and Kill is used if the process is still running.
		objProcess.CloseMainWindow()

		objProcess.Refresh()

		If objProcess.HasExited Then
		Else
			objProcess.Kill()
		End If
	End Sub
	Public Function ImportSheetData(ByVal sFilePathAndName As String, ByVal iSheetNumber As Integer) As System.Data.DataTable

		Dim bFileWasOpen As Boolean
		Dim dtTableToReturn As New System.Data.DataTable

		' A workbook that is already open is reused and left open afterwards; otherwise the file
		' is opened read-only here and closed again without saving at the end. Nothing is returned
		' only when that open fails.
		If IsFileOpen_SetWorkbook(sFilePathAndName) = True Then
			bFileWasOpen = True
		Else
			bFileWasOpen = False
		End If

		If bFileWasOpen = False AndAlso OpenWorkbook(sFilePathAndName, False, True) = False Then
			Return (Nothing)
		Else
			' Excel is hidden and made non-interactive while reading, and afterwards Interactive,
			' Visible and DisplayAlerts are all set to True whatever they were before.
			m_oExcelApp.interactive = False
			Me.DisplayAlerts = False
			m_oExcelApp.visible = False
			Dim iLastRow As Integer

			' A sheet number past the last sheet reads no rows.
			If GetSheet(iSheetNumber) Then iLastRow = GetLastRow(m_oMySheet.Name)
			' Each sheet row is appended as one DataRow starting at column 1; the last column is
			' found again on each call because none is passed. The integer row number is turned
			' into the text ReadRow expects for its address.
			For iRowToRead = 1 To iLastRow
				ReadRow(iRowToRead, dtTableToReturn, 1)
			Next
			If bFileWasOpen = False Then
				CloseWorkbook(False)
			End If
			Me.DisplayAlerts = True
			m_oExcelApp.interactive = True
			m_oExcelApp.visible = True
			Return (dtTableToReturn)
		End If
	End Function
	Sub AutoFitMergedCellRowHeight(ByVal sRange As String)
		Try

			Dim fRunningWidth As Single
			Dim fCurrentRowHeight As Single, fCurrentColWidth As Single
			Dim vCell As Object

			Dim fFinalRow As Single

			Dim oRange As Object
			oRange = m_oMySheet.Range(sRange)

			If oRange.MergeCells Then
				With oRange.Cells(1, 1).MergeArea
					' Excel's row autofit does not size merged cells, so only a merge that is one
					' row high with wrapped text is handled: the cells are unmerged, the first
					' column is widened to the merged width, the row is autofitted, and then width
					' and merge are restored.
					If (.Rows.Count = 1) And (.WrapText = True) Then
						'Get the current dimensions of the merged range
						fCurrentRowHeight = .RowHeight
						fCurrentColWidth = oRange.ColumnWidth

						'Add up the widths of all cells in the merged range
						For Each vCell In oRange.cells

							' Sums the widths of the cells in the given range; for example widths
							' 10, 12 and 8 give a temporary first-column width of 30.
							fRunningWidth = vCell.ColumnWidth + fRunningWidth
						Next
						'unmerge the cells and set the width of the first column
						.MergeCells = False

						.Cells(1).ColumnWidth = fRunningWidth

						'Allow the row to adjust for the Autofit WIDTH of the single column
						.EntireRow.AutoFit

						'Get the new, natural height of this row for a single column
						fFinalRow = .RowHeight

						'set the width of this column back to the merged width
						.Cells(1).ColumnWidth = fCurrentColWidth

						'Re-merge the cells.
						.MergeCells = True

						'calc the new height to fit this cell's text
						.RowHeight = IIf(fCurrentRowHeight > fFinalRow, fCurrentRowHeight, fFinalRow)

					End If
				End With
			End If
		Catch oAutoFitException As Exception
			clsError.FormatErrorText(oAutoFitException, "")
		End Try

	End Sub

	Sub SetColumnWidthMM(ColNo As Long, mmWidth As Integer)

		Dim ColWidthPoints As Single

		' The upper bound keeps ColNo + 1 at most 256, so the next column used to measure the edge
		' stays within the sheet.
		If ColNo < 1 Or ColNo > 255 Then Exit Sub

		m_oExcelApp.ScreenUpdating = False
		' Millimetres become centimetres, then points: 35 mm is 3.5 cm, about 99.2 points.
		ColWidthPoints = m_oExcelApp.CentimetersToPoints(mmWidth / 10)
		' ColumnWidth is in character units while Left is in points, so the width is nudged by 0.1
		' until the gap to the next column's left edge is within 0.1 points of the target, first
		' shrinking and then growing. Screen updating is off during these steps and turned back on
		' afterwards.
		Do While m_oMySheet.Columns(ColNo + 1).Left - m_oMySheet.Columns(ColNo).Left - 0.1 > ColWidthPoints
			m_oMySheet.Columns(ColNo).ColumnWidth = m_oMySheet.Columns(ColNo).ColumnWidth - 0.1
		Loop
		Do While m_oMySheet.Columns(ColNo + 1).Left - m_oMySheet.Columns(ColNo).Left + 0.1 < ColWidthPoints
			m_oMySheet.Columns(ColNo).ColumnWidth = m_oMySheet.Columns(ColNo).ColumnWidth + 0.1
		Loop
		m_oExcelApp.ScreenUpdating = True

	End Sub

	Sub SetRowHeightMM(RowNo As Long, mmHeight As Integer)


		' RowHeight is already in points, so one assignment is enough, unlike the stepwise column
		' width.
		If RowNo < 1 Or RowNo > 65536 Then Exit Sub
		m_oMySheet.Rows(RowNo).RowHeight = m_oExcelApp.CentimetersToPoints(mmHeight / 10)

	End Sub

	Public Sub ChangeWidthAndHeight()
		' Sets column C and row 3 of the current sheet to 35 millimetres each.
		SetColumnWidthMM(3, 35)
		SetRowHeightMM(3, 35)
	End Sub

#End Region
	Public Sub Dispose()

		' Collecting twice and waiting for finalizers lets the temporary wrappers left by
		' late-bound calls release their references before the three main references are released
		' below.
		System.GC.Collect()
		System.GC.WaitForPendingFinalizers()
		System.GC.Collect()
		System.GC.WaitForPendingFinalizers()

		' Sheet, workbook and application are released child before parent, where they are COM objects.
		If m_oMySheet Is Nothing = False AndAlso Marshal.IsComObject(m_oMySheet) Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(m_oMySheet)
		End If

		If m_oMyWorkBook Is Nothing = False AndAlso Marshal.IsComObject(m_oMyWorkBook) Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(m_oMyWorkBook)
		End If
		If Not m_oExcelApp Is Nothing AndAlso Marshal.IsComObject(m_oExcelApp) Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(m_oExcelApp)
		End If

		' Releasing references does not close Excel; QuitExcel does that. After this the class
		' needs a new ConnectToExcel or StartExcel before use.
		m_oExcelApp = Nothing
		m_oMyWorkBook = Nothing
		m_oMySheet = Nothing

		System.GC.Collect()
	End Sub
	Private Sub loadExcel()
		' Creates a new visible instance but sets no workbook or sheet; a Nothing result is turned
		' into an exception.
		Me.m_oExcelApp = CreateObject("Excel.Application")
		If m_oExcelApp Is Nothing Then
			Throw New Exception("The Excel libarary could not be loaded. You may an incorrect version of Excel installed. Please consult your system administrator. The instantiation failed without an exception.")
		Else
			Me.m_oExcelApp.visible = True
		End If
	End Sub

	Dim workbooks As Object

	Public Sub test1()
		' Reads the application's Workbooks property by reflection; InvokeMember with GetProperty
		' reaches the COM object through its IDispatch interface.
		Me.workbooks = Me.m_oExcelApp.GetType().InvokeMember("Workbooks", Reflection.BindingFlags.Public Or Reflection.BindingFlags.GetProperty, Nothing, Me.m_oExcelApp, Nothing)
	End Sub

	Private Function getRange(ByRef rangeString As String, ByVal worksheet As Object) As Object
		Dim theRange As Object = Nothing
		' The address string is passed as the single argument of the Range property, so "B7"
		' returns that cell.
		theRange = worksheet.GetType().InvokeMember("Range", Reflection.BindingFlags.Public Or Reflection.BindingFlags.GetProperty, Nothing, worksheet, New Object() {rangeString})
		Return theRange
	End Function
	' Extracts the CellValue of a Column Row Coordinate in a given worksheet
	' returns a String.
	Private Function getCellValString(ByRef sColumnLetter As String, ByRef rowNum As Integer, ByVal workSheet As Object) As String
		Dim singleCell As Object = Nothing

		' The column letter and row number are joined into one address, such as "B" and 7 giving
		' "B7", and the cell text is trimmed.
		singleCell = Me.getRange(sColumnLetter + rowNum.ToString, workSheet)
		Return Me.cellToString(singleCell).Trim()
	End Function

	'cellToString(): extracts the Cell's value from a singlecell object and returns a string
	' singleCell holds the cell
	Private Function cellToString(ByVal singleCell As Object) As String
		Dim cellValue As Object = Nothing

		' Reads Value rather than Value2, so a date cell comes back as a Date and is turned into
		' text by ToString; an empty cell gives String.Empty.
		cellValue = singleCell.GetType().InvokeMember("Value", Reflection.BindingFlags.Public Or Reflection.BindingFlags.GetProperty, Nothing, singleCell, Nothing)

		If Not cellValue Is Nothing Then
			Return cellValue.ToString()
		Else
			Return String.Empty
		End If
	End Function

End Class
