' Stand-in for System.Data.SqlServerCe (SQL Server Compact is Windows-only): the members the
' program calls, handing the work on to SQLite through Mono's Mono.Data.Sqlite. The data file
' named by DataSource is an SQLite database; the password is ignored.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    Public Class SqlCeConnection
        Implements IDisposable

        Friend ReadOnly Inner As New SqliteConnection()
        Private ReadOnly connectionString As String

        Public Sub New(ByVal connectionString As String)
            Me.connectionString = connectionString
        End Sub

        ' DataSource from the connection string, with |DataDirectory| resolved as ADO.NET does:
        ' the AppDomain's DataDirectory when set, else the program's folder.
        Private Shared Function DataSourcePath(ByVal connectionString As String) As String
            For Each part As String In connectionString.Split(";"c)
                Dim pair() As String = part.Split(New Char() {"="c}, 2)
                Dim key As String = pair(0).Replace(" ", "").ToLowerInvariant()
                If pair.Length = 2 AndAlso key = "datasource" Then
                    Dim dir As String = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)
                    If String.IsNullOrEmpty(dir) Then dir = AppDomain.CurrentDomain.BaseDirectory
                    Dim path As String = pair(1).Trim().Replace("|DataDirectory|", dir.TrimEnd("\"c, "/"c) & "\")
                    Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
                End If
            Next
            Throw New ArgumentException("The connection string names no DataSource.")
        End Function

        ' |DataDirectory| is resolved when the connection opens.
        Public Sub Open()
            Inner.ConnectionString = "Data Source=" & DataSourcePath(connectionString)
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class SqlCeCommand
        Implements IDisposable

        Private ReadOnly Inner As New SqliteCommand()
        Private conn As SqlCeConnection

        Public Property Connection() As SqlCeConnection
            Get
                Return conn
            End Get
            Set(ByVal value As SqlCeConnection)
                conn = value
                Inner.Connection = If(value Is Nothing, Nothing, value.Inner)
            End Set
        End Property

        Public Property CommandText() As String
            Get
                Return Inner.CommandText
            End Get
            Set(ByVal value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public ReadOnly Property Parameters() As SqlCeParameterCollection
            Get
                Return New SqlCeParameterCollection(Inner.Parameters)
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function

        ' Nothing when no row matches.
        Public Function ExecuteScalar() As Object
            Return Inner.ExecuteScalar()
        End Function

        Public Function ExecuteReader() As SqlCeDataReader
            Return New SqlCeDataReader(Inner.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class SqlCeParameterCollection
        Private ReadOnly Inner As SqliteParameterCollection

        Friend Sub New(ByVal parameters As SqliteParameterCollection)
            Inner = parameters
        End Sub

        ''' <summary>
        ''' AddWithValue returns nothing in this stub, unlike System.Data.SqlServerCe, whose
        ''' AddWithValue returns the SqlCeParameter it added.
        ''' </summary>
        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            Inner.AddWithValue(name, value)
        End Sub

        Public Sub Clear()
            Inner.Clear()
        End Sub
    End Class

    Public Class SqlCeDataReader
        Implements IDisposable

        Private ReadOnly Inner As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Inner = reader
        End Sub

        Public Function Read() As Boolean
            Return Inner.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return Inner(index)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class
End Namespace
