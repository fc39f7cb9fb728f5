Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' The data layer's access to the hospital database (PostgreSQL through Npgsql), with the
    ''' connection string "HospitalDb" from the configuration. Values go to the SQL as parameters
    ''' @p0, @p1, ... in the order they are given.
    ''' </summary>
    Public Class ClassDbFunctions

        Private Shared Function OpenConnection() As NpgsqlConnection
            Dim conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("HospitalDb").ConnectionString)
            conn.Open()
            Return conn
        End Function

        Private Shared Function CreateCommand(ByVal conn As NpgsqlConnection, ByVal sql As String, ByVal values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Function GetDataTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using conn As NpgsqlConnection = OpenConnection()
                Using da As New NpgsqlDataAdapter(CreateCommand(conn, sql, values))
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        Public Function ExecuteNonQuery(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Using conn As NpgsqlConnection = OpenConnection()
                Return CreateCommand(conn, sql, values).ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' The page joins related patient numbers as P1','P2 for an IN list; this splits them
        ''' back into an array, to be passed as one parameter, CObj(...) so that the ParamArray does
        ''' not spread it, and compared with = ANY(@pN).
        ''' </summary>
        Public Shared Function SplitPatientNumbers(ByVal ptNos As String) As String()
            Return (ptNos & "").Split(New String() {"','"}, StringSplitOptions.RemoveEmptyEntries)
        End Function
    End Class
End Namespace
