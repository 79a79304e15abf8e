Namespace Cylaza.Mediware.CAS.Domain
    Public Class PatientBLL

        Public Function GetPatientById(ByVal ptNo As String, ByVal arg2 As String, ByVal arg3 As String, ByVal arg4 As String, ByVal arg5 As String) As DataTable
            ' Passes every argument on to RegistrationBLL, which filters on ptNo alone.
            Return New RegistrationBLL().GetPatientById(ptNo, arg2, arg3, arg4, arg5)
        End Function

        ' The typed UHID in its stored form.
        Public Function PatientNumberConvert(ByVal uhid As String) As String
            ' Trims and upper-cases the UHID, so " u123s" becomes U123S, as the search test shows.
            Return uhid.Trim().ToUpper()
        End Function
    End Class
End Namespace
