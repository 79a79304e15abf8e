Imports System.Text
Imports System.Globalization
Imports System.Web.Services
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain

Partial Public Class BloodBank_BBLabResultView
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Dim _genFn As GenFunction = New GenFunction
    ''' <summary>
    ''' Runs on every request, postbacks included, so the session check happens before any event
    ''' handler reads the Session values below.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genFn.CheckSession()
        If Not Page.IsPostBack Then
            Try
                Dim dtPatient As DataTable = New DataTable
                Dim objRegBll As RegistrationBLL = New RegistrationBLL
                ' When the page is opened with FrmPage=CS, the patient number from the query
                ' string is put in the search box and the name is looked up; with any other caller
                ' both boxes start empty.
                If Not IsNothing(Request("FrmPage")) Then
                    If Request("FrmPage") = "CS" Then
                        txtPtNo.Value = Request("Ptno")
                        dtPatient = objRegBll.GetPatientById(txtPtNo.Value, "", "", "", "")
                        ' A patient number with no matching row leaves the name box blank instead
                        ' of failing.
                        If dtPatient.Rows.Count > 0 Then
                            txtPtName.Value = dtPatient.Rows(0).Item("PTC_PTNAME").ToString()
                        End If
                    End If
                End If


                Dim labResultBLL As LabResultBLL = New LabResultBLL
                ' The look-back window comes from a per-HoCode parameter; for example, 7 sets the
                ' from date seven days before today and the to date to today.
                Dim iNoOfDays As Integer = labResultBLL.GetLabBackdaysParameter(Session("HoCode"))
                ' Dates are written as dd/MM/yyyy with the invariant culture, the same pattern
                ' FillMainRepeater parses them with, so the defaults always pass its date check.
                txtFromDate.Value = DateTime.Now.AddDays(-iNoOfDays).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)

                txtToDate.Value = DateTime.Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)

                ' LoadRights must run before the next line, because that line reads the rights
                ' table LoadRights stores in ViewState.
                LoadRights()
                ' Counts the rights rows for the hidden-result permission, so the hidden field
                ' holds 0 when the user lacks it and a positive count when they have it.
                hidHideResultRight.Value = CType(Me.ViewState("Rights"), DataTable).Select("CMENU_UNIQUEID='ALLOW_TO_VIEW_HIDDEN_RESU'").Count()

            Catch ex As Exception
                ' Any failure during first load only shows a generic message; the date boxes may
                ' be left unset.
                _genFn.RunScript(Me, "ShowError('Error','Something wrong happened ');", True)
            End Try

        End If
        ' Passes False, unlike the other RunScript calls here, and runs on postbacks too, so the
        ' client date pickers are re-initialised after every round trip.
        _genFn.RunScript(Me, "FrDate();ToDate();", False)
    End Sub

    Private Sub LoadRights()
        Dim objMenu As MenuBLL = New MenuBLL
        Dim menudt As DataTable = New DataTable
        ' Fetches the current user's menu rows for the "LR" menu group, keyed by the HoCode,
        ' UserCode and UserName session values.
        menudt = objMenu.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "LR", "S", "")
        ' Kept in ViewState so the rights table survives postbacks without another database call.
        ViewState("Rights") = menudt
    End Sub


    Protected Sub btnrefresh_ServerClick(sender As Object, e As EventArgs) Handles btnrefresh.ServerClick
        If txtPtNo.Value.Trim.Length > 0 Then
            ' The typed patient number is normalised by PatientNumberConvert before searching, and
            ' the converted value is written back into both the visible box and hdnptno.
            txtPtNo.Value = New PatientBLL().PatientNumberConvert(txtPtNo.Value)
            hdnptno.Value = txtPtNo.Value
            txtPtNo.Value = hdnptno.Value
        End If
        ' Runs the same search as btnSearch, with no bill serial, so the date range and search
        ' mode on screen decide the result.
        FillMainRepeater()
    End Sub

    ''' <summary>
    ''' Page method for the client autocomplete; it is Shared, so it has no page controls and reads
    ''' the session through HttpContext.Current.
    ''' </summary>
    <WebMethod()>
    Public Shared Function LoadAjax(ByVal paramData As Dictionary(Of String, String)) As String
        Dim objCompany As PAssessmentBLL = New PAssessmentBLL

        Dim datatable As DataTable = New DataTable
        Dim strBuilder As StringBuilder = New StringBuilder

        Try
            Dim strType As String = paramData.Item("Type")
            ' Each branch builds the same markup: one anchor per row whose href calls a client
            ' Insert function with the display name and code.
            If strType = "Company" Then
                datatable = objCompany.GetCompanyName(paramData.Item("sFilter"))
                If datatable.Rows.Count > 0 Then
                    strBuilder.AppendLine("<Ul>")
                End If
                For Each row As DataRow In datatable.Rows
                    ' Single quotes in the name are backslash-escaped so the javascript string
                    ' literal stays closed; the typed filter is matched case-insensitively as
                    ' literal text and wrapped in a red span; for example, name JOHN SMITH with
                    ' filter smi displays as JOHN <span>smi</span>TH, showing the filter's own
                    ' casing.
                    strBuilder.AppendLine("<li><a href=""javascript:InsertCompany('" + row.Item("CUC_NAME").ToString().Replace("'", "\'") + "','" & row.Item("CU_CODE") & "');"">" & System.Text.RegularExpressions.Regex.Replace(row.Item("CUC_NAME").ToString(), System.Text.RegularExpressions.Regex.Escape(paramData.Item("sFilter")), "<span style='color:red'>" & System.Web.HttpUtility.HtmlEncode(paramData.Item("sFilter").ToString()) & "</span>",
              System.Text.RegularExpressions.RegexOptions.IgnoreCase) & "</a></li>")
                Next
                If datatable.Rows.Count > 0 Then
                    strBuilder.AppendLine("</Ul>")
                End If
            ElseIf strType = "Insurence" Then
                ' The Type key is spelled "Insurence", so the client must send exactly that
                ' spelling to reach this branch.
                datatable = objCompany.GetInsurence(paramData.Item("sFilter"))
                If datatable.Rows.Count > 0 Then
                    strBuilder.AppendLine("<Ul>")
                End If
                For Each row As DataRow In datatable.Rows
                    strBuilder.AppendLine("<li><a href=""javascript:InsertInsurance('" + row.Item("InsuranceName").ToString().Replace("'", "\'") + "','" & row.Item("InsuranceCode") & "');"">" & System.Text.RegularExpressions.Regex.Replace(row.Item("InsuranceName").ToString(), System.Text.RegularExpressions.Regex.Escape(paramData.Item("sFilter")), "<span style='color:red'>" & System.Web.HttpUtility.HtmlEncode(paramData.Item("sFilter").ToString()) & "</span>",
              System.Text.RegularExpressions.RegexOptions.IgnoreCase) & "</a></li>")
                Next
                If datatable.Rows.Count > 0 Then
                    strBuilder.AppendLine("</Ul>")
                End If
            ElseIf strType = "Doctor" Then
                Dim objDoctor As New DoctorBLL
                Dim strFilter As String = ""
                ' The doctor filter is upper-cased and its single quotes are doubled before it
                ' goes into a LIKE '%...%' condition, so it matches the text anywhere in DOC_NAME.
                strFilter = " DOC_NAME like '%" & paramData.Item("sFilter").ToUpper.Replace("'", "''") & "%' "
                datatable = objDoctor.GetDatatable(strFilter, "", "", "")
                If datatable.Rows.Count > 0 Then
                    strBuilder.AppendLine("<Ul>")
                End If
                For Each row As DataRow In datatable.Rows
                    strBuilder.AppendLine("<li><a href=""javascript:InsertDoctor('" + row.Item("DocName").ToString().Replace("'", "\'") + "','" & row.Item("DoCode") & "');"">" & System.Text.RegularExpressions.Regex.Replace(row.Item("DocName").ToString(), System.Text.RegularExpressions.Regex.Escape(paramData.Item("sFilter")), "<span style='color:red'>" & System.Web.HttpUtility.HtmlEncode(paramData.Item("sFilter").ToString()) & "</span>",
              System.Text.RegularExpressions.RegexOptions.IgnoreCase) & "</a></li>")
                Next
                If datatable.Rows.Count > 0 Then
                    strBuilder.AppendLine("</Ul>")
                End If
            ElseIf strType = "TestName" Then
                Dim objLabResult = New LabResultBLL
                ' Test names are scoped to the session's HoCode as well as the typed filter.
                datatable = objLabResult.GetTestNamesInLabResult(System.Web.HttpContext.Current.Session("HoCode"), paramData.Item("sFilter"))
                If datatable.Rows.Count > 0 Then
                    strBuilder.AppendLine("<Ul>")
                End If
                For Each row As DataRow In datatable.Rows
                    strBuilder.AppendLine("<li><a href=""javascript:InsertTestName('" + row.Item("PDC_DESC").ToString().Replace("'", "\'") + "','" & row.Item("pd_code") & "');"">" & System.Text.RegularExpressions.Regex.Replace(row.Item("PDC_DESC").ToString(), System.Text.RegularExpressions.Regex.Escape(paramData.Item("sFilter")), "<span style='color:red'>" & System.Web.HttpUtility.HtmlEncode(paramData.Item("sFilter").ToString()) & "</span>",
              System.Text.RegularExpressions.RegexOptions.IgnoreCase) & "</a></li>")
                Next
                If datatable.Rows.Count > 0 Then
                    strBuilder.AppendLine("</Ul>")
                Else
                    strBuilder.AppendLine("<Ul>")
                    strBuilder.AppendLine("<li><a>" & "<span style='color:red'>No Data Found</span>" & "</a></li>")
                    strBuilder.AppendLine("</Ul>")
                End If
            End If
            Return strBuilder.ToString
        Catch ex As Exception
            ' Any failure, including a missing Type or sFilter key, is logged with the method name
            ' and request URL.
            Dim objFunc = New GenFunction
            objFunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Loads the master list of bills either for a single bill serial or from the date range and
    ''' filter boxes, then clears the detail list.
    ''' </summary>
    Private Sub FillMainRepeater(Optional ByVal bmcSlno As String = "")
        Dim objrsBLL As LabResultBLL = New LabResultBLL
        Dim dt As DataTable = New DataTable
        Dim frdate As Date
        Dim todate As Date
        Dim strCondition As String = ""

        Try
            ' A bill serial overrides every on-screen filter and uses a fixed window from one year
            ' before to one year after today.
            If bmcSlno.Trim.Length > 0 Then
                ' Single quotes are removed from the serial rather than escaped before it is put
                ' into the condition text.
                strCondition = " And Billmast.Bmc_Slno = '" & bmcSlno.Trim.Replace("'", "") & "'  "
                frdate = DateTime.Now.Date.AddYears(-1)
                todate = DateTime.Now.Date.AddYears(1)
            Else
                If txtFromDate.Value.Trim.Length > 0 Then
                    ' A from date that is present but not dd/MM/yyyy throws, and the catch below
                    ' logs it and shows the load error.
                    If Not _genFn.ConvertToDate(txtFromDate.Value.Trim, frdate, "dd/MM/yyyy") Then
                        Throw New Exception("Invalid date format")
                    End If
                Else
                    ' An empty date stops the search with a warning and leaves the current list
                    ' unchanged.
                    _genFn.RunScript(Me, "ShowError('Warning','Please enter from date ');", True)
                    txtFromDate.Focus()
                    Exit Sub
                End If

                If txtToDate.Value.Trim.Length > 0 Then
                    If Not _genFn.ConvertToDate(txtToDate.Value.Trim, todate, "dd/MM/yyyy") Then
                        Throw New Exception("Invalid date format")
                    End If
                Else
                    _genFn.RunScript(Me, "ShowError('Warning','Please enter to date ');", True)
                    txtToDate.Focus()
                    Exit Sub
                End If

                ' cmbSearch picks the match style for patient, bill and doctor: AW matches the
                ' text anywhere (%x%), ED at the end (%x), EX exactly, and ST at the start (x%);
                ' for example, patient 123 under ST matches 12345 but not 99123.
                Select Case cmbSearch.Value.Trim
                    Case "AW"
                        ' If cmbSearch holds any value other than these four, strCondition stays
                        ' empty and no patient, bill, doctor or entered-result filter is applied.
                        strCondition = ""
                        If txtPtNo.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Billmast.Pt_No Like '%" & txtPtNo.Value.Trim.Replace("'", "") & "%' "
                        End If
                        If txtBillNo.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Bm_No Like '%" & txtBillNo.Value.Trim.Replace("'", "") & "%' "
                        End If
                        ' A doctor filter needs both the hidden code picked from the autocomplete
                        ' and the visible name; the code is what is matched, so text typed without
                        ' picking a doctor is ignored.
                        If HidDoctor.Value.Trim.Length > 0 And txtDoctor.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Billmast.Do_Code Like '%" & HidDoctor.Value.Trim.Replace("'", "") & "%' "
                        End If
                        ' With a test selected, only bills that have an entered result for that
                        ' sub-test are kept.
                        If HidTestname.Value.Trim.Length > 0 And txtTestName.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Bmc_Slno In (Select Bmc_Slno From Testresult Where Tsc_Pdcodesub = '" & HidTestname.Value.Trim.Replace("'", "") & "' And Nvl(Tsc_Entered,'N') = 'Y')  "
                        Else
                            ' Without a test, the list is still limited to bills with at least one
                            ' entered result; Nvl treats a null Tsc_Entered as 'N'.
                            strCondition = strCondition & " And Bmc_Slno In (Select Bmc_Slno From Testresult Where Nvl(Tsc_Entered,'N') = 'Y')  "
                        End If
                    Case "ED"
                        strCondition = ""
                        If txtPtNo.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Billmast.Pt_No Like '%" & txtPtNo.Value.Trim.Replace("'", "") & "' "
                        End If
                        If txtBillNo.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Bm_No Like '%" & txtBillNo.Value.Trim.Replace("'", "") & "' "
                        End If
                        If HidDoctor.Value.Trim.Length > 0 And txtDoctor.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Billmast.Do_Code Like '%" & HidDoctor.Value.Trim.Replace("'", "") & "' "
                        End If
                        If HidTestname.Value.Trim.Length > 0 And txtTestName.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Bmc_Slno In (Select Bmc_Slno From Testresult Where Tsc_Pdcodesub = '" & HidTestname.Value.Trim.Replace("'", "") & "'  And Nvl(Tsc_Entered,'N') = 'Y')  "
                        Else
                            strCondition = strCondition & " And Bmc_Slno In (Select Bmc_Slno From Testresult Where Nvl(Tsc_Entered,'N') = 'Y')  "
                        End If
                    Case "EX"
                        strCondition = ""
                        If txtPtNo.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Billmast.Pt_No = '" & txtPtNo.Value.Trim.Replace("'", "") & "' "
                        End If
                        If txtBillNo.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Bm_No = '" & txtBillNo.Value.Trim.Replace("'", "") & "' "
                        End If
                        If HidDoctor.Value.Trim.Length > 0 And txtDoctor.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Billmast.Do_Code = '" & HidDoctor.Value.Trim.Replace("'", "") & "' "
                        End If
                        If HidTestname.Value.Trim.Length > 0 And txtTestName.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Bmc_Slno In (Select Bmc_Slno From Testresult Where Tsc_Pdcodesub = '" & HidTestname.Value.Trim.Replace("'", "") & "' And Nvl(Tsc_Entered,'N') = 'Y')  "
                        Else
                            strCondition = strCondition & " And Bmc_Slno In (Select Bmc_Slno From Testresult Where Nvl(Tsc_Entered,'N') = 'Y')  "
                        End If
                    Case "ST"
                        strCondition = ""
                        If txtPtNo.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Billmast.Pt_No Like '" & txtPtNo.Value.Trim.Replace("'", "") & "%' "
                        End If
                        If txtBillNo.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Bm_No Like '" & txtBillNo.Value.Trim.Replace("'", "") & "%' "
                        End If
                        If HidDoctor.Value.Trim.Length > 0 And txtDoctor.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Billmast.Do_Code Like '" & HidDoctor.Value.Trim.Replace("'", "") & "%' "
                        End If
                        If HidTestname.Value.Trim.Length > 0 And txtTestName.Value.Trim.Length > 0 Then
                            strCondition = strCondition & " And Bmc_Slno In (Select Bmc_Slno From Testresult Where Tsc_Pdcodesub = '" & HidTestname.Value.Trim.Replace("'", "") & "' And Nvl(Tsc_Entered,'N') = 'Y')  "
                        Else
                            strCondition = strCondition & " And Bmc_Slno In (Select Bmc_Slno From Testresult Where Nvl(Tsc_Entered,'N') = 'Y')  "
                        End If
                End Select
            End If
            ' Every fragment starts with " And", so the condition is written to follow an existing
            ' condition; it is passed with the session HoCode and the chosen date window.
            dt = objrsBLL.GetTestStatusBillDetails(Session("HoCode"), frdate, todate, strCondition, 0, "")

            If dt.Rows.Count > 0 Then
                RptTestStatusMainList.DataSource = dt
                RptTestStatusMainList.DataBind()
                ' The detail list is cleared on every reload so results of a previously selected
                ' bill are not shown under a new master list.
                rptDetails.DataSource = Nothing
                rptDetails.DataBind()
                _genFn.RunScript(Me, "$('#divNoData').hide();", True)
            Else
                RptTestStatusMainList.DataSource = Nothing
                RptTestStatusMainList.DataBind()
                ' An empty result empties both lists and shows a warning.
                _genFn.RunScript(Me, "ShowError('Warning',' No Result Found');", True)
                rptDetails.DataSource = Nothing
                rptDetails.DataBind()
            End If
        Catch ex As Exception
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Error','Error on load repeater');", True)
        End Try

    End Sub


    Protected Sub btnSearch_ServerClick(sender As Object, e As EventArgs) Handles btnSearch.ServerClick
        If txtPtNo.Value.Trim.Length > 0 Then
            txtPtNo.Value = New PatientBLL().PatientNumberConvert(txtPtNo.Value)
            hdnptno.Value = txtPtNo.Value
            txtPtNo.Value = hdnptno.Value
        End If
        FillMainRepeater()
    End Sub


    ''' <summary>
    ''' Turns a database value into display text: DBNull gives an empty string, anything else is
    ''' cast with CDate and formatted with a 12-hour clock, for example 14:05:09 giving 02:05:09 PM
    ''' after the date.
    ''' </summary>
    Function NullCheckDate(ByVal myValue As Object) As String
        If IsDBNull(myValue) Then
            NullCheckDate = ""
        Else
            NullCheckDate = CDate(myValue).ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
        End If

    End Function


    ''' <summary>
    ''' Handles a click on a master row: every row is first reset to the plain style, then the
    ''' clicked row is highlighted, so only one row appears selected.
    ''' </summary>
    Protected Sub RptTestStatusMainList_ItemCommand(source As Object, e As RepeaterCommandEventArgs) Handles RptTestStatusMainList.ItemCommand

        For Each item As RepeaterItem In RptTestStatusMainList.Items
            Dim row As HtmlTableRow = CType(item.FindControl("TrRow"), HtmlTableRow)
            row.Style.Add("background-color", "rgba(243, 243, 243, 0.73)")
            row.Style.Add("font-weight", "normal")
        Next

        If e.CommandName = "FILL" Then
            ' The command argument is the bill serial; the row's hidden patient and bill numbers
            ' go with it to load the details.
            FillDetailRepeater(e.CommandArgument, CType(e.Item.FindControl("hidPtno"), HtmlInputHidden).Value, CType(e.Item.FindControl("hidBmno"), HtmlInputHidden).Value, "", "")
            ' The selected serial is kept in a hidden field so later postbacks know which bill is
            ' open.
            hidBmcSlnoCommon.Value = e.CommandArgument
            Dim row As HtmlTableRow = CType(e.Item.FindControl("TrRow"), HtmlTableRow)
            row.Style.Add("background-color", "rgba(255, 214, 139, 0.91)")
            row.Style.Add("font-weight", "bold")
            ' The row index is kept so rptDetails_ItemCommand can return focus to this row after a
            ' print request.
            hidRowNUm.Value = e.Item.ItemIndex
            e.Item.FindControl("txtHosp").Focus()
        End If
    End Sub

    ''' <summary>
    ''' Loads the result lines of one bill into rptDetails and decides whether the mail button is
    ''' shown.
    ''' </summary>
    Private Sub FillDetailRepeater(ByVal BmcSlno As String, Optional ByVal pt_no As String = "", Optional ByVal bm_no As String = "", Optional ByVal MainPdCode As String = "", Optional ByVal SubPdCode As String = "")
        Try
            Dim objrsBLL As LabResultBLL = New LabResultBLL
            Dim dt As DataTable = New DataTable
            ' The lab outlet code is looked up again on each call and saved to the session before
            ' being used in the query below.
            Session("LbCode") = objrsBLL.GetLabOutLet(Session("HoCode").ToString().Trim)

            dt = objrsBLL.GetTestStatusResultDetails(Session("HoCode"), BmcSlno, Session("LbCode"), "")
            If dt.Rows.Count > 0 Then
                hidPtNo.Value = pt_no.Trim
                hidBmNo.Value = bm_no.Trim
                Dim objPatientBLL As PatientBLL = New PatientBLL
                ' The patient lookup reads the first row directly; if no row comes back, that
                ' access throws and the catch shows the detail load error.
                If pt_no.Trim.Length > 0 Then
                    Dim patient As New DataTable
                    patient = objPatientBLL.GetPatientById(pt_no, "", "", "", "")
                    ' The mail button is shown only when the patient's email column is not null;
                    ' an empty but non-null value still shows it.
                    If IsDBNull(patient.Rows(0).Item("PTC_EMAIL")) Then
                        _genFn.RunScript(Me, "$('#DivMailBtn').hide();", True)
                    Else
                        _genFn.RunScript(Me, "$('#DivMailBtn').show();", True)
                    End If
                Else
                    _genFn.RunScript(Me, "$('#DivMailBtn').hide();", True)
                End If
                _genFn.RunScript(Me, "$('#DivNoDetailData').hide();", True)
                rptDetails.DataSource = dt
                rptDetails.DataBind()
            Else
                ' No result lines for the bill clears the detail list and warns; the master list
                ' is left as it is.
                _genFn.RunScript(Me, "ShowError('Warning',' No Result Found');", True)
                rptDetails.DataSource = Nothing
                rptDetails.DataBind()
            End If
        Catch ex As Exception
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Error','Error on load detailed repeater');", True)
        End Try

    End Sub

    ''' <summary>
    ''' The View command gathers the clicked result line's keys into a one-row table for the print
    ''' preview page.
    ''' </summary>
    Protected Sub rptDetails_ItemCommand(source As Object, e As RepeaterCommandEventArgs) Handles rptDetails.ItemCommand

        Try
            If e.CommandName = "View" Then
                Dim dt As DataTable = New DataTable
                dt.Columns.Add("BmcSlno")
                dt.Columns.Add("BmcCnt")
                dt.Columns.Add("BmNo")
                dt.Columns.Add("PdCode")
                dt.Columns.Add("PdSubCode")
                dt.Columns.Add("REPTYPE")
                dt.Columns.Add("PGCODE")
                dt.Columns.Add("SMC_SLNO")
                Dim dr As DataRow = dt.NewRow
                ' Every key except SMC_SLNO must be non-empty; the first one missing throws, and
                ' the catch shows the view error instead of opening the preview.
                If CType(e.Item.FindControl("HidBmcSlno"), HtmlInputHidden).Value.Trim.Length > 0 Then
                    dr("BmcSlno") = CType(e.Item.FindControl("HidBmcSlno"), HtmlInputHidden).Value.Trim
                Else
                    Throw New Exception("Bill Sl# Not Found !'")
                End If
                If CType(e.Item.FindControl("hidBmcCnt"), HtmlInputHidden).Value.Trim.Length > 0 Then
                    dr("BmcCnt") = CType(e.Item.FindControl("hidBmcCnt"), HtmlInputHidden).Value.Trim
                Else
                    Throw New Exception("BMC_CNT Not Found !")
                End If
                If CType(e.Item.FindControl("hidBmno"), HtmlInputHidden).Value.Trim.Length > 0 Then
                    dr("BmNo") = CType(e.Item.FindControl("hidBmno"), HtmlInputHidden).Value.Trim
                Else
                    Throw New Exception("Bill No Not Found !")
                End If
                If CType(e.Item.FindControl("hidPdCode"), HtmlInputHidden).Value.Trim.Length > 0 Then
                    dr("PdCode") = CType(e.Item.FindControl("hidPdCode"), HtmlInputHidden).Value.Trim
                Else
                    Throw New Exception("Result Main Procedure Not Found !")
                End If
                If CType(e.Item.FindControl("hidPdCodeSub"), HtmlInputHidden).Value.Trim.Length > 0 Then
                    dr("PdSubCode") = CType(e.Item.FindControl("hidPdCodeSub"), HtmlInputHidden).Value.Trim
                Else
                    Throw New Exception("Result Test Not Found !")
                End If
                If CType(e.Item.FindControl("hidReporttype"), HtmlInputHidden).Value.Trim.Length > 0 Then
                    dr("REPTYPE") = CType(e.Item.FindControl("hidReporttype"), HtmlInputHidden).Value.Trim
                Else
                    Throw New Exception("Result Type Not Found !")
                End If
                If CType(e.Item.FindControl("hidProGroup"), HtmlInputHidden).Value.Trim.Length > 0 Then
                    dr("PGCODE") = CType(e.Item.FindControl("hidProGroup"), HtmlInputHidden).Value.Trim
                Else
                    Throw New Exception("Procedure Group Not Found !")
                End If
                ' SMC_SLNO is copied even when it is empty.
                dr("SMC_SLNO") = CType(e.Item.FindControl("hidSmcSlno"), HtmlInputHidden).Value.Trim
                dt.Rows.Add(dr)
                Dim url = "../LabResult/ResultPrintPreview.aspx?Page=ResultPrint"


                ' The row reaches the preview page through Session("PrintData"), so it is set
                ' before the client script opens that page.
                Session("PrintData") = dt
                If dt.Rows.Count > 0 Then
                    ' PrintPreview receives a relative URL, so it resolves against this page's
                    ' folder.
                    _genFn.RunScript(Me, "PrintPreview('" & url & "');", True)
                End If
                ' Val turns an empty row index into 0; an index not present in the current master
                ' list throws after the print data is already stored, and the catch reports the
                ' view error.
                RptTestStatusMainList.Items(CInt(Val(hidRowNUm.Value.Trim))).FindControl("txtHosp").Focus()
            End If
        Catch ex As Exception
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Error','Error on load view result ');", True)
        End Try
    End Sub


    ''' <summary>
    ''' Resets every search field to the same defaults as the first load, including the back-days
    ''' date window, and empties both lists.
    ''' </summary>
    Protected Sub btnClear_ServerClick(sender As Object, e As EventArgs) Handles btnClear.ServerClick
        Try
            txtPtNo.Value = ""
            txtPtName.Value = ""

            Dim labResultBLL As LabResultBLL = New LabResultBLL
            Dim iNoOfDays As Integer = labResultBLL.GetLabBackdaysParameter(Session("HoCode"))
            txtFromDate.Value = DateTime.Now.AddDays(-iNoOfDays).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)

            txtToDate.Value = DateTime.Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)

            txtBillNo.Value = ""
            txtDoctor.Value = ""
            txtTestName.Value = ""
            HidTestname.Value = ""

            HidDoctor.Value = ""

            ' Search mode goes back to the first option in cmbSearch.
            cmbSearch.SelectedIndex = 0
            RptTestStatusMainList.DataSource = Nothing
            RptTestStatusMainList.DataBind()
            rptDetails.DataSource = Nothing
            rptDetails.DataBind()
        Catch ex As Exception
            ' A failure is only logged and no message is shown, so the form may be left partly
            ' cleared.
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub
End Class
