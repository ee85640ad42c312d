' A DataSet that carries the adapter that filled it, so SaveDataSet can reuse that adapter's
' SELECT to build its update commands.
Option Explicit On
Option Strict On

Namespace Data

Public Class CDataSet
    Inherits DataSet

    Private _dataAdapter As Common.DbDataAdapter

    Public Property DataAdapter() As Common.DbDataAdapter
        Get
            Return _dataAdapter
        End Get
        Set(ByVal da As Common.DbDataAdapter)
            _dataAdapter = da
        End Set
    End Property

End Class

End Namespace
