Namespace Cylaza.Mediware.CAS.Domain
    Public Class RegistrationBLL

        ' The patient's row; the callers show no meaning for the four other arguments.
        Public Function GetPatientById(ByVal ptNo As String, ByVal arg2 As String, ByVal arg3 As String, ByVal arg4 As String, ByVal arg5 As String) As DataTable
            Return GetDataTable("SELECT * FROM Patmast WHERE PT_NO = ?", ptNo)
        End Function
    End Class
End Namespace
