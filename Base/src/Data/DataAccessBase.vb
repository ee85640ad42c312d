' Defines the provider-independent contract that BusinessObject calls, and DataAccessOdbc and
' DataAccessOleDb implement it. Each subclass constructor sets ConnectionString, and it is read
' whenever a connection is created, so a change affects only later calls. The parameterised
' ExecuteNonQuery takes OLE DB type codes in both implementations.
Option Explicit On 

Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb

Namespace Data

Public MustInherit Class DataAccessBase
    Public ConnectionString As String

    Public MustOverride Function OpenConnection() As IDbConnection
    Public MustOverride Function CreateCommand(ByVal cmdText As String, ByVal connection As IDbConnection) As System.Data.IDbCommand
    Public MustOverride Function GetDataSet(ByVal command As String, ByVal tableName As String) As DataSet
    Public MustOverride Function SaveDataSet(ByVal ds As DataSet) As Integer
    Public MustOverride Function ExecuteNonQuery(ByVal sSQL As String) As Integer
    Public MustOverride Function ExecuteNonQuery(ByVal sSQL As String, ByVal sPara() As String, ByVal sDbType() As OleDbType, ByVal sValues() As String) As Integer
    Public MustOverride Function ExecuteNonQueryTransactions(ByVal sSQL() As String) As Integer

    Public MustOverride Function ExecuteScalar(ByVal sSQL As String) As Long
	Public MustOverride Function GetSchema(ByVal sCollectionName As String, ByRef sRestrictions() As String) As DataTable

End Class

End Namespace
