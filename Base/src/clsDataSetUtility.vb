''' <summary>
''' Helpers for ADO.NET DataTable, DataSet and DataView objects and for WinForms DataGridView grids.
''' They combine tables by union, distinct projection and relational joins, turn grid contents into
''' tables, find rows by column values through sorted views or linear scans, trim string columns,
''' and print contents to the debug output. JoinTables shares module-level state with its helpers:
''' it fills the DataSet ds and the ColumnList of "table.column" paths. BuildTempTable and
''' GetTableColumns then read that list, so they give meaningful results only after JoinTables has
''' set it up. SelectDistinct sorts the rows first and then compares each row with the values it
''' last emitted.
''' </summary>
Public Module clsDataSetUtility

    ''' <summary>
    ''' The result schema comes only from First, copying each column's name and type but not keys or
    ''' constraints. Rows of both inputs are then loaded by position into that schema.
    ''' </summary>
    Function UnionTables(ByVal First As DataTable, ByVal Second As DataTable) As DataTable
        Dim i As Integer
        ' A VB array bound is the upper index, so this array has one slot more than the column
        ' count, and that last slot stays Nothing.
        Dim Cols(First.Columns.Count) As DataColumn
        Dim CurrentRow As DataRow


        Dim ResultTable As DataTable = New DataTable("Union")

        ' Create the columns in the new DataTable.
        For i = 0 To First.Columns.Count - 1
            Cols(i) = New DataColumn(First.Columns(i).ColumnName, First.Columns(i).DataType)
        Next

        ' Add the new columns to the result DataTable.
        ResultTable.Columns.AddRange(Cols)

        ' Loop through the rows of each input DataTable and add
        ' them to the output table using the LoadDataRow method,
        ' which automatically handles overlapping values.
        ' LoadDataRow will update new rows with matched primary key values,
        ' or reject based on primary key violation.

        ResultTable.BeginLoadData()

        ' The result table has no primary key set, so each LoadDataRow call here adds a new row; 3
        ' rows in First and 2 in Second give 5 rows.
        For Each CurrentRow In First.Rows
            ResultTable.LoadDataRow(CurrentRow.ItemArray, True)
        Next

        ' Second's values are matched to First's columns by position, so an ItemArray longer than
        ' First's column count makes LoadDataRow throw.
        For Each CurrentRow In Second.Rows
            ResultTable.LoadDataRow(CurrentRow.ItemArray, True)
        Next

        ResultTable.EndLoadData()
        Return ResultTable
    End Function


    ''' <summary>
    ''' Projects SourceTable onto FieldNames and keeps one row per distinct value combination.
    ''' Sorting by all fields makes equal combinations adjacent, so one pass that compares each row
    ''' to the last emitted row is enough. For example, (A,1),(B,2),(A,1) sorts to (A,1),(A,1),(B,2)
    ''' and yields 2 rows. A field name missing from SourceTable makes Columns(field) Nothing and
    ''' fails when the column is added.
    ''' </summary>
    Function SelectDistinct(ByVal SourceTable As DataTable, ByVal ParamArray FieldNames() As String) As DataTable
        If FieldNames Is Nothing OrElse FieldNames.Length = 0 Then
            Throw New ArgumentNullException("FieldNames")
        End If

        Dim lastValues(FieldNames.Length - 1) As Object
        Dim newTable As DataTable = New DataTable

        Dim field As String
        For Each field In FieldNames
            newTable.Columns.Add(field, SourceTable.Columns(field).DataType)
        Next

        Dim row As DataRow
        ' The empty filter selects all current rows, and the sort string is the field names joined
        ' with ", ", so all sort keys ascend.
        For Each row In SourceTable.Select("", String.Join(", ", FieldNames))
            ' lastValues starts as all Nothing, which fieldValuesAreEqual treats as a mismatch, so
            ' the first sorted row is always kept.
            If Not fieldValuesAreEqual(lastValues, row, FieldNames) Then
                newTable.Rows.Add(createRowClone(row, newTable.NewRow, FieldNames))

                setLastValues(lastValues, row, FieldNames)
            End If
        Next

        Return newTable
    End Function

    ''' <summary>
    ''' Returns False at the first field whose saved value is Nothing or differs by Object.Equals.
    ''' Because each pair of values comes from the same column, both values have the same runtime
    ''' type.
    ''' </summary>
    Private Function fieldValuesAreEqual(ByVal lastValues() As Object, ByVal currentRow As DataRow, ByVal fieldNames() As String) As Boolean
        Dim areEqual As Boolean = True

        For i As Integer = 0 To fieldNames.Length - 1
            If lastValues(i) Is Nothing OrElse Not lastValues(i).Equals(currentRow(fieldNames(i))) Then
                areEqual = False
                Exit For
            End If
        Next

        Return areEqual
    End Function

    ''' <summary>
    ''' Copies only the named fields into newRow, which is still detached; the caller attaches it
    ''' with Rows.Add.
    ''' </summary>
    Private Function createRowClone(ByVal sourceRow As DataRow, ByVal newRow As DataRow, ByVal fieldNames() As String) As DataRow
        Dim field As String
        For Each field In fieldNames
            newRow(field) = sourceRow(field)
        Next

        Return newRow
    End Function

    ''' <summary>
    ''' Writes into the caller's array, which is shared by reference, so SelectDistinct sees the
    ''' updated values on its next comparison.
    ''' </summary>
    Private Sub setLastValues(ByVal lastValues() As Object, ByVal sourceRow As DataRow, ByVal fieldNames() As String)
        For i As Integer = 0 To fieldNames.Length - 1
            lastValues(i) = sourceRow(fieldNames(i))
        Next
    End Sub

    ''' <summary>
    ''' When the grid is bound directly to a DataTable, that same table object is returned. Any
    ''' other source, including a BindingSource, leads to a new table built from the visible grid
    ''' cells. New columns default to String type and are named by HeaderText, so two equal headers
    ''' make Columns.Add throw. Rows come from dgv.Rows, which includes the new-row placeholder when
    ''' the grid shows one.
    ''' </summary>
    Function DgvToDt(ByVal dgv As DataGridView) As DataTable
        Dim dt As DataTable
        dt = TryCast(dgv.DataSource, DataTable)
        If dt Is Nothing Then
            dt = New DataTable

            For colidx As Integer = 0 To dgv.Columns.Count - 1
                Dim dtcol As DataColumn = New DataColumn(dgv.Columns(colidx).HeaderText)
                dt.Columns.Add(dtcol)
            Next

            For rowint As Integer = 0 To dgv.Rows.Count - 1
                Dim row As DataRow = dt.NewRow
                For colint As Integer = 0 To dgv.Columns.Count - 1
                    row(colint) = dgv.Rows(rowint).Cells(colint).Value
                Next
                dt.Rows.Add(row)
            Next
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Writes each table's column names and then each row as comma-joined text. Mid(...,2) drops
    ''' the leading comma. Any exception goes to FormatErrorText instead of propagating.
    ''' </summary>
    Sub DebugPrintDataSet(ByRef ds As DataSet)
        Dim iICol As Integer
        Dim sLine As String = ""
        Try
            For Each dt As DataTable In ds.Tables
                For Each dc As DataColumn In dt.Columns
                    sLine = sLine & "," & dc.ColumnName
                Next
                sLine = Mid(sLine, 2)
                Debug.Print(sLine)
                sLine = ""
                For Each dr As DataRow In dt.Rows
                    iICol = 0
                    For Each dc As DataColumn In dt.Columns
                        ' Columns are read by position through iICol, which follows the For Each
                        ' order of dt.Columns. DBNull prints as an empty field, and values that
                        ' contain commas are not quoted.
                        sLine = sLine & "," & dr(iICol).ToString
                        iICol = iICol + 1
                    Next
                    sLine = Mid(sLine, 2)
                    Debug.Print(sLine)
                    sLine = ""
                Next
            Next
        Catch ex As Exception
            FormatErrorText(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Same comma-joined output as DebugPrintDataSet, for a single table.
    ''' </summary>
    Sub DebugPrintDataTable(ByRef dt As DataTable)
        Dim iICol As Integer
        Dim sLine As String = ""

        Try
            For Each dc As DataColumn In dt.Columns
                sLine = sLine & "," & dc.ColumnName
            Next
            sLine = Mid(sLine, 2)
            Debug.Print(sLine)
            sLine = ""
            For Each dr As DataRow In dt.Rows
                iICol = 0
                For Each dc As DataColumn In dt.Columns
                    sLine = sLine & "," & dr(iICol).ToString
                    iICol = iICol + 1
                Next
                sLine = Mid(sLine, 2)
                Debug.Print(sLine)
                sLine = ""
            Next
        Catch ex As Exception
            FormatErrorText(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the grid column Name rather than HeaderText for the heading line.
    ''' </summary>
    Sub DebugPrintDataGridView(ByRef dgv As DataGridView)
        Dim iICol As Integer
        Dim sLine As String = ""

        Try
            For Each dc As DataGridViewColumn In dgv.Columns
                sLine = sLine & "," & dc.Name
            Next
            sLine = Mid(sLine, 2)
            Debug.Print(sLine)
            sLine = ""
            For Each dr As DataGridViewRow In dgv.Rows
                iICol = 0
                For Each dc As DataGridViewColumn In dgv.Columns
                    Try
                        sLine = sLine & "," & FixNullNothing(dr.Cells(iICol).Value).ToString
                        iICol = iICol + 1
                    Catch ex As Exception
                        ' Stop pauses in the debugger when reading a cell fails.
                        Stop
                    End Try
                Next
                sLine = Mid(sLine, 2)
                Debug.Print(sLine)
                sLine = ""
            Next
        Catch ex As Exception
            FormatErrorText(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rows follow the view's current sort and filter, while the column heading comes from the
    ''' underlying table.
    ''' </summary>
    Sub DebugPrintDataView(ByRef dv As DataView)
        Dim i As Integer
        Dim sLine As String = ""

        Try
            For Each dc As DataColumn In dv.Table.Columns
                sLine = sLine & "," & dc.ColumnName
            Next
            sLine = Mid(sLine, 2)
            Debug.Print(sLine)
            sLine = ""
            For Each drv As DataRowView In dv
                i = 0
                For Each dc As DataColumn In dv.Table.Columns
                    sLine = sLine & "," & drv(i).ToString
                    i = i + 1
                Next
                sLine = Mid(sLine, 2)
                Debug.Print(sLine)
                sLine = ""
            Next
        Catch ex As Exception
            FormatErrorText(ex, "")
        End Try
    End Sub

    Sub DebugPrintColumns(ByRef dt As DataTable)
        Dim i As Integer
        Try
            i = 0
            For Each dc As DataColumn In dt.Columns
                i = i + 1
            Next
        Catch ex As Exception
            FormatErrorText(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' The names are joined with commas and split again. A table with no columns leaves an empty
    ''' string, and Substring(1) on it throws. A column name that contains a comma comes back as two
    ''' entries.
    ''' </summary>
    Function ColumnsToArray(ByVal dt As DataTable) As String()
        Dim sList As String = ""
        For Each dc As DataColumn In dt.Columns
            sList = sList & "," & dc.ColumnName
        Next
        sList = sList.Substring(1)
        Return sList.Split(","c)
    End Function

    ''' <summary>
    ''' Trims every writable String column in place. The type test compares against System.String,
    ''' so other column types are left untouched. Exceptions are swallowed, so a failure partway
    ''' leaves the earlier columns trimmed and the rest unchanged.
    ''' </summary>
    Public Sub TrimForDB4(ByRef dt As DataTable)
        Try
            For Each dc As DataColumn In dt.Columns
                If dc.DataType Is System.Type.GetType("System.String") AndAlso Not dc.ReadOnly Then
                    For Each dr As DataRow In dt.Rows
                        ' DBNull.ToString is empty, so null values become "". Deleted rows and
                        ' read-only columns are left as they are.
                        If dr.RowState <> DataRowState.Deleted Then dr(dc) = dr(dc).ToString.Trim
                    Next
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a table with the schema of the first row's table, including constraints through
    ''' Clone. ImportRow keeps each row's state and original values. An empty array returns Nothing
    ''' rather than an empty table.
    ''' </summary>
    Function DataRowToDataTable(ByRef drs() As DataRow) As DataTable
        Dim dt As DataTable = Nothing
        If drs.Length > 0 Then
            dt = drs(0).Table.Clone
            For Each dr As DataRow In drs
                dt.ImportRow(dr)
            Next
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Sets CaseSensitive on the caller's table itself, so the setting stays after the call. Find
    ''' takes one key value, so sSortField should name a single column. Returns the matching
    ''' DataRowView from the sorted view, or Nothing.
    ''' </summary>
    Function FindFirstMatchingRowSort(ByRef dt As DataTable, ByVal sSortField As String, ByVal sSearchValue As String, Optional ByVal bCaseSensitive As Boolean = False) As DataRowView
        Dim iIndex As Integer
        dt.CaseSensitive = bCaseSensitive
        Dim dv As New DataView(dt, "", sSortField, DataViewRowState.CurrentRows)
        iIndex = dv.Find(sSearchValue)
        If iIndex > -1 Then
            Return dv(iIndex)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Scans dt.Rows in storage order and returns the position of the first row whose trimmed cell
    ''' text equals Value. Only the cell is trimmed: a cell " a" matches "a", but a search for " a"
    ''' matches nothing. The cell must convert to String, so a DBNull in the column breaks the
    ''' conversion.
    ''' </summary>
    Function FindTbRowByCellValueNoSort(ByVal dt As DataTable, ByVal ColumnName As String, ByVal Value As Object) As Integer
        Dim iIndex As Integer = -1
        Dim sValue As String = Value
        For Each dr As DataRow In dt.Rows
            iIndex = iIndex + 1
            If Trim(dr(ColumnName)) = sValue Then
                Return iIndex
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' FindRows returns an empty array when nothing matches. CaseSensitive is changed on the table
    ''' as in FindFirstMatchingRowSort.
    ''' </summary>
    Function FindAllMatchingRowsSort(ByRef dt As DataTable, ByVal sSortField As String, ByVal sSearchValue As String, Optional ByVal bCaseSensitive As Boolean = False) As DataRowView()
        dt.CaseSensitive = bCaseSensitive
        Dim dv As New DataView(dt, "", sSortField, DataViewRowState.CurrentRows)
        Return dv.FindRows(sSearchValue)
    End Function

    ''' <summary>
    ''' Leaves DefaultView sorted by sColumnName after the call. The index is a position in that
    ''' sorted view, not in dt.Rows: with rows C, A, B, finding "B" returns 1.
    ''' </summary>
    Function FindRowIndexAndSort(ByVal dtTable As DataTable, ByVal sColumnName As String, ByVal sValue As String) As Integer
        dtTable.DefaultView.Sort = sColumnName
        Return dtTable.DefaultView.Find(sValue)
    End Function

    ''' <summary>
    ''' Sorts the view and also physically reorders the table's rows through SortTable, so the
    ''' returned view index matches the row's new position in Table.Rows.
    ''' </summary>
    Function FindRowIndexAndSortTable(ByRef Table As DataTable, ByVal ColumnName As String, ByVal Value As String) As Integer
        Dim RowIndex As Integer
        Dim objView As DataView

        objView = Table.DefaultView
        objView.Sort = ColumnName
        SortTable(Table, ColumnName)
        RowIndex = objView.Find(Value)

        Return RowIndex
    End Function

    ''' <summary>
    ''' Copies the table, clears it, and re-imports the copy's rows in sorted order. ImportRow keeps
    ''' row states, so added, modified and deleted rows stay marked as they were.
    ''' </summary>
    Sub SortTable(ByRef mytable As DataTable, ByVal column As String)
        Dim rows() As DataRow
        Dim tempTable As DataTable = mytable.Copy
        mytable.Clear()
        rows = tempTable.Select("", column)
        For Each r As DataRow In rows
            mytable.ImportRow(r)
        Next
        tempTable.Clear()
    End Sub

    ''' <summary>
    ''' Same view-sort lookup as FindRowIndexAndSort, leaving Table.DefaultView sorted by
    ''' ColumnName.
    ''' </summary>
    Function LocateValueInColumn(ByVal Table As DataTable, ByVal ColumnName As String, ByVal Value As String) As Integer
        Dim RowIndex As Integer
        Dim objView As DataView

        objView = Table.DefaultView
        objView.Sort = ColumnName
        RowIndex = objView.Find(Value)

        Return RowIndex
    End Function

    ''' <summary>
    ''' With AllowUserToAddRows the grid shows an extra new-row placeholder, which is left out of
    ''' the count: 5 data rows give RowCount 6 and a result of 5.
    ''' </summary>
    Function GetRowCount(ByVal Grid As DataGridView) As Integer
        If Grid.AllowUserToAddRows = True Then
            GetRowCount = Grid.RowCount - 1
        Else
            GetRowCount = Grid.RowCount
        End If
    End Function

    Function GetSelectedRowsCount(ByVal Grid As DataGridView) As Integer
        If Grid.AllowUserToAddRows Then

            ' With AllowUserToAddRows the last row is the new-row placeholder, and it is left out
            ' of the count when selected.
            If Grid.Rows(Grid.Rows.Count - 1).Selected Then
                Return Grid.Rows.GetRowCount(DataGridViewElementStates.Selected) - 1
            Else
                Return Grid.Rows.GetRowCount(DataGridViewElementStates.Selected)
            End If
        Else
            Return Grid.SelectedRows.Count
        End If
    End Function

    ''' <summary>
    ''' Compares the trimmed text of three cells with three search values and returns the first
    ''' matching row's grid index, or -1. The search values are converted to String untrimmed.
    ''' </summary>
    Function FindGridRowByCellValue(ByVal Grid As DataGridView, ByVal ColumnName1 As String, ByVal ColumnName2 As String, ByVal ColumnName3 As String, ByVal Value1 As Object, ByVal Value2 As Object, ByVal Value3 As Object) As Integer
        Dim dr As DataGridViewRow
        Dim sValue1 As String = Value1
        Dim sValue2 As String = Value2
        Dim sValue3 As String = Value3
        For Each dr In Grid.Rows
            ' And evaluates all three tests for every row. A Nothing or DBNull cell reads as "",
            ' which equals a Nothing or empty search value. The index is the grid's own,
            ' placeholder row included.
            If Trim(dr.Cells(ColumnName1).Value & "") = sValue1 And _
               Trim(dr.Cells(ColumnName2).Value & "") = sValue2 And _
               Trim(dr.Cells(ColumnName3).Value & "") = sValue3 Then
                Return (dr.Index)
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Single-column form of the lookup above, with the same rules for Nothing, DBNull and
    ''' trimming.
    ''' </summary>
    Function FindGridRowByCellValue(ByVal Grid As DataGridView, ByVal ColumnName As String, ByVal Value As Object) As Integer
        Dim dr As DataGridViewRow
        Dim sValue As String = Value
        For Each dr In Grid.Rows
            If Trim(dr.Cells(ColumnName).Value & "") = sValue Then
                Return (dr.Index)
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Holds "TableName.ColumnName" paths built by JoinTables and read by BuildTempTable and
    ''' GetTableColumns. It is module-level, so each JoinTables call, including the nested calls of
    ''' a FULL join, replaces it.
    ''' </summary>
    Dim ColumnList As ArrayList
    ''' <summary>
    ''' First holds the tables BuildTempTable looks up by name, then copies of the two join sides
    ''' with the join relation; it keeps those copies until the next JoinTables call.
    ''' </summary>
    Dim ds As New DataSet

    ''' <summary>
    ''' Joins two tables on LeftColumn = RightColumn. The join type is INNER, LEFT, RIGHT or FULL,
    ''' compared case-sensitively. The result has one column per source column, named by TabColName,
    ''' left-table columns first. Matching uses a non-constraining DataRelation, so right keys need
    ''' not be unique. A left row with two matching right rows yields two result rows.
    ''' </summary>
    Function JoinTables(ByVal LeftTable As DataTable, ByVal RightTable As DataTable, ByVal LeftColumn As String, ByVal RightColumn As String, ByVal JoinType As String) As DataTable
        Dim LeftColumnName As String
        Dim RightColumnName As String
        Dim r As DataRow
        Dim TempRowNew As DataRow
        Dim TempRowLeft As DataRow
        Dim TempRowRight As DataRow
        Dim ParentRows() As DataRow
        Dim i As Integer
        Dim col As DataColumn

        ds = New DataSet
        Dim LeftCopy As DataTable = LeftTable.Copy
        Dim RightCopy As DataTable = RightTable.Copy

        ds.Tables.Add(LeftCopy)
        ds.Tables.Add(RightCopy)

        ' A table with an empty name is renamed with a fixed placeholder, which changes the
        ' caller's table, and is added to ds itself so BuildTempTable can find it by name.
        If RightTable.TableName = "" Then
            RightTable.TableName = "__RIGHTTABLE__"
            ds.Tables.Add(RightTable)
        End If
        If LeftTable.TableName = "" Then
            LeftTable.TableName = "__LEFTTABLE__"
            ds.Tables.Add(LeftTable)
        End If

        ColumnList = New ArrayList
        ' This handles cases where the columns may
        ' have the same names in both of the tables
        For Each col In LeftTable.Columns
            ' Example: table "Orders" with column "CustID" adds "Orders.CustID", later split again
            ' on dots.
            ColumnList.Add(LeftTable.TableName & "." & col.ColumnName)
        Next col

        For Each col In RightTable.Columns
            ColumnList.Add(RightTable.TableName & "." & col.ColumnName)
        Next col

        Dim ResultTable As DataTable
        Dim tbLeft As DataTable
        Dim tbRight As DataTable
        Dim sLeftColumn As String
        Dim sRightColumn As String


        Dim LeftColumns As ArrayList
        Dim RightColumns As ArrayList

        ResultTable = BuildTempTable()
        ' Only the tables this call added are taken out again; a FULL join does not reach the end.
        If LeftTable.DataSet Is LeftCopy.DataSet Then LeftCopy.DataSet.Tables.Remove(LeftTable)
        If RightTable.DataSet Is RightCopy.DataSet Then RightCopy.DataSet.Tables.Remove(RightTable)

        'Swap it if it's a RIGHT
        tbLeft = LeftTable
        tbRight = RightTable
        sLeftColumn = LeftColumn
        sRightColumn = RightColumn



        ' RIGHT becomes LEFT with the sides and key columns swapped, so the loop below only has to
        ' handle INNER and LEFT.
        Select Case JoinType
            Case "INNER", "LEFT"
            Case "RIGHT"
                tbLeft = RightTable
                tbRight = LeftTable
                sLeftColumn = RightColumn
                sRightColumn = LeftColumn
                JoinType = "LEFT"
            Case "FULL"
                ' A FULL join is just a LEFT and a RIGHT joined together

                ' Get the RIGHT
                Dim tempResult As DataTable
                Dim Rows() As DataRow
                ' Each recursive call replaces ds and ColumnList, which is why this branch returns
                ' before the shared code below.
                tempResult = JoinTables(RightTable, LeftTable, RightColumn, LeftColumn, "LEFT")

                ' Get the LEFT
                ResultTable = JoinTables(LeftTable, RightTable, LeftColumn, RightColumn, "LEFT")

                ' Find the records on the LEFT
                Rows = tempResult.Select(TabColName(LeftTable.TableName, LeftColumn) & " is null")
                For Each dr As DataRow In Rows
                    ResultTable.ImportRow(dr)
                Next

                ' Now join the two
                Return ResultTable
            Case Else
                Throw New ApplicationException("SQL syntax error: Unknown Join type '" & JoinType & "'")
        End Select

        ' IMPORTANT!
        ds = New DataSet ' Reset the DataSet
        ds.Tables.Add(tbLeft.Copy)
        ds.Tables.Add(tbRight.Copy)

        ' Add a relationship
        Try
            ' The right key is the parent and the left key the child. createConstraints False lets
            ' right keys repeat and left keys lack a match. Both key columns must have the same
            ' data type, or the relation cannot be created; the error is logged and rethrown.
            ds.Relations.Add(New DataRelation("__RELATIONSHIP__", ds.Tables(1).Columns(sRightColumn), ds.Tables(0).Columns(sLeftColumn), False))
        Catch ex As Exception
            FormatErrorText(ex, "")
            Throw
        End Try

        ' Holds the left-side values so each of several matches starts from the same copy.
        r = ResultTable.NewRow
        LeftColumns = GetTableColumns(tbLeft.TableName)
        RightColumns = GetTableColumns(tbRight.TableName)


        For Each TempRowLeft In ds.Tables(0).Rows
            ParentRows = TempRowLeft.GetParentRows("__RELATIONSHIP__")

            ' Check to see if it's an appropriate JOIN
            If UBound(ParentRows) >= 0 Or JoinType <> "INNER" Then
                TempRowNew = ResultTable.NewRow

                If tbLeft.TableName = "__LEFTTABLE__" Then
                    ' Result columns start with the left table's columns in order, so a positional
                    ' copy fills exactly those slots.
                    TempRowNew.ItemArray = TempRowLeft.ItemArray
                Else
                    For Each LeftColumnName In LeftColumns
                        TempRowNew(TabColName(tbLeft.TableName, LeftColumnName)) = TempRowLeft(LeftColumnName)
                    Next
                End If

                ' UBound gives -1 for no match, 0 for one match and higher for several; each case
                ' adds one result row per match, or one bare row.
                Select Case UBound(ParentRows)
                    Case -1
                        ResultTable.Rows.Add(TempRowNew)

                    Case 0
                        TempRowRight = ParentRows(0)

                        If tbRight.TableName = "__RIGHTTABLE__" Then
                            For i = 0 To tbRight.Columns.Count - 1
                                ' Right values go after the left columns, at offset
                                ' tbLeft.Columns.Count plus i, and only into slots still DBNull.
                                If IsDBNull(TempRowNew(tbLeft.Columns.Count + i)) Then TempRowNew(tbLeft.Columns.Count + i) = TempRowRight(i)
                            Next
                        Else
                            For Each RightColumnName In RightColumns
                                TempRowNew(TabColName(tbRight.TableName, RightColumnName)) = TempRowRight(RightColumnName)
                            Next
                        End If

                        ResultTable.Rows.Add(TempRowNew)

                    Case Else
                        r.ItemArray = TempRowNew.ItemArray
                        For Each TempRowRight In ParentRows
                            TempRowNew = ResultTable.NewRow
                            TempRowNew.ItemArray = r.ItemArray

                            If tbRight.TableName = "__RIGHTTABLE__" Then
                                For i = 0 To tbRight.Columns.Count - 1
                                    If IsDBNull(TempRowNew(tbLeft.Columns.Count + i)) Then TempRowNew(tbLeft.Columns.Count + i) = TempRowRight(i)
                                Next
                            Else
                                For Each RightColumnName In RightColumns
                                    TempRowNew(TabColName(tbRight.TableName, RightColumnName)) = TempRowRight(RightColumnName)
                                Next
                            End If

                            ResultTable.Rows.Add(TempRowNew)
                        Next
                End Select
            End If
        Next

        ' Only the relation is removed; the copies stay in ds until the next call.
        ds.Relations.Remove("__RELATIONSHIP__")

        Return ResultTable
    End Function

    ''' <summary>
    ''' Creates one result column per ColumnList entry, taking type and MaxLength from the matching
    ''' column in ds. An entry without a table part becomes an Integer column named by the path.
    ''' </summary>
    Private Function BuildTempTable() As DataTable
        Dim ResultTable As DataTable
        Dim ColPath As String
        Dim ColName As String
        Dim NewColumn As DataColumn
        Dim OldColumn As DataColumn

        ResultTable = New DataTable

        For Each ColPath In ColumnList
            ColName = ParseNextToLastDot(ColPath)
            ColPath = ParseLastDot(ColPath)

            If ColName = "" Then
                NewColumn = New DataColumn(ColPath)
                NewColumn.DataType = GetType(Integer)
            Else
                OldColumn = ds.Tables(ColName).Columns(ColPath)
                ' Named after table and column, so a column name both tables have is not taken twice.
                NewColumn = New DataColumn(TabColName(ColName, ColPath))
                NewColumn.DataType = OldColumn.DataType
                NewColumn.MaxLength = OldColumn.MaxLength
            End If

            ResultTable.Columns.Add(NewColumn)
        Next
        Return ResultTable
    End Function

    ''' <summary>
    ''' Returns the segment before the last dot: "a.b.c" gives "b". No dot, or a dot only at
    ''' position 0, gives "".
    ''' </summary>
    Function ParseNextToLastDot(ByVal buf As String) As String
        Dim temp() As String
        ParseNextToLastDot = ""
        If buf.IndexOf(".") > 0 Then
            temp = buf.Split("."c)
            ParseNextToLastDot = temp(UBound(temp) - 1)
        End If
    End Function

    ''' <summary>
    ''' Returns the segment after the last dot: "a.b.c" gives "c". Input without a dot after
    ''' position 0, such as ".x", is returned unchanged.
    ''' </summary>
    Function ParseLastDot(ByVal buf As String) As String
        Dim temp() As String
        If buf.IndexOf(".") > 0 Then
            temp = buf.Split("."c)
            ParseLastDot = temp(UBound(temp))
        Else
            ParseLastDot = buf
        End If
    End Function

    ''' <summary>
    ''' Collects, in ColumnList order, the column names whose table part equals Table exactly.
    ''' </summary>
    Private Function GetTableColumns(ByVal Table As String) As ArrayList
        Dim ColName As String
        Dim ColPath As String
        Dim TempTableName As String
        Dim ResultList As New ArrayList

        For Each ColPath In ColumnList
            TempTableName = ParseNextToLastDot(ColPath)
            ColName = ParseLastDot(ColPath)

            If TempTableName = Table Then
                ResultList.Add(ColName)
            End If
        Next

        Return ResultList
    End Function

    ''' <summary>
    ''' Replaces spaces with underscores, trims square brackets from the ends and joins with "_":
    ''' "[Order Lines]" and "Unit Price" give "Order_Lines_Unit_Price".
    ''' </summary>
    Private Function TabColName(ByVal TableName As String, ByVal ColumnName As String) As String
        Return TableName.Replace(" ", "_").Trim("[]".ToCharArray) + "_" + ColumnName.Replace(" ", "_").Trim("[]".ToCharArray)
    End Function

    Function AddValueToDtIfDistinct(ByVal dt As DataTable, ByVal sFieldName As String, ByVal sNewValue As String) As Boolean
        ' return true if added false is already present
        Dim dRows As DataRow()
        Dim dRow As DataRow
        ' Single quotes are doubled for the filter expression, so "O'Brien" becomes
        ' Name='O''Brien'. The field name goes in unbracketed, and the match follows
        ' dt.CaseSensitive.
        dRows = dt.Select(sFieldName & "='" & Replace(sNewValue, "'", "''") & "'")
        If dRows.Length = 0 Then
            'Add It
            dRow = dt.Rows.Add()
            dRow(sFieldName) = sNewValue
            Return True
        Else
            Return False
        End If
    End Function


End Module
