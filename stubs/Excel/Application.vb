' Stand-in for Microsoft Excel's automation objects (ProgId "Excel.Application"), for machines
' without Excel. It is not Excel: it computes, draws and prints nothing. It behaves as one running
' Excel: every Application object in the process shares the same open workbooks. It holds the
' values written to cells and the formatting properties as given, and SaveAs writes a workbook's
' values to a plain text file that Workbooks.Open reads back: one "sheet<TAB>name" line a sheet,
' then one "row<TAB>column<TAB>value" line a cell, tabs, line breaks and backslashes escaped.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

<ProgId("Excel.Application")>
Public Class Application
    Private ReadOnly m_oWorkbooks As Workbooks
    Private m_oActiveWorkbook As Workbook

    Public Sub New()
        m_oWorkbooks = New Workbooks(Me)
    End Sub

    Public Property Visible As Boolean
    Public Property DisplayAlerts As Boolean = True
    Public Property Interactive As Boolean = True
    Public Property ScreenUpdating As Boolean = True
    Public Property AlertBeforeOverwriting As Boolean = True
    Public Property Caption As String = "Microsoft Excel"

    ''' <summary>
    ''' The workbook this Application object last added, opened or activated, while it is open.
    ''' </summary>
    Public ReadOnly Property ActiveWorkbook As Workbook
        Get
            If m_oActiveWorkbook IsNot Nothing AndAlso m_oWorkbooks.Contains(m_oActiveWorkbook) Then Return m_oActiveWorkbook
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Workbooks As Workbooks
        Get
            Return m_oWorkbooks
        End Get
    End Property

    Friend Sub Activate(ByVal oWorkbook As Workbook)
        m_oActiveWorkbook = oWorkbook
    End Sub

    Public Function CentimetersToPoints(ByVal Centimeters As Double) As Double
        Return Centimeters * 72 / 2.54
    End Function

    ''' <summary>
    ''' Quit does nothing here, so the shared open workbooks stay open; in Excel, Quit ends the
    ''' application and closes its workbooks.
    ''' </summary>
    Public Sub Quit()
    End Sub
End Class

''' <summary>
''' The open workbooks of the one running Excel, seen through one Application object.
''' </summary>
Public Class Workbooks
    Implements IEnumerable

    Private Shared ReadOnly m_oList As New List(Of Workbook)
    Private Shared m_iLastBook As Integer
    Private ReadOnly m_oOwner As Application

    Public Sub New(ByVal oOwner As Application)
        m_oOwner = oOwner
    End Sub

    ''' <summary>
    ''' A number counts from 1; a text is a workbook name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Workbook
        Get
            SyncLock m_oList
                If TypeOf Index Is String Then
                    Dim oFound As Workbook = m_oList.Find(Function(oBook) String.Equals(oBook.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If oFound Is Nothing Then Throw New COMException("Subscript out of range: " & CStr(Index))
                    Return oFound
                End If
                ' An index outside 1 to Count raises the list's ArgumentOutOfRangeException here,
                ' whereas Excel raises a COMException for "Subscript out of range".
                Return m_oList(CInt(Index) - 1)
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            SyncLock m_oList
                Return m_oList.Count
            End SyncLock
        End Get
    End Property

    Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
        Dim oBook As Workbook
        SyncLock m_oList
            m_iLastBook += 1
            ' Template is ignored and every new workbook gets one blank sheet; Excel builds the
            ' new workbook from the template or file that is passed.
            oBook = New Workbook("Book" & m_iLastBook, "")
            oBook.Sheets.Add()
            m_oList.Add(oBook)
        End SyncLock
        m_oOwner.Activate(oBook)
        Return oBook
    End Function

    ''' <summary>
    ''' Reads a workbook that SaveAs wrote, read-only when asked; a workbook that is open already is
    ''' returned as it is. Links, formats and passwords play no part here.
    ''' </summary>
    Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Format As Object = Nothing,
                         Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal IgnoreReadOnlyRecommended As Object = Nothing) As Workbook
        Dim sFullName As String = Path.GetFullPath(Filename)
        Dim oBook As Workbook
        SyncLock m_oList
            ' Workbooks match only on the exact full path, so two files with the same name in
            ' different folders can both be open here; Excel refuses to open a second workbook
            ' with the same name.
            oBook = m_oList.Find(Function(oOpen) oOpen.FullName = sFullName)
            If oBook Is Nothing Then
                If Not File.Exists(sFullName) Then Throw New COMException("'" & Filename & "' could not be found.")
                oBook = New Workbook(Path.GetFileName(sFullName), Path.GetDirectoryName(sFullName))
                oBook.Load(sFullName)
                oBook.ReadOnly = TypeOf [ReadOnly] Is Boolean AndAlso CBool([ReadOnly])
                m_oList.Add(oBook)
            End If
        End SyncLock
        m_oOwner.Activate(oBook)
        Return oBook
    End Function

    ''' <summary>
    ''' This closes every workbook without saving and never asks, even with DisplayAlerts on; Excel
    ''' prompts to save changes in that case.
    ''' </summary>
    Public Sub Close()
        SyncLock m_oList
            m_oList.Clear()
        End SyncLock
    End Sub

    Friend Function Contains(ByVal oBook As Workbook) As Boolean
        SyncLock m_oList
            Return m_oList.Contains(oBook)
        End SyncLock
    End Function

    Friend Shared Sub Remove(ByVal oBook As Workbook)
        SyncLock m_oList
            m_oList.Remove(oBook)
        End SyncLock
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        SyncLock m_oList
            Return m_oList.ToArray().GetEnumerator()
        End SyncLock
    End Function
End Class

Public Class Workbook
    Private m_oActiveSheet As Worksheet

    Public Property Name As String
    Public Property Path As String
    Public Property [ReadOnly] As Boolean
    Public ReadOnly Property Sheets As Sheets

    Public Sub New(ByVal sName As String, ByVal sPath As String)
        Name = sName
        Path = sPath
        Sheets = New Sheets(Me)
    End Sub

    Public ReadOnly Property FullName As String
        Get
            If Path = "" Then Return Name
            Return IO.Path.Combine(Path, Name)
        End Get
    End Property

    Public ReadOnly Property Worksheets As Sheets
        Get
            Return Sheets
        End Get
    End Property

    Public Property ActiveSheet As Worksheet
        Get
            If m_oActiveSheet Is Nothing AndAlso Sheets.Count > 0 Then m_oActiveSheet = Sheets(1)
            Return m_oActiveSheet
        End Get
        Friend Set(ByVal value As Worksheet)
            m_oActiveSheet = value
        End Set
    End Property

    Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing,
                      Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing,
                      Optional ByVal AccessMode As Object = Nothing, Optional ByVal ConflictResolution As Object = Nothing, Optional ByVal AddToMru As Object = Nothing,
                      Optional ByVal TextCodepage As Object = Nothing, Optional ByVal TextVisualLayout As Object = Nothing)
        ' FileFormat, the passwords and the other options are ignored, so every file gets the tab
        ' text format. With no Filename, CStr gives an empty path that GetFullPath rejects. Excel
        ' writes the chosen format, and with no name it saves under a default one.
        Dim sFullName As String = IO.Path.GetFullPath(CStr(Filename))
        Dim oText As New Text.StringBuilder
        For Each oSheet As Worksheet In Sheets
            oText.AppendLine("sheet" & vbTab & Escape(oSheet.Name))
            For Each oCell As KeyValuePair(Of Point, Object) In oSheet.Values
                oText.AppendLine(oCell.Key.Y & vbTab & oCell.Key.X & vbTab & Escape(oCell.Value.ToString))
            Next
        Next
        ' An existing file is overwritten without asking, whatever DisplayAlerts or
        ' AlertBeforeOverwriting say; Excel asks first when alerts are on.
        File.WriteAllText(sFullName, oText.ToString)
        Name = IO.Path.GetFileName(sFullName)
        Path = IO.Path.GetDirectoryName(sFullName)
    End Sub

    Public Sub Save()
        ' ReadOnly is not checked, so a read-only workbook is saved over its file, which Excel
        ' refuses to do. A workbook that was never saved has no folder, so it is written to the
        ' current directory under its name.
        SaveAs(FullName)
    End Sub

    Friend Sub Load(ByVal sFullName As String)
        Dim oSheet As Worksheet = Nothing
        For Each sLine As String In File.ReadAllLines(sFullName)
            Dim sParts() As String = sLine.Split(CChar(vbTab))
            If sParts(0) = "sheet" Then
                oSheet = Sheets.Add(After:=If(Sheets.Count > 0, Sheets(Sheets.Count), Nothing))
                oSheet.Name = Unescape(sParts(1))
            ElseIf sParts.Length = 3 Then
                ' Each value comes back as a String, because SaveAs wrote ToString text; Excel
                ' keeps numbers and dates as they were.
                oSheet.Cells(CInt(sParts(0)), CInt(sParts(1))).Value2 = Unescape(sParts(2))
            End If
        Next
        m_oActiveSheet = Nothing
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing)
        ' Filename is ignored, and without SaveChanges True nothing is saved and no prompt is
        ' shown; Excel saves under Filename when one is given, and with alerts on it asks about
        ' unsaved changes.
        If TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) AndAlso Path <> "" Then Save()
        Workbooks.Remove(Me)
    End Sub

    Private Shared Function Escape(ByVal sText As String) As String
        Return sText.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Private Shared Function Unescape(ByVal sText As String) As String
        Return Regex.Replace(sText, "\\(.)", Function(oMatch) If(oMatch.Groups(1).Value = "t", vbTab, If(oMatch.Groups(1).Value = "r", vbCr, If(oMatch.Groups(1).Value = "n", vbLf, oMatch.Groups(1).Value))))
    End Function
