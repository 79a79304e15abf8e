Namespace Cylaza.Mediware.CAS.Domain
    Public Class PAssessmentBLL

        Public Function GetCompanyName(ByVal filter As String) As DataTable
            ' The filter is a parameter inside CONCAT, so it matches anywhere within the company
            ' name.
            Return GetDataTable("SELECT CUC_NAME, CU_CODE FROM Companymast WHERE CUC_NAME LIKE CONCAT('%', ?, '%') ORDER BY CUC_NAME", filter)
        End Function

        Public Function GetInsurence(ByVal filter As String) As DataTable
            ' The columns are renamed InsuranceName and InsuranceCode, unlike GetCompanyName,
            ' which keeps the table's own names.
            Return GetDataTable("SELECT INC_NAME AS InsuranceName, IN_CODE AS InsuranceCode FROM Insurancemast WHERE INC_NAME LIKE CONCAT('%', ?, '%') ORDER BY INC_NAME", filter)
        End Function
    End Class
End Namespace
