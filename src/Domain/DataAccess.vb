Imports System.Configuration
Imports Npgsql
Imports NpgsqlTypes

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>Runs the BLLs' SQL against the database that Web.config names; every value goes as a parameter.</summary>
    Friend Class DataAccess

        Public Shared Function OpenConnection() As NpgsqlConnection
            Dim cn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("opbills").ConnectionString)
            cn.Open()
            Return cn
        End Function

        ''' <summary>A command of the connection (and transaction, where one is given); args are pairs of a parameter's name and its value.</summary>
        Public Shared Function Command(ByVal cn As NpgsqlConnection, ByVal tx As NpgsqlTransaction, ByVal sql As String, ByVal ParamArray args() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, cn, tx)
            For i As Integer = 0 To args.Length - 1 Step 2
                Dim value As Object = args(i + 1)
                If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "") OrElse (TypeOf value Is DateTime AndAlso CDate(value) = DateTime.MinValue) Then
                    value = DBNull.Value
                End If
                Dim parameter As New NpgsqlParameter(CStr(args(i)), value)
                ' Text and NULL go untyped, so that the column's own type (a number, a date) reads them.
                If value Is DBNull.Value OrElse TypeOf value Is String Then parameter.NpgsqlDbType = NpgsqlDbType.Unknown
                cmd.Parameters.Add(parameter)
            Next
            Return cmd
        End Function

        Public Shared Function GetTable(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
            Dim dt As New DataTable
            Using cn As NpgsqlConnection = OpenConnection(), adapter As New NpgsqlDataAdapter(Command(cn, Nothing, sql, args))
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>The first column of the first row, or Nothing where there is no row.</summary>
        Public Shared Function GetValue(ByVal sql As String, ByVal ParamArray args() As Object) As Object
            Using cn As NpgsqlConnection = OpenConnection(), cmd As NpgsqlCommand = Command(cn, Nothing, sql, args)
                Dim value As Object = cmd.ExecuteScalar()
                Return If(value Is DBNull.Value, Nothing, value)
            End Using
        End Function

        ''' <summary>Inserts a DTO as a row of the table, each property into the column of its name;
        ''' values are pairs of a column and the value it takes instead.</summary>
        Public Shared Sub Insert(ByVal cn As NpgsqlConnection, ByVal tx As NpgsqlTransaction, ByVal table As String, ByVal dto As Object, ByVal ParamArray values() As Object)
            Dim columns As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each prop As Reflection.PropertyInfo In dto.GetType().GetProperties()
                If Not prop.PropertyType.IsGenericType Then columns(prop.Name) = prop.GetValue(dto)
            Next
            For i As Integer = 0 To values.Length - 1 Step 2
                columns(CStr(values(i))) = values(i + 1)
            Next
            Dim sql As String = "INSERT INTO " & table & " (" & String.Join(", ", columns.Keys) & ") VALUES (@" & String.Join(", @", columns.Keys) & ")"
            Command(cn, tx, sql, columns.SelectMany(Function(c) New Object() {c.Key, c.Value}).ToArray()).ExecuteNonQuery()
        End Sub

    End Class

End Namespace
