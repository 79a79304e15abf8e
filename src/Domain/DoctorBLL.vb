Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Reads doctor rows from Docmast; of the four arguments, only the first is used.
    ''' </summary>
    Public Class DoctorBLL

        ' The doctors that meet the caller's condition.
        Public Function GetDatatable(ByVal condition As String, ByVal arg2 As String, ByVal arg3 As String, ByVal arg4 As String) As DataTable
            ' The condition is joined in as raw SQL text, so it must be a complete predicate. Rows
            ' are sorted by name and come back as DocName and DoCode.
            Return DataAccess.GetDataTable("SELECT DOC_NAME AS DocName, DO_CODE AS DoCode FROM Docmast WHERE " & condition & " ORDER BY DOC_NAME")
        End Function
    End Class
End Namespace
