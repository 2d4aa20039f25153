' Stand-in for Oracle's client (Oracle.DataAccess.Client, ODP.NET), which cannot be had here.
' Only the members the program calls; every call is handed on to PostgreSQL through Npgsql.
' The connection string keeps Oracle's form: "User Id=...;Password=...;Data Source=host:port/database".
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Implements IDisposable

        Friend mcnn As NpgsqlConnection
        Public Property ConnectionString As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnn Is Nothing Then Return ConnectionState.Closed
                Return mcnn.State
            End Get
        End Property

        Public Sub Open()
            mcnn = New NpgsqlConnection(ToNpgsql(ConnectionString))
            mcnn.Open()
        End Sub

        Public Sub Close()
            If mcnn IsNot Nothing Then mcnn.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction(mcnn.BeginTransaction())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>Oracle の接続文字列 (Data Source=host:port/db) を Npgsql の形へ</summary>
        Private Shared Function ToNpgsql(ByVal strOracle As String) As String
            Dim b As New NpgsqlConnectionStringBuilder()
            For Each strPart As String In strOracle.Split(";"c)
                Dim i As Integer = strPart.IndexOf("="c)
                If i < 0 Then Continue For
                Dim strKey As String = strPart.Substring(0, i).Trim().ToUpperInvariant().Replace(" ", "")
                Dim strVal As String = strPart.Substring(i + 1).Trim()
                ' Only User Id, Password and Data Source carry over, so any other key that ODP.NET
                ' would honour is dropped, and a part with no "=" is skipped. For example, "Data
                ' Source=db1:5432/sales" gives Host db1, Port 5432 and Database sales.
                Select Case strKey
                    Case "USERID" : b.Username = strVal
                    Case "PASSWORD" : b.Password = strVal
                    Case "DATASOURCE"
                        Dim m As Match = Regex.Match(strVal, "^([^:/]+)(?::(\d+))?(?:/(.+))?$")
                        b.Host = m.Groups(1).Value
                        If m.Groups(2).Success Then b.Port = CInt(m.Groups(2).Value)
                        If m.Groups(3).Success Then b.Database = m.Groups(3).Value
                End Select
            Next
            Return b.ConnectionString
        End Function
    End Class

    Public Class OracleTransaction
        Friend mtrn As NpgsqlTransaction

        Friend Sub New(ByVal trn As NpgsqlTransaction)
            mtrn = trn
        End Sub

        Public Sub Commit()
            mtrn.Commit()
        End Sub
    End Class

    Public Class OracleParameter
        Public Property ParameterName As String
        Public Property Value As Object

        Public Sub New(ByVal strName As String, ByVal objValue As Object)
            ParameterName = strName
            Value = objValue
        End Sub
    End Class

    Public Class OracleParameterCollection
        Inherits List(Of OracleParameter)

        Public Overloads Function Add(ByVal strName As String, ByVal objValue As Object) As OracleParameter
            Dim prm As New OracleParameter(strName, objValue)
            MyBase.Add(prm)
            Return prm
        End Function
    End Class

    Public Class OracleCommand
        Implements IDisposable

        Public Property CommandText As String
        ''' <summary>
        ''' Kept but never read when the command runs, so a StoredProcedure setting has no effect
        ''' here, while ODP.NET calls the named procedure.
        ''' </summary>
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OracleConnection
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL
            Connection = cnn
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using cmd As NpgsqlCommand = ToNpgsql()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' 結果を読み切ってから返す：Npgsql は 1 接続に開いたリーダーを 1 つしか許さないが、
        ''' Oracle では読みながら同じ接続で別の SQL を実行できる。列名は Oracle と同じく大文字。
        ''' </summary>
        Public Function ExecuteReader() As OracleDataReader
            Dim dtb As New DataTable
            Using cmd As NpgsqlCommand = ToNpgsql()
                Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                    dtb.Load(rdr)
                End Using
            End Using
            For Each col As DataColumn In dtb.Columns
                col.ColumnName = col.ColumnName.ToUpperInvariant()
            Next
            Return New OracleDataReader(dtb.CreateDataReader())
        End Function

        ''' <summary>
        ''' Nothing is released here, unlike ODP.NET, because each execute builds and disposes its
        ''' own NpgsqlCommand.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Function ToNpgsql() As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(Rewrite(CommandText), Connection.mcnn)
            For Each prm As OracleParameter In Parameters
                ' Each placeholder is bound by name, with the colon dropped, so one value serves
                ' every :name occurrence. ODP.NET binds by position unless BindByName is set.
                cmd.Parameters.AddWithValue(prm.ParameterName.TrimStart(":"c), If(prm.Value, DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' PostgreSQL が受け付けない Oracle の書き方だけを置き換える：型、NOT NULL ENABLE、
        ''' CREATE TABLE の格納句、NVL、FROM DUAL、:name のバインド変数。
        ''' </summary>
        Friend Shared Function Rewrite(ByVal strSQL As String) As String
            Dim s As String = strSQL
            Const opt As RegexOptions = RegexOptions.IgnoreCase
            s = Regex.Replace(s, "\bVARCHAR2\b", "VARCHAR", opt)
            s = Regex.Replace(s, "\bNUMBER\b", "NUMERIC", opt)
            s = Regex.Replace(s, "\bNVL\s*\(", "COALESCE(", opt)
            s = Regex.Replace(s, "\s+FROM\s+DUAL\b", "", opt)
            s = Regex.Replace(s, "NOT\s+NULL\s+ENABLE", "NOT NULL", opt)
            If Regex.IsMatch(s, "^\s*CREATE\s+TABLE", opt) Then
                s = Regex.Replace(s, "STORAGE\s*\([^)]*\)", "", opt)
                s = Regex.Replace(s, "USING\s+INDEX|COMPUTE\s+STATISTICS|SEGMENT\s+CREATION\s+\w+|NOCOMPRESS|\bLOGGING\b|TABLESPACE\s+\w+|\bENABLE\b", "", opt)
                s = Regex.Replace(s, "\b(PCTFREE|PCTUSED|INITRANS|MAXTRANS)\s+\d+", "", opt)
            End If
            s = Regex.Replace(s, "(?<![:\w]):(\w+)", "@$1")
            Return s
        End Function
    End Class

    Public Class OracleDataReader
        Implements IDisposable

        Private ReadOnly mrdr As DbDataReader

        Friend Sub New(ByVal rdr As DbDataReader)
            mrdr = rdr
        End Sub

        Public Function Read() As Boolean
            Return mrdr.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Return mrdr.Item(strName)
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return mrdr.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal i As Integer) As String
            Return mrdr.GetName(i)
        End Function

        Public Function GetValue(ByVal i As Integer) As Object
            Return mrdr.GetValue(i)
        End Function

        Public Sub Close()
            mrdr.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
