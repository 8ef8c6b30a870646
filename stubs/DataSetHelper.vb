' Stand-in for the outside DataSetHelper library (group-by helper for DataSets).
Namespace Global.DataSetHelper
    Public Class DataSetHelper
        Public ds As System.Data.DataSet

        Public Sub New(ByVal DataSet As System.Data.DataSet)
            ds = DataSet
        End Sub

        Public Function CreateGroupByTable(ByVal TableName As String, ByVal SourceTable As System.Data.DataTable, ByVal FieldList As String) As System.Data.DataTable
            Return Nothing
        End Function

        Public Sub InsertGroupByInto(ByVal DestTable As System.Data.DataTable, ByVal SourceTable As System.Data.DataTable, ByVal FieldList As String, ByVal RowFilter As String, ByVal GroupBy As String, ByVal Rollup As Boolean)
        End Sub
    End Class
End Namespace
