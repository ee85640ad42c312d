' Base for validation rules that collect messages in BrokenRules instead of throwing. A subclass
' fills RequiredFields and overrides CheckRulesHook. BusinessObject.SaveDataSet clears the list,
' runs CheckRequiredFields and then the hook, and treats a nonzero BrokenRuleCount as failure.
Option Explicit On 

Imports System.Collections.Specialized

Namespace Business

Public MustInherit Class BusinessRule
    Public BrokenRules As New StringCollection
    Private _requiredFields As New StringCollection

    Public Property RequiredFields() As StringCollection
        Get
            Return _requiredFields
        End Get
        Set(ByVal Value As StringCollection)
            _requiredFields = Value
        End Set
    End Property

    Public ReadOnly Property BrokenRuleCount() As Integer
        Get
            Return BrokenRules.Count
        End Get
    End Property

    Public Sub AddBrokenRule(ByVal brokenRule As String)
        ' A message reported twice is stored once, so it counts once in BrokenRuleCount.
        If Not BrokenRules.Contains(brokenRule) Then
            BrokenRules.Add(brokenRule)
        End If
    End Sub

    Public Function CheckRequiredFields(ByVal ds As DataSet, ByVal tableName As String) As Boolean
        ' Only the first row of the named table is checked, and a table with no rows throws here.
        Dim dr As DataRow = ds.Tables(tableName).Rows(0)
        Dim sField As String
        Dim iPosition As Integer
        Dim sSourceField As String
        Dim sTargetField As String
        Dim sFieldType As String
        Dim bIsEmpty As Boolean

        For Each sField In RequiredFields
            sSourceField = ""
            sTargetField = ""
            ' An entry may be "column, label": the column is read and the label goes in the
            ' message. For example, "cust_nm, Customer name" reports "Customer name is a required
            ' field". Without a comma, or with the comma at position 0, the whole entry serves as
            ' both column and label.
            iPosition = sField.IndexOf(",")
            If iPosition > 0 Then
                sSourceField = sField.Substring(0, iPosition).Trim
                sTargetField = sField.Substring(iPosition + 1).Trim
            Else
                sSourceField = sField
                sTargetField = sField
            End If
            ' The type is that of the stored value, so a null column gives System.DBNull whatever
            ' its declared type.
            sFieldType = dr(sSourceField).GetType.ToString

            ' Empty means "" for strings and dates, 0 for Int32 and Decimal, and DBNull. Any other
            ' type falls to Case Else and counts as filled.
            Select Case sFieldType
                Case "System.String"
                    bIsEmpty = dr(sSourceField).ToString = ""
                Case "System.Int32"
                    bIsEmpty = (CInt(dr(sSourceField)) = 0)
                Case "System.DateTime"
                    bIsEmpty = dr(sSourceField).ToString = ""
                Case "System.Decimal"
                    bIsEmpty = CDec(dr(sSourceField)) = 0
                Case "System.DBNull"
                    bIsEmpty = True
                Case Else
                    bIsEmpty = False
            End Select
            If bIsEmpty Then
                AddBrokenRule(sTargetField & " is a required field")
            End If
        Next
        ' The result counts every message in the list, including any added before this call unless
        ' ClearBrokenRules ran first.
        Return (BrokenRuleCount = 0)
    End Function

    ''' <summary>
    ''' Does nothing by default. Subclasses override it and report problems through AddBrokenRule so
    ''' that SaveDataSet sees them.
    ''' </summary>
    Public Overridable Sub CheckRulesHook(ByVal ds As DataSet, ByVal tableName As String)
    End Sub

    Public Sub ClearBrokenRules()
        BrokenRules.Clear()
    End Sub

    Public Sub ClearRule(ByVal brokenRule As String)
        BrokenRules.Remove(brokenRule)
    End Sub

    Public Function GetBrokenRule(ByVal index As Integer) As String
        Return BrokenRules(index)
    End Function
End Class

End Namespace
