' Stand-in for the Access (Jet) OLE DB provider, which is a Windows DLL and which Mono does not
' implement. Compiled into the program on builds that aren't Windows, it hands the work on to
' SQLite (Mono.Data.Sqlite) on the file that the connection string's Data Source names. Only what
' the program calls is here.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Enum OleDbType
        [Date]
        VarWChar
        [Double]
    End Enum

    Public Class OleDbConnection
        Implements IDisposable
        Friend ReadOnly Spojeni As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim nastaveni As New Common.DbConnectionStringBuilder()
            nastaveni.ConnectionString = connectionString
            ' Like Jet, a missing data file is an error, not a new empty database.
            Spojeni = New SqliteConnection("Data Source=" & CStr(nastaveni("Data Source")) & ";FailIfMissing=True")
        End Sub

        Public Sub Open()
            Spojeni.Open()
        End Sub

        Public Sub Close()
            Spojeni.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Spojeni.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly Prikaz As SqliteCommand
        Public ReadOnly Parameters As OleDbParameterCollection

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            ' Access's "select top N ..." is SQLite's "select ... limit N".
            Dim top = Text.RegularExpressions.Regex.Match(sql, "^\s*select\s+top\s+(\d+)\s+(.*)$", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
            If top.Success Then sql = "select " & top.Groups(2).Value & " limit " & top.Groups(1).Value
            Prikaz = New SqliteCommand(sql, connection.Spojeni)
            Parameters = New OleDbParameterCollection(Prikaz)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Prikaz.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Prikaz.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly Prikaz As SqliteCommand

        Friend Sub New(ByVal prikaz As SqliteCommand)
            Me.Prikaz = prikaz
        End Sub

        ' OLE DB binds the ? placeholders in the order the parameters are added, whatever their
        ' names, so the name is not passed on: SQLite binds unnamed parameters in order too.
        Public Function Add(ByVal name As String, ByVal type As OleDbType) As SqliteParameter
            Dim parametr As New SqliteParameter()
            Prikaz.Parameters.Add(parametr)
            Return parametr
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly Data As SqliteDataReader

        Friend Sub New(ByVal data As SqliteDataReader)
            Me.Data = data
        End Sub

        Public Function Read() As Boolean
            Return Data.Read()
        End Function

        Public Function GetInt32(ByVal i As Integer) As Integer
            Return Data.GetInt32(i)
        End Function

        Public Function GetString(ByVal i As Integer) As String
            Return Data.GetString(i)
        End Function

        Public Function GetDateTime(ByVal i As Integer) As Date
            Return Data.GetDateTime(i)
        End Function

        Public Function GetDouble(ByVal i As Integer) As Double
            Return Data.GetDouble(i)
        End Function

        Public Sub Close()
            Data.Close()
        End Sub
    End Class
End Namespace
