' Stand-in for the Oracle client (Oracle.DataAccess.Client): the connection and transaction hand on
' to Npgsql on the local PostgreSQL, and the other stand-ins run their SQL through Query and Execute.
Imports Npgsql

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Private ReadOnly mcnn As New NpgsqlConnection

        Public Property ConnectionString As String
            Get
                Return mcnn.ConnectionString
            End Get
            Set(value As String)
                mcnn.ConnectionString = value
            End Set
        End Property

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

        ''' <summary>Runs a SELECT whose values stand as @p0, @p1, ... and returns its rows.</summary>
        Friend Function Query(ByVal strSQL As String, ParamArray values() As Object) As DataTable
            Dim dtb As New DataTable
            Using adp As New NpgsqlDataAdapter(Command(Nothing, strSQL, values))
                adp.Fill(dtb)
            End Using
            Return dtb
        End Function

        ''' <summary>Runs one statement in the transaction, with its values as @p0, @p1, ...</summary>
        Friend Function Execute(ByVal trn As OracleTransaction, ByVal strSQL As String, ParamArray values() As Object) As Integer
            Using cmd As NpgsqlCommand = Command(trn, strSQL, values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Function Command(ByVal trn As OracleTransaction, ByVal strSQL As String, ByVal values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(strSQL, mcnn, If(trn Is Nothing, Nothing, trn.mtrn))
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return cmd
        End Function
    End Class

    Public Class OracleTransaction
        Friend ReadOnly mtrn As NpgsqlTransaction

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

End Namespace
