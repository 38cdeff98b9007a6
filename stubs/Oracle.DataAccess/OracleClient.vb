' Stand-in for the Oracle client (Oracle.DataAccess.Client): only the members the program calls.
' It hands everything on to Npgsql 4.1.3.1 and a local PostgreSQL (stubs/pgstart.sh); SQL passes through unchanged.
Imports Npgsql

Public Class OracleConnection
    Friend mcnn As NpgsqlConnection

    Public Sub New()
        mcnn = New NpgsqlConnection()
    End Sub

    ''' <summary>"User Id=u;Password=p;Data Source=host:port/database" becomes Npgsql's form.</summary>
    Public Sub New(ByVal connectionString As String)
        Dim b As New System.Data.Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
        Dim src() As String = CStr(b("Data Source")).Split("/"c)
        Dim host() As String = src(0).Split(":"c)
        mcnn = New NpgsqlConnection(String.Format("Host={0};Port={1};Database={2};Username={3};Password={4}",
            host(0), If(host.Length > 1, host(1), "5432"), src(1), b("User Id"), b("Password")))
    End Sub

    Public ReadOnly Property State As ConnectionState
        Get
            Return mcnn.State
        End Get
    End Property

    Public Sub Open()
        mcnn.Open()
    End Sub

    Public Sub Close()
        mcnn.Close()
    End Sub

    Public Function BeginTransaction() As OracleTransaction
        Return New OracleTransaction(mcnn.BeginTransaction())
    End Function
End Class

Public Class OracleTransaction
    Private mtrn As NpgsqlTransaction

    Friend Sub New(ByVal trn As NpgsqlTransaction)
        mtrn = trn
    End Sub

    Public Sub Commit()
        mtrn.Commit()
    End Sub

    Public Sub Rollback()
        mtrn.Rollback()
    End Sub
End Class

Public Class OracleCommand
    Private mcmd As NpgsqlCommand
    Public ReadOnly Parameters As OracleParameterCollection

    Public Sub New(ByVal sql As String, ByVal conn As OracleConnection)
        mcmd = New NpgsqlCommand(sql, conn.mcnn)
        Parameters = New OracleParameterCollection(mcmd)
    End Sub

    Public Function ExecuteReader() As OracleDataReader
        Return New OracleDataReader(mcmd.ExecuteReader())
    End Function

    Public Function ExecuteNonQuery() As Integer
        Return mcmd.ExecuteNonQuery()
    End Function
End Class

Public Class OracleParameterCollection
    Private mcmd As NpgsqlCommand

    Friend Sub New(ByVal cmd As NpgsqlCommand)
        mcmd = cmd
    End Sub

    ''' <summary>
    ''' Parameters are bound by name here through Npgsql; ODP.NET's OracleCommand binds by position
    ''' unless BindByName is set, so there the order of the Add calls decides which placeholder gets
    ''' which value.
    ''' </summary>
    Public Sub Add(ByVal name As String, ByVal value As Object)
        mcmd.Parameters.AddWithValue(name, value)
    End Sub
End Class

Public Class OracleDataReader
    Private mdr As NpgsqlDataReader

    Friend Sub New(ByVal dr As NpgsqlDataReader)
        mdr = dr
    End Sub

    Public Function Read() As Boolean
        Return mdr.Read()
    End Function

    Default Public ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            Return mdr(i)
        End Get
    End Property

    Public Sub Close()
        mdr.Close()
    End Sub
End Class
