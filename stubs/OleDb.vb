' Stand-in for the Jet OLE DB provider (System.Data.OleDb), handing the SQL on to SQLite.
' Only the members the programs call. The Data Source (an .mdb, or an .XLS with Extended Properties "Excel ...")
' is an SQLite database file; a sheet [Name$] is the table Name. Other connection-string keys are not read.
Namespace Global.System.Data.OleDb

    ' The values are those of the matching DbType.
    Public Enum OleDbType
        [Integer] = System.Data.DbType.Int32
        VarChar = System.Data.DbType.String
    End Enum

    Public Class OleDbConnection
        Friend Inner As New Mono.Data.Sqlite.SqliteConnection
        Private mConnectionString As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString() As String
            Get
                Return mConnectionString
            End Get
            Set(ByVal value As String)
                mConnectionString = value
                Dim keys As New System.Data.Common.DbConnectionStringBuilder
                keys.ConnectionString = value
                Inner.ConnectionString = "Data Source=" & RealPath(CStr(keys("Data Source")).Replace("\", "/"))
            End Set
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        ' The Windows path's file on this machine: an existing name as it is, else the name matched case-insensitively.
        Private Shared Function RealPath(ByVal path As String) As String
            Dim folder As String = System.IO.Path.GetDirectoryName(path)
            If System.IO.File.Exists(path) Or System.IO.Directory.Exists(path) Or folder = "" Then Return path
            If Not System.IO.Directory.Exists(folder) Then folder = RealPath(folder)
            For Each entry As String In System.IO.Directory.GetFileSystemEntries(folder)
                If String.Compare(System.IO.Path.GetFileName(entry), System.IO.Path.GetFileName(path), True) = 0 Then Return entry
            Next
            Return System.IO.Path.Combine(folder, System.IO.Path.GetFileName(path))
        End Function
    End Class

    Public Class OleDbCommand
        Friend Inner As New Mono.Data.Sqlite.SqliteCommand
        Private mConnection As OleDbConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            Me.CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Property Connection() As OleDbConnection
            Get
                Return mConnection
            End Get
            Set(ByVal value As OleDbConnection)
                ' Setting Nothing throws here, because value.Inner is read, whereas OleDbCommand
                ' accepts a null connection.
                mConnection = value
                Inner.Connection = value.Inner
            End Set
        End Property

        Public Property CommandText() As String
            Get
                ' The getter gives back the text after the [Name$] rewrite, not the text that was
                ' set as OleDbCommand returns it.
                Return Inner.CommandText
            End Get
            Set(ByVal value As String)
                Inner.CommandText = System.Text.RegularExpressions.Regex.Replace(value, "\[(\w+)\$\]", "[$1]")
            End Set
        End Property

        Public ReadOnly Property Parameters() As OleDbParameterCollection
            Get
                Return New OleDbParameterCollection(Inner)
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbParameterCollection
        Private mCommand As Mono.Data.Sqlite.SqliteCommand

        Friend Sub New(ByVal command As Mono.Data.Sqlite.SqliteCommand)
            mCommand = command
        End Sub

        ' The name is not passed on: like Jet's, SQLite's ? placeholders take unnamed parameters in order.
        Public Sub Add(ByVal name As String, ByVal type As OleDbType, ByVal size As Integer, ByVal sourceColumn As String)
            ' A Sub in this stub, while OleDbParameterCollection.Add returns the new
            ' OleDbParameter.
            mCommand.Parameters.Add(New Mono.Data.Sqlite.SqliteParameter(CType(type, System.Data.DbType), size, sourceColumn))
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Friend Inner As New Mono.Data.Sqlite.SqliteDataAdapter
        Private mSelectCommand As OleDbCommand
        Private mInsertCommand As OleDbCommand

        Public Property SelectCommand() As OleDbCommand
            Get
                Return mSelectCommand
            End Get
            Set(ByVal value As OleDbCommand)
                mSelectCommand = value
                Inner.SelectCommand = value.Inner
            End Set
        End Property

        Public Property InsertCommand() As OleDbCommand
            Get
                Return mInsertCommand
            End Get
            Set(ByVal value As OleDbCommand)
                mInsertCommand = value
                Inner.InsertCommand = value.Inner
            End Set
        End Property

        Public Function Fill(ByVal dataSet As System.Data.DataSet, ByVal srcTable As String) As Integer
            Return Inner.Fill(dataSet, srcTable)
        End Function

        Public Function Update(ByVal dataTable As System.Data.DataTable) As Integer
            Return Inner.Update(dataTable)
        End Function

        Public Function Update(ByVal dataSet As System.Data.DataSet, ByVal srcTable As String) As Integer
            Return Inner.Update(dataSet, srcTable)
        End Function
    End Class

    Public Class OleDbCommandBuilder
        Private Inner As Mono.Data.Sqlite.SqliteCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            Inner = New Mono.Data.Sqlite.SqliteCommandBuilder(adapter.Inner)
        End Sub
    End Class

End Namespace
