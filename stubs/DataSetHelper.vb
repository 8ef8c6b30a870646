' Stand-in for the outside DataSetHelper library (group-by helper for DataSets).
Namespace Global.DataSetHelper
    ''' <summary>
    ''' Groups the rows of a table into a new table. A field list reads like
    ''' "Zentrale, Hide, sum(MelderAnzahl) Total, MelderName, MelderID": each entry is a field or
    ''' an aggregate (sum, count, min, max, avg) of a field, optionally followed by a column name.
    ''' The rows of a group share the GroupBy fields and the plain fields written ahead of the
    ''' first aggregate (so Zentrale and Hide keep panels and hidden units apart); plain fields
    ''' after it take the group's first row.
    ''' </summary>
    Public Class DataSetHelper
        Public ds As System.Data.DataSet

        Public Sub New(ByVal DataSet As System.Data.DataSet)
            ds = DataSet
        End Sub

        ' The new table is not added to ds: the callers build "SListe" again on every call, and a
        ' table in the project's DataSet would be written into the saved project file.
        Public Function CreateGroupByTable(ByVal TableName As String, ByVal SourceTable As System.Data.DataTable, ByVal FieldList As String) As System.Data.DataTable
            Dim dt As New System.Data.DataTable(TableName)
            Dim f As String()
            For Each f In ParseFields(FieldList)
                Select Case f(0)
                    Case "count"
                        dt.Columns.Add(f(2), GetType(Integer))
                    Case "avg"
                        dt.Columns.Add(f(2), GetType(Double))
                    Case Else
                        dt.Columns.Add(f(2), SourceTable.Columns(f(1)).DataType)
                End Select
            Next
            Return dt
        End Function

        Public Sub InsertGroupByInto(ByVal DestTable As System.Data.DataTable, ByVal SourceTable As System.Data.DataTable, ByVal FieldList As String, ByVal RowFilter As String, ByVal GroupBy As String, ByVal Rollup As Boolean)
            Dim Fields As ArrayList = ParseFields(FieldList)
            Dim Keys As New ArrayList
            Dim f As String()
            Dim k As String
            For Each k In GroupBy.Split(","c)
                If k.Trim <> "" Then Keys.Add(k.Trim)
            Next
            For Each f In Fields
                If f(0) <> "" Then Exit For
                If Not Keys.Contains(f(1)) Then Keys.Add(f(1))
            Next

            Dim Rows As System.Data.DataRow() = SourceTable.Select(RowFilter, String.Join(", ", CType(Keys.ToArray(GetType(String)), String())))
            Dim Group As New ArrayList
            Dim i As Integer
            For i = 0 To Rows.Length - 1
                Group.Add(Rows(i))
                If i = Rows.Length - 1 OrElse Not SameKey(Rows(i), Rows(i + 1), Keys) Then
                    DestTable.Rows.Add(GroupRow(DestTable, Group, Fields, True))
                    Group.Clear()
                End If
            Next
            ' Rollup adds one total row over all rows; its plain fields stay empty.
            If Rollup And Rows.Length > 0 Then
                DestTable.Rows.Add(GroupRow(DestTable, New ArrayList(Rows), Fields, False))
            End If
        End Sub

        Private Function SameKey(ByVal a As System.Data.DataRow, ByVal b As System.Data.DataRow, ByVal Keys As ArrayList) As Boolean
            Dim k As String
            For Each k In Keys
                If Not a(k).Equals(b(k)) Then Return False
            Next
            Return True
        End Function

        Private Function GroupRow(ByVal DestTable As System.Data.DataTable, ByVal Group As ArrayList, ByVal Fields As ArrayList, ByVal WithPlain As Boolean) As System.Data.DataRow
            Dim NewRow As System.Data.DataRow = DestTable.NewRow()
            Dim f As String()
            Dim r As System.Data.DataRow
            Dim v As Object
            Dim n As Integer
            For Each f In Fields
                If f(0) = "" Then
                    If WithPlain Then NewRow(f(2)) = CType(Group(0), System.Data.DataRow)(f(1))
                Else
                    v = System.DBNull.Value
                    n = 0
                    For Each r In Group
                        If Not IsDBNull(r(f(1))) Then
                            n = n + 1
                            Select Case f(0)
                                Case "sum", "avg"
                                    If n = 1 Then v = r(f(1)) Else v = v + r(f(1))
                                Case "min"
                                    If n = 1 OrElse r(f(1)) < v Then v = r(f(1))
                                Case "max"
                                    If n = 1 OrElse r(f(1)) > v Then v = r(f(1))
                            End Select
                        End If
                    Next
                    If f(0) = "count" Then v = n
                    If f(0) = "avg" And n > 0 Then v = v / n
                    NewRow(f(2)) = v
                End If
            Next
            Return NewRow
        End Function

        ' One entry per field: {aggregate ("" for a plain field), source field, column name}.
        Private Function ParseFields(ByVal FieldList As String) As ArrayList
            Dim Fields As New ArrayList
            Dim s As String
            Dim Parts As String()
            Dim Agg As String
            Dim Field As String
            For Each s In FieldList.Split(","c)
                Parts = s.Trim.Split(New Char() {" "c}, System.StringSplitOptions.RemoveEmptyEntries)
                If Parts.Length = 0 Then Continue For
                Agg = ""
                Field = Parts(0)
                If Field.IndexOf("("c) > 0 Then
                    Agg = Field.Substring(0, Field.IndexOf("("c)).ToLower
                    Field = Field.Substring(Field.IndexOf("("c) + 1).TrimEnd(")"c)
                End If
                If Parts.Length > 1 Then
                    Fields.Add(New String() {Agg, Field, Parts(Parts.Length - 1)})
                Else
                    Fields.Add(New String() {Agg, Field, Field})
                End If
            Next
            Return Fields
        End Function
    End Class
End Namespace
