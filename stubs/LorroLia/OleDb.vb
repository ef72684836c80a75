' Stand-in for the Jet/OleDb provider of the Access database, compiled into LorroLia where the build
' is not on Windows: Mono has no OleDb (New OleDbConnection throws), and no machine here has Jet.
' These classes hold only the members DBManager calls and hand its SQL on to SQLite through
' Mono.Data.Sqlite, with the values of its ? placeholders in order; the database file is made from
' stubs/LorroLia/ZIMOSWDB.sql. Declared in the part's own source, they are taken before
' System.Data's classes of the same names.
Namespace Global.System.Data.OleDb

    Friend Class OleDbConnection

        Public Property ConnectionString As String
        Friend Verbindung As Global.Mono.Data.Sqlite.SqliteConnection

        'SQLite bekommt nur die Data Source; eine fehlende Datei ist ein Fehler, wie bei Jet.
        Public Sub Open()
            Dim teile As New Global.System.Data.Common.DbConnectionStringBuilder
            teile.ConnectionString = ConnectionString
            Dim sqlite As New Global.Mono.Data.Sqlite.SqliteConnectionStringBuilder
            sqlite.DataSource = CStr(teile("Data Source"))
            sqlite.FailIfMissing = True
            Verbindung = New Global.Mono.Data.Sqlite.SqliteConnection(sqlite.ConnectionString)
            Verbindung.Open()
        End Sub

    End Class

    Friend Class OleDbCommand

        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String)
            CommandText = cmdText
        End Sub

        Friend Function SqliteBefehl() As Global.Mono.Data.Sqlite.SqliteCommand
            Dim befehl As New Global.Mono.Data.Sqlite.SqliteCommand(CommandText, Connection.Verbindung)
            For Each wert As Object In Parameters.Werte
                befehl.Parameters.Add(New Global.Mono.Data.Sqlite.SqliteParameter With {.Value = wert})
            Next
            Return befehl
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using befehl As Global.Mono.Data.Sqlite.SqliteCommand = SqliteBefehl()
                Return befehl.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using befehl As Global.Mono.Data.Sqlite.SqliteCommand = SqliteBefehl()
                Return befehl.ExecuteScalar()
            End Using
        End Function

    End Class

    'Wie bei OleDb zählt nur die Reihenfolge, nicht der Name.
    Friend Class OleDbParameterCollection

        Friend ReadOnly Werte As New List(Of Object)

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Werte.Add(value)
        End Sub

    End Class

    Friend Class OleDbDataAdapter

        Public Property SelectCommand As OleDbCommand

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Using adapter As New Global.Mono.Data.Sqlite.SqliteDataAdapter(SelectCommand.SqliteBefehl())
                Return adapter.Fill(dataSet, srcTable)
            End Using
        End Function

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Using adapter As New Global.Mono.Data.Sqlite.SqliteDataAdapter(SelectCommand.SqliteBefehl())
                Return adapter.Fill(dataTable)
            End Using
        End Function

    End Class

    'Access' Aggregat Last: der Wert der letzten Zeile. Mono.Data.Sqlite meldet es beim ersten Open an (Attribut).
    <Global.Mono.Data.Sqlite.SqliteFunction(Name:="Last", Arguments:=1, FuncType:=Global.Mono.Data.Sqlite.FunctionType.Aggregate)>
    Friend Class AccessLast
        Inherits Global.Mono.Data.Sqlite.SqliteFunction

        Public Overrides Sub [Step](ByVal args() As Object, ByVal stepNumber As Integer, ByRef contextData As Object)
            contextData = args(0)
        End Sub

        Public Overrides Function Final(ByVal contextData As Object) As Object
            Return contextData
        End Function

    End Class

End Namespace
