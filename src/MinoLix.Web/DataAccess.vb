Imports System.Configuration
Imports System.Data.Common

Namespace MinoLix.Web
    ''' <summary>Runs SQL on the "App" connection string of Web.config; the values are bound as @p0, @p1, ...</summary>
    Public NotInheritable Class DataAccess
        Private Sub New()
        End Sub

        Private Shared Function CreateCommand(ByVal sql As String, ByVal values() As Object) As DbCommand
            Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("App")
            Dim connection As DbConnection = DbProviderFactories.GetFactory(settings.ProviderName).CreateConnection()
            connection.ConnectionString = settings.ConnectionString
            connection.Open()
            Dim command As DbCommand = connection.CreateCommand()
            command.CommandText = sql
            ' An empty values array adds no parameters, so SQL without placeholders also runs.
            For i As Integer = 0 To values.Length - 1
                Dim parameter As DbParameter = command.CreateParameter()
                parameter.ParameterName = "@p" & i
                parameter.Value = values(i)
                command.Parameters.Add(parameter)
            Next
            Return command
        End Function

        Public Shared Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            ' Both the command and the connection it opened are disposed when this block ends.
            Using command As DbCommand = CreateCommand(sql, values), connection As DbConnection = command.Connection
                Dim table As New DataTable
                ' DataTable.Load reads the whole result before the connection closes, so the
                ' returned table stays usable afterwards.
                table.Load(command.ExecuteReader())
                Return table
            End Using
        End Function

        Public Shared Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Using command As DbCommand = CreateCommand(sql, values), connection As DbConnection = command.Connection
                Return command.ExecuteNonQuery()
            End Using
        End Function
    End Class
End Namespace
