Namespace Diagnostics
    Public NotInheritable Class CurrentContext
        Private Sub New()
        End Sub

        ''' <summary>Writes to the ASP.NET trace of the current request.</summary>
        Public Shared Sub AddTraceInfo(ByVal className As String, ByVal methodName As String, ByVal info As String)
            System.Web.HttpContext.Current.Trace.Write(className, methodName & " " & info)
        End Sub
    End Class
End Namespace
