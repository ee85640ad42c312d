' Implements the data-access contract over ODBC, with a new connection for each call that is
' closed before returning. OpenConnection hands back a connection that is already open, and the
' other methods build their commands on it. Statement failures are caught, passed with the
' statement text to clsError.FormatErrorText, and turned into Nothing, 0 or -1. GetDataSet keeps
' its adapter in a CDataSet so that SaveDataSet can derive insert, update and delete commands from
' the same SELECT.
Option Explicit On 
Option Strict On

Imports System.Data
Imports System.Data.Odbc

Namespace Data

Public Class DataAccessOdbc
	Inherits DataAccessBase

    Private DataAdapter As OdbcDataAdapter

    Public Sub New(ByRef sConnectionString As String)
        ConnectionString = sConnectionString
    End Sub

    Public Overrides Function CreateCommand(ByVal cmdText As String, ByVal connection As IDbConnection) As System.Data.IDbCommand
        Return New OdbcCommand(cmdText, CType(connection, OdbcConnection))
    End Function

    Public Overrides Function OpenConnection() As System.Data.IDbConnection
        Dim cnConnection As IDbConnection

        cnConnection = New OdbcConnection(ConnectionString)
        ' Unlike the OLE DB version, the connection comes back open, so callers in this class
        ' never call Open.
        cnConnection.Open()
        Return cnConnection
    End Function

    Public Overrides Function GetDataSet(ByVal command As String, ByVal tableName As String) As System.Data.DataSet
        Dim dbConnection As IDbConnection
        Dim dbCommand As IDbCommand
		Dim ds As CDataSet

		Try
			dbConnection = Me.OpenConnection()
			dbCommand = Me.CreateCommand(command, dbConnection)
			ds = New CDataSet
			ds.DataAdapter = New Odbc.OdbcDataAdapter(CType(dbCommand, Odbc.OdbcCommand))
			ds.DataAdapter.Fill(ds, tableName)
			Return ds
		Catch ex As Exception
			clsError.FormatErrorText(ex, command)
			' A failed read gives Nothing, so callers must check the result before use.
			Return Nothing
		Finally
			' Fill leaves open a connection it found open. SaveDataSet's adapter opens it again.
			If Not dbConnection Is Nothing Then dbConnection.Close()
		End Try
	End Function

    Public Overrides Function SaveDataSet(ByVal ds As System.Data.DataSet) As Integer
        Dim da As OdbcDataAdapter
        Dim cb As OdbcCommandBuilder

        ' Only a CDataSet brings the adapter, and with it the SELECT, from which the command
        ' builder derives its commands.
        If TypeOf ds Is CDataSet Then
            Dim ods As CDataSet
            ods = CType(ds, CDataSet)
            da = CType(ods.DataAdapter, OdbcDataAdapter)
        Else
            da = New OdbcDataAdapter
        End If

        ' The builder takes the SELECT's source table and key, so the query must cover a single
        ' table that has a primary or unique key.
        cb = New OdbcCommandBuilder(da)
		da.DeleteCommand = cb.GetDeleteCommand()
		da.UpdateCommand = cb.GetUpdateCommand()
        da.InsertCommand = cb.GetInsertCommand()
		' Only the first table is written, matched by name to the table that Fill created. Update
		' returns the number of rows changed, and its errors are not caught here.
		Return da.Update(ds, ds.Tables(0).ToString)
    End Function

    Public Overrides Function ExecuteNonQuery(ByVal sSQL As String) As Integer
		Dim oCmd As OdbcCommand

        Try
            oCmd = New OdbcCommand(sSQL, CType(OpenConnection(), OdbcConnection))
            Return oCmd.ExecuteNonQuery
        Catch ex As Exception
            clsError.FormatErrorText(ex, sSQL)
            ' A result of 0 on failure looks the same as a statement that affected no rows.
            Return 0
        Finally
            ' Closes the connection that OpenConnection opened.
            If Not oCmd Is Nothing Then oCmd.Connection.Close()
        End Try
    End Function

    Public Overrides Function ExecuteNonQuery(ByVal sSQL As String, ByVal sPara() As String, ByVal sDbType() As OleDb.OleDbType, ByVal sValues() As String) As Integer
        Dim oCmd As OdbcCommand
        Dim iRec As Integer
        Dim iCnt As Integer

        Try
            oCmd = New OdbcCommand(sSQL, CType(OpenConnection(), OdbcConnection))
            ' ODBC binds the ? placeholders by position, in the order of sValues. The values go as
            ' text and the data source converts them to the column types.
            For iCnt = 0 To UBound(sValues)
                ' sPara needs at least as many entries as sValues. An empty sValues array adds no
                ' parameters.
                oCmd.Parameters.AddWithValue(sPara(iCnt), sValues(iCnt))
            Next iCnt
            iRec = oCmd.ExecuteNonQuery
            Return iRec
        Catch ex As Exception
            clsError.FormatErrorText(ex, sSQL)
            Return 0
        Finally
            If Not oCmd Is Nothing Then oCmd.Connection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Runs every statement in one transaction. It returns the total rows affected, or -1 if any
    ''' statement fails and all are rolled back.
    ''' </summary>
    Public Overrides Function ExecuteNonQueryTransactions(ByVal sSQL() As String) As Integer
        Dim cmd As OdbcCommand = New OdbcCommand
        Dim conn As OdbcConnection
        Dim trans As OdbcTransaction = Nothing
        Dim iCnt As Integer
        Dim iRec As Integer

        Try
            conn = CType(OpenConnection(), OdbcConnection)
            Try
                trans = conn.BeginTransaction()
                cmd.Connection = conn
                cmd.Transaction = trans
                For iCnt = LBound(sSQL) To UBound(sSQL)
                    cmd.CommandText = sSQL(iCnt)
                    ' Rows affected are summed across the statements: for example, 2, 0 and 5 rows
                    ' give 7.
                    iRec += cmd.ExecuteNonQuery()
                Next iCnt
                trans.Commit()
            Catch e As Exception
                ' iCnt still holds the index of the failing statement, so that statement's text is
                ' reported.
                clsError.FormatErrorText(e, sSQL(iCnt))
                Try
                    ' Rollback errors are ignored so that -1 is still returned. If
                    ' BeginTransaction failed, trans is Nothing and that error is swallowed too.
                    trans.Rollback()
                Catch
                End Try
                Return -1
            Finally
                ' This runs on the Return -1 path as well, so the connection is closed either way.
                conn.Close()
            End Try
        Catch e As Exception
            ' Reached only when opening the connection fails, so the first statement is reported.
            clsError.FormatErrorText(e, sSQL(iCnt))
            Return -1
        End Try
        Return iRec
    End Function

    Public Overrides Function ExecuteScalar(ByVal sSQL As String) As Long
        Dim oCmd As OdbcCommand
        Dim oConn As OdbcConnection

        ' The connection is opened outside the Try, so a failed open reaches the caller instead of
        ' returning 0.
        oConn = CType(OpenConnection(), OdbcConnection)

        Try
			oCmd = New OdbcCommand(sSQL, oConn)
			' An error or a DBNull result returns 0, and either is written to clsError.
			Return CLng(oCmd.ExecuteScalar)
		Catch ex As Exception
            clsError.FormatErrorText(ex, sSQL)
            Return 0
        Finally
            oConn.Close()
        End Try
    End Function

    Public Overrides Function GetSchema(ByVal sCollectionName As String, ByRef sRestrictions() As String) As System.Data.DataTable
        Dim cn As OdbcConnection

        cn = CType(OpenConnection(), OdbcConnection)
        Try
            ' An empty or Nothing collection name returns the list of available schema
            ' collections.
            If Len(sCollectionName) > 0 Then
                Return cn.GetSchema(sCollectionName, sRestrictions)
            Else
                Return cn.GetSchema
            End If
        Catch ex As Exception
            clsError.FormatErrorText(ex, sCollectionName)
            Return Nothing
        Finally
            cn.Close()
        End Try

    End Function

End Class

End Namespace
