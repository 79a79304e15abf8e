Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain

' Shows the results that the Lab Result View's View put into Session("PrintData"), ready to print.
Partial Public Class LabResult_ResultPrintPreview
    Inherits System.Web.UI.Page

    Protected WithEvents lblNothing As Label
    Protected WithEvents rptPrint As Repeater

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim genFn As GenFunction = New GenFunction
        genFn.CheckSession()
        If Session("PrintData") Is Nothing Then
            lblNothing.Visible = True
        Else
            rptPrint.DataSource = Session("PrintData")
            rptPrint.DataBind()
        End If
    End Sub

    ' The bill's result lines of the print row's test.
    Protected Function ResultLines(ByVal printRow As DataRowView) As DataView
        Dim lines As DataView = New LabResultBLL().GetTestStatusResultDetails(Session("HoCode"), printRow("BmcSlno"), Session("LbCode"), "").DefaultView
        lines.RowFilter = "pd_code = '" & printRow("PdCode").Replace("'", "''") & "' AND tsc_sub = '" & printRow("PdSubCode").Replace("'", "''") & "'"
        Return lines
    End Function
End Class
