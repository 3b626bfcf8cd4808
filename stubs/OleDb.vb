' Stand-in for System.Data.OleDb and the Access database engine (Jet 4.0 / ACE 12.0), which Mono
' does not implement. It is compiled into the program only when it is not built on Windows, and
' the program's own OleDbConnection and OleDbDataAdapter then take the place of System.Data's.
' Fill hands the SQL, unchanged, to SQLite (Mono.Data.Sqlite) on the file that "Data Source"
' names, so the database is an SQLite file kept under its .mdb or .accdb name.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String = ""

        ''' <summary>
        ''' The file named by "Data Source", with backslashes made slashes for the native library.
        ''' </summary>
        Friend ReadOnly Property DataSource As String
            Get
                For Each strPart As String In Split(ConnectionString, ";")
                    If LCase(Trim(strPart)).StartsWith("data source=") Then
                        Return Replace(Mid(Trim(strPart), Len("data source=") + 1), "\", "/")
                    End If
                Next
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Fill opens and closes its own connection, so there is nothing left open here.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly strSQL As String
        Private ReadOnly oConnection As OleDbConnection

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            strSQL = selectCommandText
            oConnection = selectConnection
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Using oSqlite As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & oConnection.DataSource & ";Version=3;FailIfMissing=True")
                oSqlite.Open()
                Using oAdapter As New Mono.Data.Sqlite.SqliteDataAdapter(strSQL, oSqlite)
                    Return oAdapter.Fill(dataSet)
                End Using
            End Using
        End Function
    End Class

End Namespace
