Imports System.Runtime.InteropServices
Imports Base.Business
Imports Base.Data

''' <summary>
''' Base's data access through unixODBC and SQLite's ODBC driver, its business rules (as the README's
''' example uses them), and its table utilities.
''' </summary>
<TestFixture>
Public Class BaseDataTests
    ''' <summary>
    ''' Set anew by NewDatabase before each test. OpenOnTheDatabase reads the database path back out
    ''' of it, so the text after "Database=" must stay the whole path.
    ''' </summary>
    Private m_sConnection As String

    ''' <summary>
    ''' NUnit runs this before every test. A database file with a new GUID in its name means no test
    ''' sees another's rows. The Customer table is made through DataAccessOdbc, the same class the
    ''' tests check.
    ''' </summary>
    <SetUp>
    Public Sub NewDatabase()
        ' Format "N" gives the 32 hex digits with no hyphens, so the name is "base", those digits
        ' and ".db", inside TestSetup.Folder.
        Dim sFile As String = Path.Combine(TestSetup.Folder, "base" & Guid.NewGuid.ToString("N") & ".db")
        ' Driver=SQLite3 names the ODBC driver that unixODBC loads. Database= is kept last because
        ' OpenOnTheDatabase takes everything after it.
        m_sConnection = "Driver=SQLite3;Database=" & sFile
        Dim oData As New DataAccessOdbc(m_sConnection)
        oData.ExecuteNonQuery("CREATE TABLE Customer (Id INTEGER PRIMARY KEY, Name TEXT, Qty INTEGER)")
    End Sub

    ''' <summary>
    ''' The C library's readlink is used to read where each /proc/self/fd entry points. It returns
    ''' the number of bytes written, or -1 on failure, and adds no terminating zero.
    ''' </summary>
    <DllImport("libc")>
    Private Shared Function readlink(ByVal sPath As String, ByVal bBuffer() As Byte, ByVal iSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' How many files this process holds open on the database: an open connection holds one.
    ''' </summary>
    Private Function OpenOnTheDatabase() As Integer
        ' The 9 is the length of "Database=". For "Driver=SQLite3;Database=/t/base1.db" the
        ' Substring gives "/t/base1.db".
        Dim sDatabase As String = m_sConnection.Substring(m_sConnection.IndexOf("Database=") + 9)
        ' One 4096-byte buffer serves every descriptor. Only the byte count readlink returns is
        ' decoded, so bytes left over from a longer earlier target never reach the comparison.
        Dim bTarget(4095) As Byte
        ' Math.Max turns readlink's -1 (for example, a descriptor closed between listing and
        ' reading) into 0. That gives an empty string, which never equals the path. A descriptor
        ' counts only when its target matches the path text exactly.
        Return Directory.GetFiles("/proc/self/fd").Count(Function(sFd) Text.Encoding.UTF8.GetString(bTarget, 0, Math.Max(0, readlink(sFd, bTarget, bTarget.Length))) = sDatabase)
    End Function

    <Test>
    Public Sub Odbc_RunsStatements_ReadsAndSavesADataSet()
        Dim oData As New DataAccessOdbc(m_sConnection)
        ' ExecuteNonQuery returns the number of rows the statement touched, here 1.
        Assert.That(oData.ExecuteNonQuery("INSERT INTO Customer (Name, Qty) VALUES ('Ann', 5)"), [Is].EqualTo(1))
        ' Names, OleDb types and values are parallel arrays, one entry per "?" in order. The
        ' apostrophe in O'Brien would break the statement if the value were pasted into the SQL
        ' text.
        Assert.That(oData.ExecuteNonQuery("INSERT INTO Customer (Name, Qty) VALUES (?, ?)", {"pName", "pQty"}, {OleDb.OleDbType.VarChar, OleDb.OleDbType.Integer}, {"O'Brien", "7"}), [Is].EqualTo(1))
        ' 5 + 7 = 12, the two quantities just inserted.
        Assert.That(oData.ExecuteScalar("SELECT SUM(Qty) FROM Customer"), [Is].EqualTo(12))

        ' GetDataSet names the table "Customer" and returns a CDataSet, the type SaveDataSet is
        ' then given back.
        Dim ds As DataSet = oData.GetDataSet("SELECT Id, Name, Qty FROM Customer ORDER BY Id", "Customer")
        Assert.That(ds, [Is].InstanceOf(Of CDataSet))
        Assert.That(ds.Tables("Customer").Rows.Cast(Of DataRow).Select(Function(oRow) CStr(oRow("Name"))), [Is].EqualTo({"Ann", "O'Brien"}))
        ds.Tables(0).Rows(0)("Qty") = 50
        ' Id is left as Nothing so SQLite assigns the key.
        ds.Tables(0).Rows.Add(Nothing, "Cy", 1)
        ' 2 counts one update (Ann's Qty) and one insert (Cy).
        Assert.That(oData.SaveDataSet(ds), [Is].EqualTo(2))
        ' 50 + 7 + 1 = 58, so both the change and the new row reached the database.
        Assert.That(oData.ExecuteScalar("SELECT SUM(Qty) FROM Customer"), [Is].EqualTo(58))
        ' A failing statement gives 0 rows and is written to the log.
        Assert.That(oData.ExecuteNonQuery("INSERT INTO NoTable VALUES (1)"), [Is].EqualTo(0))
        ' The log's path comes from clsLogToFile. The statement text that failed is written into
        ' that file.
        Assert.That(File.ReadAllText(Base.clsLogToFile.Get_LogPathAndFileName()), Does.Contain("INSERT INTO NoTable VALUES (1)"))
        ' Each call closes the connection it opened.
        Assert.That(OpenOnTheDatabase(), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub Odbc_Transaction_CommitsAllStatements_OrRollsAllBack()
        Dim oData As New DataAccessOdbc(m_sConnection)
        ' Both statements succeed, and the count returned is 2, one row each.
        Assert.That(oData.ExecuteNonQueryTransactions({"INSERT INTO Customer (Name, Qty) VALUES ('Ann', 1)", "INSERT INTO Customer (Name, Qty) VALUES ('Bob', 2)"}), [Is].EqualTo(2))
        ' The second statement fails, so -1 comes back. Cy's insert, although it ran first, must
        ' be undone.
        Assert.That(oData.ExecuteNonQueryTransactions({"INSERT INTO Customer (Name, Qty) VALUES ('Cy', 3)", "INSERT INTO NoTable VALUES (1)"}), [Is].EqualTo(-1))
        ' Still 2 rows, only Ann and Bob: the rollback removed Cy.
        Assert.That(oData.ExecuteScalar("SELECT COUNT(*) FROM Customer"), [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub BusinessObject_RefusesASaveThatBreaksARule_AndSavesACleanOne()
        ' The example business object over the same connection. Its rules are read through
        ' BusinessRuleObject after each save.
        Dim oCustomers As New BaseExample.Customers(m_sConnection)
        oCustomers.ExecuteNonQuery("INSERT INTO Customer (Name, Qty) VALUES ('Ann', 5)")
        Dim ds As DataSet = oCustomers.Load()
        Dim oRow As DataRow = ds.Tables("Customer").Rows(0)

        oRow("Name") = ""
        oRow("Qty") = 500
        ' With a blank name and a quantity of 500, the save is refused as a whole and returns -1.
        Assert.That(oCustomers.SaveDataSet(ds), [Is].EqualTo(-1))
        ' EquivalentTo checks both rules are listed without fixing their order.
        Assert.That(oCustomers.BusinessRuleObject.BrokenRules.Cast(Of String), [Is].EquivalentTo({"Customer name is a required field", "At most 100 a customer"}))

        oRow("Name") = "Anne"
        oRow("Qty") = 6
        ' Once both values are valid, the save writes the one changed row.
        Assert.That(oCustomers.SaveDataSet(ds), [Is].EqualTo(1))
        ' The count is back to 0, so each save checks the rules afresh rather than keeping old
        ' failures.
        Assert.That(oCustomers.BusinessRuleObject.BrokenRuleCount, [Is].EqualTo(0))
        Assert.That(oCustomers.ExecuteScalar("SELECT Qty FROM Customer WHERE Name = 'Anne'"), [Is].EqualTo(6))

        ' With no table name the rules check the first table.
        oCustomers.TableName = Nothing
        oRow("Qty") = 500
        Assert.That(oCustomers.SaveDataSet(ds), [Is].EqualTo(-1))
        ' EqualTo checks the exact list: the name "Anne" passes, so only the quantity rule remains
        ' broken.
        Assert.That(oCustomers.BusinessRuleObject.BrokenRules.Cast(Of String), [Is].EqualTo({"At most 100 a customer"}))
    End Sub

    <Test>
    Public Sub RequiredFields_EmptyMeansBlankTextZeroOrNull_AndOtherTypesCountAsFilled()
        Dim ds As New DataSet
        Dim dt As DataTable = ds.Tables.Add("T")
        dt.Columns.Add("S", GetType(String))
        dt.Columns.Add("I", GetType(Integer))
        dt.Columns.Add("M", GetType(Decimal))
        dt.Columns.Add("D", GetType(Date))
        dt.Columns.Add("L", GetType(Long))
        dt.Columns.Add("N", GetType(String))
        ' One row whose every cell is "empty" in some sense: blank text, 0, 0D, Date.MinValue, 0L
        ' and a null.
        dt.Rows.Add("", 0, 0D, Date.MinValue, 0L, DBNull.Value)
        Dim oRule As New BaseExample.CustomerRule
        ' The rule's own required fields are cleared so that only the six added below count.
        oRule.RequiredFields.Clear()
        ' "I, Number" gives a field and, after the comma, the name used in the message, as the
        ' "Number" message below shows.
        For Each sField As String In {"S", "I, Number", "M", "D", "L", "N"}
            oRule.RequiredFields.Add(sField)
        Next
        Assert.That(oRule.CheckRequiredFields(ds, "T"), [Is].False)
        ' S (blank), I (zero, reported as Number), M (zero decimal) and N (null) are broken. The
        ' Date and Long columns count as filled even at MinValue and 0L.
        Assert.That(oRule.BrokenRules.Cast(Of String), [Is].EqualTo({"S is a required field", "Number is a required field", "M is a required field", "N is a required field"}))
    End Sub

    ''' <summary>
    ''' Orders 1 and 2 have a customer, order 3 has none, and customer 30 has no order. The orders'
    ''' customer column is named sKey.
    ''' </summary>
    Private Shared Sub OrdersAndCustomers(ByRef dtOrders As DataTable, ByRef dtCustomers As DataTable, ByVal sKey As String)
        dtOrders = New DataTable("Orders")
        dtOrders.Columns.Add("OrderId", GetType(Integer))
        dtOrders.Columns.Add(sKey, GetType(Integer))
        dtOrders.Rows.Add(1, 10)
        dtOrders.Rows.Add(2, 20)
        ' Customer 99 does not exist, so order 3 matches no customer.
        dtOrders.Rows.Add(3, 99)
        dtCustomers = New DataTable("Customers")
        dtCustomers.Columns.Add("CustId", GetType(Integer))
        dtCustomers.Columns.Add("Name", GetType(String))
        dtCustomers.Rows.Add(10, "Ann")
        dtCustomers.Rows.Add(20, "Bob")
        ' No order refers to 30, so Cy matches no order.
        dtCustomers.Rows.Add(30, "Cy")
    End Sub

    Private Shared Function Rows(ByVal dt As DataTable) As String()
        ' Cells are joined with commas, and a null cell shows as "-". A left-join miss therefore
        ' reads "3,99,-,-".
        Return dt.Rows.Cast(Of DataRow).Select(Function(oRow) String.Join(",", oRow.ItemArray.Select(Function(oValue) If(IsDBNull(oValue), "-", oValue.ToString)))).ToArray()
    End Function

    <Test>
    Public Sub JoinTables_InnerLeftRightAndFull()
        ' Matched rows come first, then unmatched orders, then unmatched customers. FULL is LEFT's
        ' rows plus RIGHT's extra row.
        Dim oExpected As New Dictionary(Of String, String()) From {
            {"INNER", {"1,10,10,Ann", "2,20,20,Bob"}},
            {"LEFT", {"1,10,10,Ann", "2,20,20,Bob", "3,99,-,-"}},
            {"RIGHT", {"1,10,10,Ann", "2,20,20,Bob", "-,-,30,Cy"}},
            {"FULL", {"1,10,10,Ann", "2,20,20,Bob", "3,99,-,-", "-,-,30,Cy"}}}
        ' The key columns have names of their own, or the same name in both tables.
        For Each oJoin In oExpected
            For Each sName As String In {"named", ""}
                ' "CustId" gives both key columns the same name; "CustRef" gives them different
                ' ones.
                For Each sKey As String In {"CustRef", "CustId"}
                    Dim dtOrders As DataTable = Nothing
                    Dim dtCustomers As DataTable = Nothing
                    OrdersAndCustomers(dtOrders, dtCustomers, sKey)
                    If sName = "" Then
                        dtOrders.TableName = ""
                        dtCustomers.TableName = ""
                    End If
                    ' Joined twice: the first join names unnamed tables, the second finds them named.
                    For iJoin As Integer = 1 To 2
                        ' The arguments are: left table, right table, left key column, right key
                        ' column, and the join type as text.
                        Dim dtJoined As DataTable = Base.clsDataSetUtility.JoinTables(dtOrders, dtCustomers, sKey, "CustId", oJoin.Key)
                        Assert.That(Rows(dtJoined), [Is].EqualTo(oJoin.Value), oJoin.Key & " " & sName & " " & sKey & " " & iJoin)
                        ' After each join neither source table may sit in a DataSet. A DataTable
                        ' that belongs to one DataSet cannot be added to another, so the caller's
                        ' tables stay free for reuse.
                        Assert.That(dtOrders.DataSet Is Nothing AndAlso dtCustomers.DataSet Is Nothing, [Is].True, "left in a DataSet")
                        ' Each column is named after its table and its own name.
                        If sName <> "" Then Assert.That(Base.clsDataSetUtility.ColumnsToArray(dtJoined), [Is].EqualTo({"Orders_OrderId", "Orders_" & sKey, "Customers_CustId", "Customers_Name"}))
                    Next
                Next
            Next
        Next
        ' A join type other than the four above throws ApplicationException.
        Assert.Throws(Of ApplicationException)(Sub() Base.clsDataSetUtility.JoinTables(New DataTable("A"), New DataTable("B"), "X", "Y", "CROSS"))
    End Sub

    <Test>
    Public Sub UnionDistinctAndAddIfDistinct()
        Dim dt As New DataTable("T")
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Qty", GetType(Integer))
        dt.Rows.Add("b", 1)
        dt.Rows.Add("a", 2)
        ' UnionTables appends the second table's rows after the first's and keeps duplicates: 2 +
        ' 2 = 4 rows.
        Dim dtUnion As DataTable = Base.clsDataSetUtility.UnionTables(dt, dt.Copy)
        Assert.That(Rows(dtUnion), [Is].EqualTo({"b,1", "a,2", "b,1", "a,2"}))
        ' SelectDistinct gives a one-column table of distinct values in sorted order: a before b,
        ' although b came first.
        Assert.That(Rows(Base.clsDataSetUtility.SelectDistinct(dtUnion, "Name")), [Is].EqualTo({"a", "b"}))
        ' A row is added only when the value is absent. The second call finds O'Brien already
        ' there and returns False.
        Assert.That(Base.clsDataSetUtility.AddValueToDtIfDistinct(dt, "Name", "O'Brien"), [Is].True)
        Assert.That(Base.clsDataSetUtility.AddValueToDtIfDistinct(dt, "Name", "O'Brien"), [Is].False)
        ' Column names in column order. Adding the O'Brien row left the columns as they were.
        Assert.That(Base.clsDataSetUtility.ColumnsToArray(dt), [Is].EqualTo({"Name", "Qty"}))
    End Sub

    <Test>
    Public Sub FindSortAndLocate()
        Dim dt As New DataTable("T")
        dt.Columns.Add("Name", GetType(String))
        For Each sName As String In {"cy", "Ann", "bob", "ann"}
            dt.Rows.Add(sName)
        Next
        ' Without the fourth argument the match ignores case, so "BOB" finds "bob".
        Assert.That(Base.clsDataSetUtility.FindFirstMatchingRowSort(dt, "Name", "BOB")("Name"), [Is].EqualTo("bob"))
        Assert.That(Base.clsDataSetUtility.FindFirstMatchingRowSort(dt, "Name", "bob", True), [Is].Not.Null)
        ' With True the match is case-sensitive, so "BOB" finds nothing.
        Assert.That(Base.clsDataSetUtility.FindFirstMatchingRowSort(dt, "Name", "BOB", True), [Is].Null)
        ' "ANN" matches both "Ann" and "ann".
        Assert.That(Base.clsDataSetUtility.FindAllMatchingRowsSort(dt, "Name", "ANN").Length, [Is].EqualTo(2))
        ' The index in the unsorted table: cy 0, Ann 1, bob 2, ann 3. A missing value gives -1.
        Assert.That(Base.clsDataSetUtility.FindTbRowByCellValueNoSort(dt, "Name", "bob"), [Is].EqualTo(2))
        Assert.That(Base.clsDataSetUtility.FindTbRowByCellValueNoSort(dt, "Name", "dan"), [Is].EqualTo(-1))
        Assert.That(Base.clsDataSetUtility.LocateValueInColumn(dt, "Name", "cy"), [Is].EqualTo(3))
        ' SortTable reorders dt itself, which is why Rows(dt) changes afterwards.
        Base.clsDataSetUtility.SortTable(dt, "Name")
        Assert.That(Rows(dt).Last(), [Is].EqualTo("cy"))
        ' A DataTable Select with LIKE ignores case by default, so 'a*' picks "Ann" and "ann".
        Assert.That(Rows(Base.clsDataSetUtility.DataRowToDataTable(dt.Select("Name LIKE 'a*'"))).Length, [Is].EqualTo(2))
        ' An empty array of rows gives Nothing, not an empty table.
        Assert.That(Base.clsDataSetUtility.DataRowToDataTable(New DataRow() {}), [Is].Null)

        ' A grid bound to a table goes past a row whose cell is null.
        Using oGrid As New DataGridView With {.BindingContext = New BindingContext}
            Dim dtBound As New DataTable
            dtBound.Columns.Add("Name", GetType(String))
            dtBound.Rows.Add(DBNull.Value)
            dtBound.Rows.Add("bob")
            oGrid.DataSource = dtBound
            ' Row 0's cell is null and is passed over; "bob" is found at row 1.
            Assert.That(Base.clsDataSetUtility.FindGridRowByCellValue(oGrid, "Name", "bob"), [Is].EqualTo(1))
            ' This overload takes three column names, then three values, and gives the same row 1.
            Assert.That(Base.clsDataSetUtility.FindGridRowByCellValue(oGrid, "Name", "Name", "Name", "bob", "bob", "bob"), [Is].EqualTo(1))
        End Using
    End Sub

    <Test>
    Public Sub DgvToDt_CopiesAnUnboundGrid_AndReturnsABoundGridsTable()
        ' An unbound grid whose columns are added with a name and a header text.
        Using oGrid As New DataGridView
            oGrid.Columns.Add("c1", "Path and File Name")
            oGrid.Columns.Add("c2", "Status")
            oGrid.AllowUserToAddRows = False
            oGrid.Rows.Add("/x/a.dgn", "ok")
            Dim dt As DataTable = Base.clsDataSetUtility.DgvToDt(oGrid)
            ' The copied table's columns take the grid's header texts, not its column names.
            Assert.That(Base.clsDataSetUtility.ColumnsToArray(dt), [Is].EqualTo({"Path and File Name", "Status"}))
            Assert.That(Rows(dt), [Is].EqualTo({"/x/a.dgn,ok"}))
            Dim dtBound As New DataTable
            oGrid.Columns.Clear()
            oGrid.DataSource = dtBound
            ' For a bound grid, the DataSource table itself comes back, not a copy.
            Assert.That(Base.clsDataSetUtility.DgvToDt(oGrid), [Is].SameAs(dtBound))
        End Using
    End Sub

End Class
