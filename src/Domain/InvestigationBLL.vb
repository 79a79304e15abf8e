Namespace Cylaza.Mediware.CAS.Domain
    ' The page only creates it.
    Public Class InvestigationBLL
    End Class
End Namespace
