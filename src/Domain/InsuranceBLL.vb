Namespace Cylaza.Mediware.CAS.Domain
    ' The page only creates it.
    Public Class InsuranceBLL
    End Class
End Namespace
