Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Reads hospital settings, bills and result lines through DataAccess. Each query passes its
    ''' values as ? parameters, except the caller's extra condition.
    ''' </summary>
    Public Class LabResultBLL

        ''' <summary>
        ''' The hospital's day count, held in MHN_LABBACKDAYS. Rows(0) throws when no Hospmast row
        ''' has this HO_CODE, and CInt throws when the value is NULL.
        ''' </summary>
        Public Function GetLabBackdaysParameter(ByVal hoCode As String) As Integer
            Return CInt(GetDataTable("SELECT MHN_LABBACKDAYS FROM Hospmast WHERE HO_CODE = ?", hoCode).Rows(0)(0))
        End Function

        ''' <summary>
        ''' The hospital's LB_CODE, which GetTestStatusResultDetails needs to pick result lines. A
        ''' missing row throws here too, while a NULL value becomes an empty string through
        ''' ToString.
        ''' </summary>
        Public Function GetLabOutLet(ByVal hoCode As String) As String
            Return GetDataTable("SELECT LB_CODE FROM Hospmast WHERE HO_CODE = ?", hoCode).Rows(0)(0).ToString()
        End Function

        ' The tests of the hospital's lab results whose name holds the filter.
        Public Function GetTestNamesInLabResult(ByVal hoCode As String, ByVal filter As String) As DataTable
            ' DISTINCT collapses the many result lines that share a test into one row. The filter
            ' is a parameter inside CONCAT, so it matches anywhere in the name, and any % or _ it
            ' holds still act as LIKE wildcards.
            Return GetDataTable("SELECT DISTINCT Procmast.PDC_DESC, Procmast.PD_CODE AS pd_code FROM Procmast" &
                " JOIN Testresult ON Testresult.TSC_PDCODESUB = Procmast.PD_CODE JOIN Billmast ON Billmast.BMC_SLNO = Testresult.BMC_SLNO" &
                " WHERE Billmast.HO_CODE = ? AND Procmast.PDC_DESC LIKE CONCAT('%', ?, '%') ORDER BY Procmast.PDC_DESC", hoCode, filter)
        End Function

        ' The hospital's bills dated from fromDate through the whole of toDate, narrowed by the caller's condition.
        Public Function GetTestStatusBillDetails(ByVal hoCode As String, ByVal fromDate As Date, ByVal toDate As Date, ByVal condition As String, ByVal arg5 As Integer, ByVal arg6 As String) As DataTable
            ' toDate is moved to the next midnight and compared with <, so every bill on toDate is
            ' kept: a toDate of day D gives BMD_DATE < D+1 00:00. The condition is appended after
            ' the date test, so it must be empty or begin with AND. The age is whole years from
            ' birth to today. The LEFT JOINs keep bills that have no patient or doctor row. arg5
            ' and arg6 are unused.
            Return GetDataTable("SELECT Billmast.BMC_SLNO AS bmc_slno, Billmast.PT_NO AS pt_no, Patmast.PTC_PTNAME AS PTC_NAME," &
                " CONCAT(TIMESTAMPDIFF(YEAR, Patmast.PTD_DOB, CURDATE()), 'Y/', Patmast.PTC_SEX) AS agegender, Docmast.DOC_NAME, Hospmast.MHC_ALIAS," &
                " Billmast.BM_NO AS bm_no, Billmast.BMD_DATE AS bmd_date, Billmast.BMC_CATEGORY AS BillCategory, Billmast.PKC_DESC FROM Billmast" &
                " JOIN Hospmast ON Hospmast.HO_CODE = Billmast.HO_CODE LEFT JOIN Patmast ON Patmast.PT_NO = Billmast.PT_NO" &
                " LEFT JOIN Docmast ON Docmast.DO_CODE = Billmast.DO_CODE" &
                " WHERE Billmast.HO_CODE = ? AND Billmast.BMD_DATE >= ? AND Billmast.BMD_DATE < ? " & condition &
                " ORDER BY Billmast.BMD_DATE DESC", hoCode, fromDate.Date, toDate.Date.AddDays(1))
        End Function

        ' The bill's result lines at the lab.
        Public Function GetTestStatusResultDetails(ByVal hoCode As String, ByVal bmcSlno As String, ByVal lbCode As String, ByVal arg4 As String) As DataTable
            ' Procmast is joined twice. Main names the ordered test (PD_CODE), and Attribute names
            ' the line itself (TSC_PDCODESUB). Both joins are LEFT, so a line with an unknown code
            ' still appears. Only the given lab's lines are returned, in BMC_CNT order, and arg4
            ' is unused.
            Return GetDataTable("SELECT Main.PDC_DESC AS MainProcedure, Attribute.PDC_DESC, Testresult.TSC_RESULT AS result, Testresult.TSC_UNITS," &
                " Testresult.TSC_NORMAL AS normal, Testresult.TSD_ENTDATE, Testresult.TSD_CHECKDATE, Testresult.TSC_CHECKED, Testresult.BMC_CNT," &
                " Testresult.BMC_SLNO AS bmc_slno, Billmast.BM_NO AS Bm_NO, Testresult.PD_CODE AS pd_code, Testresult.TSC_SUB AS tsc_sub," &
                " Main.PDC_TESTREPTYPE, Main.PGC_DESC, Testresult.TSC_PDCODESUB, Testresult.SMC_SLNO, Testresult.TSC_ENTERED FROM Testresult" &
                " JOIN Billmast ON Billmast.BMC_SLNO = Testresult.BMC_SLNO LEFT JOIN Procmast Main ON Main.PD_CODE = Testresult.PD_CODE" &
                " LEFT JOIN Procmast Attribute ON Attribute.PD_CODE = Testresult.TSC_PDCODESUB" &
                " WHERE Billmast.HO_CODE = ? AND Testresult.BMC_SLNO = ? AND Testresult.LB_CODE = ? ORDER BY Testresult.BMC_CNT", hoCode, bmcSlno, lbCode)
        End Function
    End Class
End Namespace
