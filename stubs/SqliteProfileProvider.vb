' Stand-in for ASP.NET's SqlProfileProvider, which needs SQL Server: keeps each user's profile
' values in the site's SQLite database, in a table of its own that it creates where missing.
Imports System.Configuration
Imports System.Web.Profile

Public Class SqliteProfileProvider
    Inherits ProfileProvider

    ''' <summary>
    ''' This stub fixes the value at "/". SqlProfileProvider instead takes applicationName from the
    ''' provider's configuration.
    ''' </summary>
    Public Overrides Property ApplicationName As String = "/"

    Public Overrides Sub Initialize(ByVal name As String, ByVal config As Specialized.NameValueCollection)
        MyBase.Initialize(name, config)
        DataAccess.Execute("CREATE TABLE IF NOT EXISTS Profiles (UserName TEXT NOT NULL, Name TEXT NOT NULL, Value TEXT NOT NULL, PRIMARY KEY (UserName, Name))")
    End Sub

    Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
        Dim stored As DataTable = DataAccess.Query("SELECT Name, Value FROM Profiles WHERE UserName = @p0", context("UserName"))
        Dim values As New SettingsPropertyValueCollection
        For Each prop As SettingsProperty In collection
            Dim value As New SettingsPropertyValue(prop)
            ' A property with no stored row gets a new instance of its type here.
            ' SqlProfileProvider gives the DefaultValue configured for the property instead.
            value.PropertyValue = Activator.CreateInstance(prop.PropertyType)
            For Each row As DataRow In stored.Rows
                If CStr(row("Name")) = prop.Name Then value.PropertyValue = Convert.ChangeType(row("Value"), prop.PropertyType)
            Next
            values.Add(value)
        Next
        Return values
    End Function

    Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyValueCollection)
        For Each value As SettingsPropertyValue In collection
            DataAccess.Execute("INSERT OR REPLACE INTO Profiles (UserName, Name, Value) VALUES (@p0, @p1, @p2)", context("UserName"), value.Name, CStr(value.PropertyValue))
        Next
    End Sub

    ' The site calls none of what follows.
    Public Overrides Function DeleteProfiles(ByVal profiles As ProfileInfoCollection) As Integer
        ' SqlProfileProvider deletes the given profiles; this stub throws, as every method below
        ' does.
        Throw New NotSupportedException()
    End Function

    Public Overrides Function DeleteProfiles(ByVal usernames() As String) As Integer
        Throw New NotSupportedException()
    End Function

    Public Overrides Function DeleteInactiveProfiles(ByVal authenticationOption As ProfileAuthenticationOption, ByVal userInactiveSinceDate As Date) As Integer
        Throw New NotSupportedException()
    End Function

    Public Overrides Function GetNumberOfInactiveProfiles(ByVal authenticationOption As ProfileAuthenticationOption, ByVal userInactiveSinceDate As Date) As Integer
        Throw New NotSupportedException()
    End Function

    Public Overrides Function GetAllProfiles(ByVal authenticationOption As ProfileAuthenticationOption, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
        Throw New NotSupportedException()
    End Function

    Public Overrides Function GetAllInactiveProfiles(ByVal authenticationOption As ProfileAuthenticationOption, ByVal userInactiveSinceDate As Date, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
        Throw New NotSupportedException()
    End Function

    Public Overrides Function FindProfilesByUserName(ByVal authenticationOption As ProfileAuthenticationOption, ByVal usernameToMatch As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
        Throw New NotSupportedException()
    End Function

    Public Overrides Function FindInactiveProfilesByUserName(ByVal authenticationOption As ProfileAuthenticationOption, ByVal usernameToMatch As String, ByVal userInactiveSinceDate As Date, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
        Throw New NotSupportedException()
    End Function
End Class
