' Implements the data-access contract over OLE DB, with a new connection for each call. Here
' OpenConnection only creates the connection, so each method opens it and closes it in a Finally.
' Most failures are passed with the statement text to clsError.FormatErrorText and turned into
' Nothing, 0 or -1, and the error value differs between methods. GetDataSet keeps its adapter in a
' CDataSet for SaveDataSet to reuse.
Option Explicit On 

Imports System.Data
Imports System.Data.OleDb

Namespace Data

Public Class DataAccessOleDb
    Inherits DataAccessBase

    Public Sub New(ByRef sConnectionString As String)
        ConnectionString = sConnectionString
    End Sub

    Public Overrides Function CreateCommand(ByVal cmdText As String, ByVal connection As IDbConnection) As System.Data.IDbCommand
        Return New OleDbCommand(cmdText, CType(connection, OleDbConnection))
    End Function

    Public Overrides Function OpenConnection() As System.Data.IDbConnection
        Dim oConn As OleDbConnection

        oConn = New OleDbConnection(ConnectionString)
        ' The connection is returned closed, so each caller must call Open before executing
        ' anything on it.
        Return oConn
    End Function

    Public Overrides Function GetDataSet(ByVal command As String, ByVal tableName As String) As System.Data.DataSet
        Dim dbConnection As IDbConnection
        Dim dbCommand As IDbCommand
        Dim ds As CDataSet

        Try
            dbConnection = OpenConnection()
            dbCommand = CreateCommand(command, dbConnection)
            ds = New CDataSet
            ds.DataAdapter = New OleDbDataAdapter(CType(dbCommand, OleDbCommand))
            ' Fill opens a closed connection itself and closes it again afterwards, so no Open is
            ' needed here.
            ds.DataAdapter.Fill(ds, tableName)
            Return ds
        Catch ex As Exception
            clsError.FormatErrorText(ex, command)
            Return Nothing
        End Try
    End Function

    Public Overrides Function SaveDataSet(ByVal ds As System.Data.DataSet) As Integer
        Dim da As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder

        If TypeOf ds Is CDataSet Then
            Dim ods As CDataSet
            ods = CType(ds, CDataSet)
            ' A CDataSet brings the adapter and SELECT from GetDataSet, and a plain DataSet gets
            ' an adapter with no SELECT for the builder.
            da = CType(ods.DataAdapter, OleDbDataAdapter)
        Else
            da = New OleDbDataAdapter
        End If

		cb = New OleDbCommandBuilder(da)
        da.DeleteCommand = cb.GetDeleteCommand()
        da.UpdateCommand = cb.GetUpdateCommand()
        ' The commands come from the SELECT's source table and key, which must therefore name a
        ' single table that has a key.
        da.InsertCommand = cb.GetInsertCommand()
		Try
			' Update opens and closes the adapter's connection itself and returns the number of
			' rows written from the first table. An error returns 0.
			Return da.Update(ds, ds.Tables(0).ToString)
		Catch ex As Exception
			clsError.FormatErrorText(ex, "")
			Return 0
		End Try
    End Function

    Public Overrides Function ExecuteNonQuery(ByVal sSQL As String) As Integer
        Dim oCmd As OleDbCommand
        Dim oConn As OleDbConnection

        oConn = CType(OpenConnection(), OleDbConnection)
        Try
            oConn.Open()
            oCmd = New OleDbCommand(sSQL, oConn)
            Return oCmd.ExecuteNonQuery
        Catch ex As Exception
            clsError.FormatErrorText(ex, sSQL)
            ' Here -1 marks failure, which keeps it apart from zero rows affected.
            Return -1
        Finally
            oConn.Close()
        End Try
    End Function

    Public Overrides Function ExecuteNonQuery(ByVal sSQL As String, ByVal sPara() As String, ByVal sDbType() As OleDbType, ByVal sValues() As String) As Integer
        Dim oCmd As OleDbCommand
        Dim oConn As OleDbConnection
        Dim iRec As Integer
        Dim iCnt As Integer

        oConn = CType(OpenConnection(), OleDbConnection)
        Try
            oConn.Open()
            oCmd = New OleDbCommand(sSQL, oConn)
            For iCnt = 0 To UBound(sValues)
                ' Each parameter takes its OLE DB type from sDbType. OLE DB binds by position, so
                ' the order must match the ? placeholders: with sValues ("5", "Smith"), "5" fills
                ' the first ? and "Smith" the second.
                oCmd.Parameters.Add(sPara(iCnt), sDbType(iCnt)).Value = sValues(iCnt)
            Next iCnt
            iRec = oCmd.ExecuteNonQuery
            Return iRec
        Catch ex As Exception
            clsError.FormatErrorText(ex, sSQL)
            ' Failure here returns 0, not the -1 of the single-statement overload.
            Return 0
        Finally
            oConn.Close()
        End Try
    End Function

    Public Overrides Function ExecuteNonQueryTransactions(ByVal sSQL() As String) As Integer
        Dim cmd As OleDbCommand = New OleDbCommand
        ' The connection is created closed. Because Open sits inside the outer Try, a failed open
        ' is reported and returns -1.
        Dim conn As OleDbConnection = CType(OpenConnection(), OleDbConnection)
        Dim trans As OleDbTransaction = Nothing
        Dim iCnt As Integer
        Dim iRec As Integer

        Try
            cmd.Connection = conn
            conn.Open()
            Try
                ' With ReadCommitted, other connections see none of these changes until Commit.
                trans = conn.BeginTransaction(IsolationLevel.ReadCommitted)
                cmd.Connection = conn
                cmd.Transaction = trans
                'Iterate on the commands array
                For iCnt = LBound(sSQL) To UBound(sSQL)
                    'Load the current cmd
                    cmd.CommandText = sSQL(iCnt)
                    'Execute the current command
                    iRec += cmd.ExecuteNonQuery()
                Next iCnt
                trans.Commit()
            Catch e As Exception
                ' iCnt still points at the failing statement. Rollback errors below are ignored so
                ' that -1 is still returned.
                clsError.FormatErrorText(e, sSQL(iCnt))
                'Roll back if there is a problem
                Try
                    trans.Rollback()
                Catch
                End Try
                Return -1
            Finally
                conn.Close()
            End Try
        Catch e As Exception
            ' Reached when Open fails, while iCnt is still 0, so the first statement's text is
            ' reported.
            clsError.FormatErrorText(e, sSQL(iCnt))
            Return -1
        End Try
        Return iRec
    End Function

    Public Overrides Function ExecuteScalar(ByVal sSQL As String) As Long
        Dim oCmd As OleDbCommand
        Dim oConn As OleDbConnection

        oConn = CType(OpenConnection(), OleDbConnection)
        Try
            oConn.Open()
            oCmd = New OleDbCommand(sSQL, oConn)
            ' A query that returns no rows gives Nothing, which converts to 0. A DBNull or
            ' non-numeric value makes CLng throw, which is caught and also returns 0.
            Return CLng(oCmd.ExecuteScalar)
        Catch ex As Exception
            clsError.FormatErrorText(ex, sSQL)
            Return 0
        Finally
            oConn.Close()
        End Try
    End Function

    Public Overrides Function GetSchema(ByVal sCollectionName As String, ByRef sRestrictions() As String) As System.Data.DataTable
        Dim oConn As OleDbConnection

        oConn = CType(OpenConnection(), OleDbConnection)
        ' Open is outside the Try and there is no Catch, so errors from Open or GetSchema reach
        ' the caller. The Finally closes the connection once it is open.
        oConn.Open()
        Try
            If Len(sCollectionName) > 0 Then
                Return oConn.GetSchema(sCollectionName, sRestrictions)
            Else
                Return oConn.GetSchema()
            End If
        Finally
            oConn.Close()
        End Try

    End Function


End Class

End Namespace
