' Wraps a data-access object, chosen by class name in the constructor, and adds a validation step
' before saves. Reads build a SELECT from FieldList and TableName and pass it, with TableName as
' the table to fill, to the data-access GetDataSet. SaveDataSet runs the attached BusinessRule, if
' one is set, and writes only when no rule is broken. The other methods pass straight through, so
' their results and error values are those of the chosen provider class.
Option Explicit On 

Imports Base.Data

Namespace Business

Public Class BusinessObject
    Private DataAccessObject As DataAccessBase
    Private _businessRuleObject As BusinessRule = Nothing
    Private _tableName As String
    ''' <summary>
    ''' Defaults to all columns, so GetDataSet() issues SELECT * until a list is set.
    ''' </summary>
    Private _fieldList As String = "*"

    Public Property BusinessRuleObject() As BusinessRule
        Get
            Return _businessRuleObject
        End Get
        Set(ByVal bro As BusinessRule)
            _businessRuleObject = bro
        End Set
    End Property

    Public WriteOnly Property SetConnectionString() As String
        Set(ByVal sConnectionString As String)
            ' Writes through to the data-access object, so it works only after the constructor has
            ' recognised the class name.
            DataAccessObject.ConnectionString = sConnectionString
        End Set
    End Property

	Public Property TableName() As String
		Get
			Return _tableName
		End Get
		Set(ByVal Value As String)
			_tableName = Value
		End Set
	End Property

	Public Property FieldList() As String
		Get
			Return _fieldList
		End Get
		Set(ByVal Value As String)
			_fieldList = Value
		End Set
	End Property

    Public Sub New(ByRef sConnectionString As String, ByRef sDataAccessClass As String)
		' Only the exact names DataAccessOdbc and DataAccessOleDb are matched; any other string
		' leaves DataAccessObject as Nothing.
		If sDataAccessClass = "DataAccessOdbc" Then
			DataAccessObject = New DataAccessOdbc(sConnectionString)
		ElseIf sDataAccessClass = "DataAccessOleDb" Then
			DataAccessObject = New DataAccessOleDb(sConnectionString)
		End If
	End Sub

	Protected Function GetDataSet() As DataSet
		Dim sSQL As String

		' Example: FieldList "ID, Name" and TableName "Customer" give SELECT ID, Name FROM
		' Customer.
		sSQL = "SELECT " & FieldList & " FROM " & TableName
		Return GetDataSet(sSQL)
	End Function

	Protected Function GetDataSet(ByRef command As String) As DataSet
		Return DataAccessObject.GetDataSet(command, TableName)
	End Function

	Public Function SaveDataSet(ByVal ds As DataSet) As Integer
		Dim saveOK As Boolean = True
		Dim sTempTableName As String

		If Not BusinessRuleObject Is Nothing Then
			' With no TableName set, the rules check the DataSet's first table by its own name
			' instead.
			If Trim(TableName) = "" Then
				sTempTableName = ds.Tables(0).ToString
			Else
				sTempTableName = TableName
			End If
			' The list is cleared first so that messages from an earlier save don't block this
			' one.
			BusinessRuleObject.ClearBrokenRules()
			BusinessRuleObject.CheckRequiredFields(ds, sTempTableName)
			BusinessRuleObject.CheckRulesHook(ds, sTempTableName)
			' Rules broken by the required-field check and by the hook both count, and a single
			' one blocks the save.
			saveOK = (BusinessRuleObject.BrokenRuleCount = 0)
		End If

		If saveOK Then
			Return DataAccessObject.SaveDataSet(ds)
		Else
			' -1 marks failed validation, and the messages stay on BusinessRuleObject for the
			' caller to read.
			Return -1
		End If
	End Function

	Public Function ExecuteNonQuery(ByVal sSQL As String) As Integer
		Return DataAccessObject.ExecuteNonQuery(sSQL)
	End Function

	Public Function ExecuteNonQuery(ByVal sSQL As String, ByVal sPara() As String, ByVal sDbType() As OleDb.OleDbType, ByVal sValues() As String) As Integer
		Return DataAccessObject.ExecuteNonQuery(sSQL, sPara, sDbType, sValues)
	End Function

    Public Function ExecuteNonQueryTransactions(ByVal sSQL() As String) As Integer
		Return DataAccessObject.ExecuteNonQueryTransactions(sSQL)
	End Function

	Public Function ExecuteScalar(ByVal sSQL As String) As Long
		Return DataAccessObject.ExecuteScalar(sSQL)
	End Function

	Public Function GetSchema(ByVal sCollectionName As String, ByRef sRestrictions() As String) As DataTable
		Return DataAccessObject.GetSchema(sCollectionName, sRestrictions)
	End Function
End Class

End Namespace