End Class

Public Class Sheets
    Implements IEnumerable

    Private ReadOnly m_oBook As Workbook
    Private ReadOnly m_oList As New List(Of Worksheet)

    Public Sub New(ByVal oBook As Workbook)
        m_oBook = oBook
    End Sub

    ''' <summary>
    ''' A number counts from 1; a text is a sheet name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
        Get
            If TypeOf Index Is String Then
                Dim oFound As Worksheet = m_oList.Find(Function(oSheet) String.Equals(oSheet.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If oFound Is Nothing Then Throw New COMException("Subscript out of range: " & CStr(Index))
                Return oFound
            End If
            If CInt(Index) < 1 OrElse CInt(Index) > m_oList.Count Then Throw New COMException("Subscript out of range: " & CStr(Index))
            Return m_oList(CInt(Index) - 1)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return m_oList.Count
        End Get
    End Property

    ''' <summary>
    ''' The new sheet goes before Before, after After, or else before the active sheet, and becomes
    ''' the active sheet.
    ''' </summary>
    Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing) As Worksheet
        Dim iNumber As Integer = m_oList.Count + 1
        While m_oList.Exists(Function(oSheet) oSheet.Name = "Sheet" & iNumber)
            iNumber += 1
        End While
        Dim oNew As New Worksheet(m_oBook, "Sheet" & iNumber)
        If Before IsNot Nothing Then
            m_oList.Insert(m_oList.IndexOf(CType(Before, Worksheet)), oNew)
        ElseIf After IsNot Nothing Then
            m_oList.Insert(m_oList.IndexOf(CType(After, Worksheet)) + 1, oNew)
        ElseIf m_oList.Count > 0 Then
            m_oList.Insert(m_oList.IndexOf(m_oBook.ActiveSheet), oNew)
        Else
            m_oList.Add(oNew)
        End If
        m_oBook.ActiveSheet = oNew
        Return oNew
    End Function

    Friend Function Exists(ByVal sName As String, ByVal oExcept As Worksheet) As Boolean
        Return m_oList.Exists(Function(oSheet) oSheet IsNot oExcept AndAlso String.Equals(oSheet.Name, sName, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_oList.GetEnumerator()
    End Function
End Class

Public Class Worksheet
    Private m_sName As String
    Private ReadOnly m_oBook As Workbook
    ''' <summary>
    ''' Cell values by (X = column, Y = row).
    ''' </summary>
    Friend ReadOnly Values As New SortedDictionary(Of Point, Object)(New CellOrder)
    ''' <summary>
    ''' Formatting properties as given, by range address and property name.
    ''' </summary>
    Friend ReadOnly Formats As New Dictionary(Of String, Object)
    Friend ReadOnly Comments As New Dictionary(Of Point, Comment)

    Public Sub New(ByVal oBook As Workbook, ByVal sName As String)
        m_oBook = oBook
        m_sName = sName
    End Sub

    Public Property Name As String
        Get
            Return m_sName
        End Get
        Set(ByVal value As String)
            ' Only duplicate names are rejected here; Excel also refuses empty names, names over
            ' 31 characters and the characters / \ ? * [ ] :.
            If m_oBook.Sheets.Exists(value, Me) Then Throw New COMException("That name is already taken: " & value)
            m_sName = value
        End Set
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Excel.Range(Me, 1, 1, Excel.Range.MaxRow, Excel.Range.MaxColumn)
        End Get
    End Property

    ''' <summary>
    ''' An address such as "B7" or "A1:E11", or two cells or addresses for the corners.
    ''' </summary>
    Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
        Get
            Dim oFirst As Range = If(TypeOf Cell1 Is Range, CType(Cell1, Range), Excel.Range.Parse(Me, CStr(Cell1)))
            If Cell2 Is Nothing Then Return oFirst
            Dim oLast As Range = If(TypeOf Cell2 Is Range, CType(Cell2, Range), Excel.Range.Parse(Me, CStr(Cell2)))
            Return New Excel.Range(Me, Math.Min(oFirst.Row, oLast.Row), Math.Min(oFirst.Column, oLast.Column),
                             Math.Max(oFirst.LastRow, oLast.LastRow), Math.Max(oFirst.LastColumn, oLast.LastColumn))
        End Get
    End Property

    ''' <summary>
    ''' A column number or an address such as "A:A".
    ''' </summary>
    Public ReadOnly Property Columns(ByVal Index As Object) As Range
        Get
            If TypeOf Index Is String Then Return Excel.Range.Parse(Me, CStr(Index))
            Return New Excel.Range(Me, 1, CInt(Index), Excel.Range.MaxRow, CInt(Index))
        End Get
    End Property

    Public ReadOnly Property Rows(ByVal Index As Object) As Range
        Get
            Return New Excel.Range(Me, CInt(Index), 1, CInt(Index), Excel.Range.MaxColumn)
        End Get
    End Property

    Public ReadOnly Property UsedRange As Range
        Get
            ' The range always starts at A1; Excel's UsedRange starts at the first used cell.
            Dim oLast As Range = Cells.SpecialCells(11)
            Return New Excel.Range(Me, 1, 1, oLast.Row, oLast.Column)
        End Get
    End Property

    Public Sub Activate()
        m_oBook.ActiveSheet = Me
    End Sub

    Private Class CellOrder
        Implements IComparer(Of Point)

        Public Function Compare(ByVal x As Point, ByVal y As Point) As Integer Implements IComparer(Of Point).Compare
            If x.Y <> y.Y Then Return x.Y.CompareTo(y.Y)
            Return x.X.CompareTo(y.X)
        End Function
    End Class
End Class

Public Structure Point
    Public X As Integer
    Public Y As Integer

    Public Sub New(ByVal iColumn As Integer, ByVal iRow As Integer)
        X = iColumn
        Y = iRow
    End Sub
End Structure

''' <summary>
''' A rectangle of cells of one sheet, from (Row, Column) to (LastRow, LastColumn).
''' </summary>
Public Class Range
    Friend Const MaxRow As Integer = 1048576
    Friend Const MaxColumn As Integer = 16384
    Private ReadOnly m_oSheet As Worksheet

    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Column As Integer
    Friend ReadOnly Property LastRow As Integer
    Friend ReadOnly Property LastColumn As Integer

    Public Sub New(ByVal oSheet As Worksheet, ByVal iRow As Integer, ByVal iColumn As Integer, ByVal iLastRow As Integer, ByVal iLastColumn As Integer)
        m_oSheet = oSheet
        Row = iRow
        Column = iColumn
        LastRow = iLastRow
        LastColumn = iLastColumn
    End Sub

    Friend Shared Function Parse(ByVal oSheet As Worksheet, ByVal sAddress As String) As Range
        Dim oMatch As Match = Regex.Match(sAddress.Replace("$", "").ToUpper, "^([A-Z]*)([0-9]*)(?::([A-Z]*)([0-9]*))?$")
        If Not oMatch.Success OrElse sAddress = "" Then Throw New COMException("Bad range address: " & sAddress)
        Dim iColumn As Integer = If(oMatch.Groups(1).Value = "", 1, ColumnNumber(oMatch.Groups(1).Value))
        Dim iRow As Integer = If(oMatch.Groups(2).Value = "", 1, CInt(oMatch.Groups(2).Value))
        Dim iLastColumn As Integer = If(oMatch.Groups(1).Value = "", MaxColumn, iColumn)
        Dim iLastRow As Integer = If(oMatch.Groups(2).Value = "", MaxRow, iRow)
        If oMatch.Groups(3).Success Then
            iLastColumn = If(oMatch.Groups(3).Value = "", MaxColumn, ColumnNumber(oMatch.Groups(3).Value))
            iLastRow = If(oMatch.Groups(4).Value = "", MaxRow, CInt(oMatch.Groups(4).Value))
        End If
        Return New Range(oSheet, iRow, iColumn, iLastRow, iLastColumn)
    End Function

    Private Shared Function ColumnNumber(ByVal sLetters As String) As Integer
        For Each cLetter As Char In sLetters
            ColumnNumber = ColumnNumber * 26 + (AscW(cLetter) - 64)
        Next
    End Function

    ''' <summary>
    ''' The cell at (RowIndex, ColumnIndex) counted from this range's first cell.
    ''' </summary>
    Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
        Get
            Dim iColumn As Integer = If(ColumnIndex Is Nothing, 1, CInt(ColumnIndex))
            Return New Range(m_oSheet, Row + CInt(RowIndex) - 1, Column + iColumn - 1, Row + CInt(RowIndex) - 1, Column + iColumn - 1)
        End Get
        Set(ByVal value As Object)
            CType(Item(RowIndex, ColumnIndex), Range).Value2 = value
        End Set
    End Property

    Public Property Value As Object
        Get
            Return Value2
        End Get
        Set(ByVal value As Object)
            Value2 = value
        End Set
    End Property

    ''' <summary>
    ''' One cell gives its value; a two-dimensional array fills the range cell by cell and any other
    ''' value goes into every cell. Nothing or "" empties a cell.
    ''' </summary>
    Public Property Value2 As Object
        Get
            ' Only the first cell's value is returned, even for a larger range; Excel returns a
            ' two-dimensional array for a range of several cells.
            Dim oValue As Object = Nothing
            m_oSheet.Values.TryGetValue(New Point(Column, Row), oValue)
            Return oValue
        End Get
        Set(ByVal value As Object)
            Dim oArray As Array = TryCast(value, Array)
            For iRow As Integer = Row To LastRow
                For iColumn As Integer = Column To LastColumn
                    Dim oCellValue As Object = value
                    If oArray IsNot Nothing AndAlso oArray.Rank = 2 Then
                        If iRow - Row > oArray.GetUpperBound(0) OrElse iColumn - Column > oArray.GetUpperBound(1) Then Continue For
                        oCellValue = oArray.GetValue(iRow - Row, iColumn - Column)
                    End If
                    If oCellValue Is Nothing OrElse IsDBNull(oCellValue) OrElse oCellValue.ToString = "" Then
                        m_oSheet.Values.Remove(New Point(iColumn, iRow))
                    Else
                        ' Values are kept as the objects given, so a string such as "12" stays a
                        ' String; Excel converts such text to a number.
                        m_oSheet.Values(New Point(iColumn, iRow)) = oCellValue
                    End If
                Next
            Next
        End Set
    End Property

    ''' <summary>
    ''' Only type 11, the last cell: the last used row and the last used column, A1 on an empty sheet.
    ''' </summary>
    Public Function SpecialCells(ByVal Type As Integer) As Range
        If Type <> 11 Then Throw New COMException("No cells were found.")
        Dim iRow As Integer = 1
        Dim iColumn As Integer = 1
        For Each oCell As Point In m_oSheet.Values.Keys
            iRow = Math.Max(iRow, oCell.Y)
            iColumn = Math.Max(iColumn, oCell.X)
        Next
        Return New Range(m_oSheet, iRow, iColumn, iRow, iColumn)
    End Function

    Public ReadOnly Property EntireColumn As Range
        Get
            Return New Range(m_oSheet, 1, Column, MaxRow, LastColumn)
        End Get
    End Property

    ''' <summary>
    ''' This does nothing, whereas Excel resizes the columns or rows to fit their contents.
    ''' </summary>
    Public Sub AutoFit()
    End Sub

    Public ReadOnly Property Font As Format
        Get
            Return Formats("Font.")
        End Get
    End Property

    Public ReadOnly Property Interior As Format
        Get
            Return Formats("Interior.")
        End Get
    End Property

    Public Property NumberFormat As Object
        Get
            Return Formats("").Item("NumberFormat")
        End Get
        Set(ByVal value As Object)
            Formats("").Item("NumberFormat") = value
        End Set
    End Property

    Public Property HorizontalAlignment As Object
        Get
            Return Formats("").Item("HorizontalAlignment")
        End Get
        Set(ByVal value As Object)
            Formats("").Item("HorizontalAlignment") = value
        End Set
    End Property

    Private Function Formats(ByVal sGroup As String) As Format
        ' Formats are keyed by the exact rectangle, so a format set on A1:B2 is not seen when
        ' reading through A1 or through A:A; Excel applies it to every cell it covers. A property
        ' that was never set reads as Nothing.
        Return New Format(m_oSheet, Row & "," & Column & ":" & LastRow & "," & LastColumn & ":" & sGroup)
    End Function

    Public ReadOnly Property Comment As Comment
        Get
            Dim oComment As Comment = Nothing
            m_oSheet.Comments.TryGetValue(New Point(Column, Row), oComment)
            Return oComment
        End Get
    End Property

    Public Function AddComment(Optional ByVal Text As Object = Nothing) As Comment
        If Comment IsNot Nothing Then Throw New COMException("The cell has a comment already.")
        Dim oComment As New Comment(m_oSheet, New Point(Column, Row))
        If Text IsNot Nothing Then oComment.Text(Text)
        m_oSheet.Comments(New Point(Column, Row)) = oComment
        Return oComment
    End Function
End Class

''' <summary>
''' Font, Interior and the range's own formatting properties, kept as given.
''' </summary>
Public Class Format
    Private ReadOnly m_oSheet As Worksheet
    Private ReadOnly m_sKey As String

    Public Sub New(ByVal oSheet As Worksheet, ByVal sKey As String)
        m_oSheet = oSheet
        m_sKey = sKey
    End Sub

    Default Public Property Item(ByVal sProperty As String) As Object
        Get
            Dim oValue As Object = Nothing
            m_oSheet.Formats.TryGetValue(m_sKey & sProperty, oValue)
            Return oValue
        End Get
        Set(ByVal value As Object)
            m_oSheet.Formats(m_sKey & sProperty) = value
        End Set
    End Property

    Public Property Bold As Object
        Get
            Return Me!Bold
        End Get
        Set(ByVal value As Object)
            Me!Bold = value
        End Set
    End Property

    Public Property ColorIndex As Object
        Get
            Return Me!ColorIndex
        End Get
        Set(ByVal value As Object)
            Me!ColorIndex = value
        End Set
    End Property

    Public Property Pattern As Object
        Get
            Return Me!Pattern
        End Get
        Set(ByVal value As Object)
            Me!Pattern = value
        End Set
    End Property
End Class

Public Class Comment
    Private ReadOnly m_oSheet As Worksheet
    Private ReadOnly m_oCell As Point
    Private m_sText As String = ""

    Public Sub New(ByVal oSheet As Worksheet, ByVal oCell As Point)
        m_oSheet = oSheet
        m_oCell = oCell
    End Sub

    Public Function Text() As String
        Return m_sText
    End Function

    Public Sub Text(ByVal Text As Object)
        m_sText = CStr(Text)
    End Sub

    Public Sub Delete()
        m_oSheet.Comments.Remove(m_oCell)
    End Sub
End Class
