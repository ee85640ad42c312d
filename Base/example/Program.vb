' An example of Base for a caller: a business object over an SQLite file, through ODBC, whose rules
' refuse a save that breaks them.
Imports Base.Business

''' <summary>
''' A customer needs a name, and takes at most 100 items.
''' </summary>
Public Class CustomerRule
    Inherits BusinessRule

    Public Sub New()
        RequiredFields.Add("Name, Customer name")
    End Sub

    Public Overrides Sub CheckRulesHook(ByVal ds As DataSet, ByVal tableName As String)
        ' Only the first row of the table is checked, and a DBNull Qty makes CInt throw.
        If CInt(ds.Tables(tableName).Rows(0)("Qty")) > 100 Then AddBrokenRule("At most 100 a customer")
    End Sub
End Class

Public Class Customers
    Inherits BusinessObject

    Public Sub New(ByVal sConnectionString As String)
        MyBase.New(sConnectionString, "DataAccessOdbc")
        TableName = "Customer"
        FieldList = "Id, Name, Qty"
        BusinessRuleObject = New CustomerRule
    End Sub

    Public Function Load() As DataSet
        Return GetDataSet()
    End Function
End Class

Module Program
    Sub Main()
        Dim sDatabase As String = IO.Path.Combine(IO.Path.GetTempPath(), "customers.db")
        ' Deleting first gives each run a fresh database, and File.Delete does nothing when the
        ' file is absent.
        IO.File.Delete(sDatabase)
        Dim oCustomers As New Customers("Driver=SQLite3;Database=" & sDatabase)
        ' The table must exist before Load can read it.
        oCustomers.ExecuteNonQuery("CREATE TABLE Customer (Id INTEGER PRIMARY KEY, Name TEXT, Qty INTEGER)")
        ' Id is left out of the insert, because SQLite assigns an INTEGER PRIMARY KEY itself.
        oCustomers.ExecuteNonQuery("INSERT INTO Customer (Name, Qty) VALUES (?, ?)", {"Name", "Qty"}, {OleDb.OleDbType.VarChar, OleDb.OleDbType.Integer}, {"Ann", "5"})

        Dim ds As DataSet = oCustomers.Load()
        ' Row 0 is the single row inserted above.
        ds.Tables("Customer").Rows(0)("Qty") = 500
        Console.WriteLine("Save with 500 items: " & oCustomers.SaveDataSet(ds) & " (" & String.Join("; ", oCustomers.BusinessRuleObject.BrokenRules.Cast(Of String)) & ")")
        ' The same DataSet is reused with a value inside the limit.
        ds.Tables("Customer").Rows(0)("Qty") = 50
        Console.WriteLine("Save with 50 items: " & oCustomers.SaveDataSet(ds) & " row saved")
        ' The stored sum shows whether 500 or 50 reached the file.
        Console.WriteLine("Items in the database: " & oCustomers.ExecuteScalar("SELECT SUM(Qty) FROM Customer"))
    End Sub
End Module
