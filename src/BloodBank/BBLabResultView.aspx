<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="BBLabResultView.aspx.vb"
    Inherits="BloodBank_BBLabResultView" %>

<html>
<head>
    <title>Lab Result View</title>
    <link href="../bootstrap/css/PatientModule.css" rel="stylesheet" type="text/css" />
    <script src="../bootstrap/js/jquery.min.js" type="text/javascript"></script>
    <script src="../bootstrap/js/jquery-ui.min.js" type="text/javascript"></script>
    <link href="../bootstrap/css/jquery-ui.min.css" rel="stylesheet" type="text/css" />
    <script src="../bootstrap/js/bootstrap.min.js" type="text/javascript"></script>
    <link href="../bootstrap/css/bootstrap.min.css" rel="stylesheet" type="text/css" />
    <link href="../BloodBank/Screencss/Common.css" rel="stylesheet" type="text/css" />
    <link href="../bootstrap/css/font-awesome-4.4.0/css/font-awesome.min.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        var FrmPage = '<%= Request("FrmPage") %>';
        var refreshed = false;
        // On load and after each partial postback: wires the look-ups; from CS, lists the patient's bills once.
        function pageLoad() {
            LookUp('#txtDoctor', 'Doctor');
            LookUp('#txtTestName', 'TestName');
            if (FrmPage == 'CS' && $('#txtPtNo').val() != '' && $('#hdnptno').val() == '' && !refreshed) {
                refreshed = true;
                $('#btnrefresh').click();
            }
        }
        function LookUp(box, type) {
            $(box).off('input').on('input', function () {
                $.ajax({ type: 'POST', url: 'BBLabResultView.aspx/LoadAjax', contentType: 'application/json; charset=utf-8', dataType: 'json',
                    data: JSON.stringify({ paramData: { Type: type, sFilter: $(box).val()} }),
                    success: function (answer) {
                        var at = $(box).offset();
                        $('#DivContent').html(answer.d).css({ left: at.left, top: at.top + $(box).outerHeight() }).toggle(answer.d != '');
                    }
                });
            });
        }
        function InsertDoctor(name, code) {
            $('#txtDoctor').val(name);
            $('#HidDoctor').val(code);
            $('#DivContent').hide();
        }
        function InsertTestName(desc, code) {
            $('#txtTestName').val(desc);
            $('#HidTestname').val(code);
            $('#DivContent').hide();
        }
        function FrDate() {
            $('#txtFromDate').datepicker({ dateFormat: 'dd/mm/yy' });
        }
        function ToDate() {
            $('#txtToDate').datepicker({ dateFormat: 'dd/mm/yy' });
        }
        function ShowError(title, message) {
            alert(title + ': ' + message);
        }
        function DisplayDetails(cell) {
            $(cell).closest('tr').find('.btnView').click();
        }
        function PrintPreview(url) {
            $('#PrintFrameForEntryPage').attr('src', url).show();
        }
    </script>
</head>
<body id="MasterBody" onload="pageLoad()">
    <form id="DischargeRequest" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server">
    </asp:ScriptManager>
    <asp:UpdateProgress ID="UpdateProgess1" runat="server">
        <ProgressTemplate>
            <div class="divLoadStatus">
                Processing.. Please Wait...</div>
        </ProgressTemplate>
    </asp:UpdateProgress>
    <div id="DivContent" style="display: none;">
    </div>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <input type="hidden" id="hidHideResultRight" runat="server" />
            <input type="hidden" id="hidRowNUm" runat="server" />
            <div style="width: 100%; margin-left: 2px; height: 23px;">
                <div style="float: left; height: 23px; width: 100%;">
                    <div class="col-md-4">
                        <div class="col-md-12">
                            <div class="col-md-3 Fully_Rounded">
                                <div class="col-md-12">
                                    <label class="control-label ">
                                        UHID</label></div>
                                <div class="input-group col-md-12 ">
                                    <input type='text' autofocus="true" maxlength="10" class="Search" id='txtPtNo'
                                        runat="server" readonly="readonly" />
                                    <span class="input-group-addon btnTxt" id="btnPatientSearch1"><span class="glyphicon glyphicon-search"
                                         id="btnPatientSearch"></span></span>
                                </div>
                            </div>

                            <div class="col-md-5 Fully_Rounded">
                                <div class="col-md-12">
                                    <label class="control-label">
                                        Patient Name</label></div>
                                <div class="input-group  col-md-12">
                                    <input class="Search" type='text' autofocus="true" id='txtPtName' runat="server" readonly="readonly" />

                                    </input> <span class="input-group-addon btnTxt" id="btnPatientSearchName">
                                        <span id="btnPatientSearchName1" class="glyphicon glyphicon-search"></span></span>
                                </div>
                            </div>
                            <div class="col-md-3 Fully_Rounded">
                                <div class="col-md-12">
                                    <label class="control-label">
                                        Bill No</label></div>
                                <div class="input-group col-md-12">
                                    <input class="Search" type='text' autofocus="true" id='txtBillNo' runat="server" maxlength="6" />
                                    <span class="input-group-addon btnTxt" id="btnBillSearch1"><span id="btnBillSearch2" class=" glyphicon glyphicon-search"></span>
                                    </span>
                                </div>
                            </div>

                            <div class="col-md-5 FullyRounded">
                                <div class="col-md-12">
                                    <label class="control-label ">
                                        Ordering Doctor</label></div>
                                <div class="input-group col-md-12">
                                    <input class="Search" type='text' id='txtDoctor' runat="server" />
                                <input type="hidden" id="HidDoctor" runat="server" />
                                    </input> <span class="input-group-addon btnTxt" id="btnDoctorSearch1"><span id="btnDoctorSearch2"
                                         class="glyphicon glyphicon-search"></span></span>
                                </div>
                            </div>

                            <div class="col-md-5 FullyRounded">
                                <div class="col-md-12">
                                    <label class="control-label ">
                                        Test Name</label></div>
                                <div class="input-group col-md-12">
                                    <input type='text' class="Search" autofocus="true" id='txtTestName' runat="server" />
                                <input type="hidden" id="HidTestname" runat="server" />
                                     </input> <span class="input-group-addon btnTxt" id="btnTestNameSearch1"><span id="btnBillTestSearch"
                                         class=" glyphicon glyphicon-search"></span></span>
                                </div>
                            </div>
                            <div class="col-md-6">
                                <div class="col-md-6">
                                    <div class="col-md-12">
                                        <label class="control-label ">
                                            From Date</label></div>
                                    <div class="col-md-12">
                                        <input class="Search" type='text' autofocus="true" id='txtFromDate' runat="server" />
                                    </div>
                                </div>
                                <div class="col-md-6">
                                    <div class="col-md-12">
                                        <label class="control-label">
                                            To Date</label></div>
                                    <div class="col-md-12">
                                        <input class="Search" type='text' autofocus="true" id='txtToDate' runat="server" />
                                    </div>
                                </div>
                            </div>
                            <div class="col-md-1">
                                <div class="col-md-12">
                                    <label class="control-label  ">
                                        Search</label></div>
                                <div class="col-md-12">
                                    <select class="Search" id="cmbSearch" runat="server">
                                        <option selected value="AW">Anywhere</option>
                                        <option value="ED">End</option>
                                        <option value="EX">Exact</option>
                                        <option value="ST">Start</option>
                                    </select>
                                </div>
                            </div>
                            <div class="col-md-1">
                                <div class="col-md-12">
                                    <button type="button" id="btnSearch" runat="server" accesskey="R" style="width: 100px;
                                    height: 30px; margin-top: 2px; margin-left: 4px;" title="Click To Search List" class="NewButton">
                                    Search [Alt+R]</button>
                                    
                                <button type="button" id="btnClear" runat="server" accesskey="C" style="width: 100px;
                                    height: 30px; margin-top: 2px; margin-left: 4px;" title="Clear" class="NewButton">
                                    Clear [Alt+C]</button>
                                </div>
                                <div>
                                </div>
                            </div>
                        </div>
                    </div>
                    <div id="ListDiv" style="height: 400px; overflow: auto">
                            <asp:UpdatePanel ID="upd1" runat="server">
                                <ContentTemplate>
                                <asp:Repeater ID="RptTestStatusMainList" runat="server">
                                    <HeaderTemplate>
                                    <table border="1" class="table  table-bordered  no-margin" id="TestStatusListHeader">
                                    <thead class="cssTHead">
                        <tr>
                            <th style="width: 2%;">SNo
                            </th>
                            <th style="width: 10%;">Bill No
                            </th>
                            <th style="width: 14%;">Name
                            </th>
                            <th style="width: 10%;">Case No
                            </th>
                            <th style="width: 10%;">BMD Date
                            </th>
                            <th style="width: 14%;">Ordering Doctor
                            </th>
                            <th style="width: 10%;">Mobile
                            </th>
                            <th style="width: 14%;">Test Name
                            </th>
                            <th style="width: 6%;">Type
                            </th>
                        </tr>
                    </thead>
                                    </HeaderTemplate>
                                    <ItemTemplate>
                                        <tr id="TrRow" runat="server">
                                            <td class="btnTd" style="width: 2%;">
                                                <%# Container.ItemIndex + 1 %>
                                                <input id="hidSlno" type="hidden" runat="server" value='<%# Container.ItemIndex + 1 %>' />
                                                <asp:Button ID="Button1" runat="server" CssClass="btnView" Style="display: none;"
                                                    CommandName="FILL" CommandArgument='<%# Container.DataItem("bmc_slno") %>' />
                                            </td>
                                            <td style="width: 14%;" onclick="DisplayDetails(this);">
                                                <%# Container.DataItem("pt_no") %>
                                            </td>
                                            <td runat="server" style="width: 14%; white-space: initial;" onclick="DisplayDetails(this);" title='<%# Container.DataItem("PTC_NAME") %>'>
                                                <div class="Trimchar">
                                                    <%# Container.DataItem("PTC_NAME") %></div>
                                            </td>
                                            <td style="width: 14%;" onclick="DisplayDetails(this);">
                                                <%# Container.DataItem("agegender") %>
                                            </td>
                                            <td runat="server" style="width: 10%; white-space: initial;" onclick="DisplayDetails(this);" title='<%# Container.DataItem("DOC_NAME") %>'>
                                                <div class="Trimchar">
                                                    <%# Container.DataItem("DOC_NAME") %></div>
                                            </td>
                                            <td style="width: 10%;" onclick="DisplayDetails(this);">
                                                <asp:Label ID="txtHosp" runat="server" Text='<%# Container.DataItem("MHC_ALIAS") %>'></asp:Label>
                                            </td>
                                            <td style="width: 10%;" onclick="DisplayDetails(this);">
                                                <%# Container.DataItem("bm_no") %>
                                            </td>
                                            <td style="width: 10%;" onclick="DisplayDetails(this);">
                                                <%# CDate(Container.DataItem("bmd_date")).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture) %>
                                            </td>
                                            <td style="width: 6%;" onclick="DisplayDetails(this);">
                                                <%# Container.DataItem("BillCategory") %>
                                            </td>
                                            <td runat="server" style="width: 10%;" onclick="DisplayDetails(this);" title='<%# Container.DataItem("PKC_DESC") %>'>
                                                <div class="Trimchar">
                                                    <%# Container.DataItem("PKC_DESC") %></div>
                                                <input id="hidBillDate" type="hidden" runat="server" value='<%# CDate(Container.DataItem("bmd_date")).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture) %>' />
                                                <input id="HidBmcSlno" type="hidden" runat="server" value='<%# Container.DataItem("bmc_slno") %>' />
                                                <input type="hidden" id="hidPtno" runat="server" value='<%# Container.DataItem("pt_no") %>' />
                                                <input type="hidden" id="hidBmno" runat="server" value='<%# Container.DataItem("bm_no") %>' />
                                            </td>
                                        </tr>
                                    </ItemTemplate>
                                    <FooterTemplate>
                                        </table>
                                    </FooterTemplate>
                                </asp:Repeater>
                                </ContentTemplate>
                            </asp:UpdatePanel>
                    </div>
                    <div class="cssNoContent" id="divNoData" style="display: none">
                        No Result Found !</div>
                </div>
                <input type="hidden" id="hidPtNo" runat="server" />
                <input type="hidden" id="hidBmNo" runat="server" />
              <div class="tableFixHead">
                    <asp:Repeater ID="rptDetails" runat="server">
                        <HeaderTemplate>
                        <table class="table  table-bordered  no-margin">
                            <thead class="cssTHead HeaderFixed">
                                <tr>
                                     <th style="width: 2%;">SNo
                                    </th>
                                    <th style="width: 10%;">
                                        Attribute
                                    </th>
                                    <th style="width: 14%;">
                                        Result
                                    </th>
                                    <th style="width: 5%;">
                                        Units
                                    </th>
                                    <th style="width: 14%;">
                                        Normal
                                    </th>
                                    <th style="width: 14%;">
                                        Entered
                                    </th>
                                    <th style="width: 5%;">
                                        Checked
                                    </th>
                                    <th style="width: 14%;">
                                        Checked By
                                    </th>
                                    <th style="width: 6%;">
                                        Status
                                    </th>
                                </tr>
                            </thead>
                            <tbody>
                        </HeaderTemplate>
                        <ItemTemplate>
                                                <tr>
                                                    <td style="width: 2%;">
                                                        <%# Container.ItemIndex + 1 %>
                                                        <input id="hidSlno" type="hidden" runat="server" value='<%# Container.ItemIndex + 1 %>' />
                                                    </td>
                                                    <td style="width: 10%; white-space: initial">
                                                        <%# Container.DataItem("MainProcedure") %>
                                                    </td>
                                                    <td style="width: 14%; white-space: initial" title='<%# Container.DataItem("PDC_DESC") %>'>
                                                        <div class="Trimchar">
                                                            <%# Container.DataItem("PDC_DESC") %>
                                                        </div>
                                                    </td>
                                                    <td style="width: 5%;">
                                                        <%# IIf(IsDBNull(Container.DataItem("result")), "", Container.DataItem("result")) %>
                                                    </td>
                                                    <td style="width: 14%;">
                                                        <%# IIf(IsDBNull(Container.DataItem("TSC_UNITS")), "", Container.DataItem("TSC_UNITS")) %>
                                                    </td>
                                                    <td style="width: 14%;">
                                                        <%# IIf(IsDBNull(Container.DataItem("normal")), "", Container.DataItem("normal")) %>
                                                    </td>
                                                    <td style="width: 5%;">
                                                        <%# NullCheckDate(Container.DataItem("TSD_ENTDATE")) %>
                                                    </td>
                                                    <td style="width: 14%;">
                                                        <%# NullCheckDate(Container.DataItem("TSD_CHECKDATE")) %>
                                                    </td>
                                                    <td style="width: 6%;">
                                                        <%# IIf(Container.DataItem("TSC_CHECKED") = "P", "<div style='border-radius: 29px;padding-top: 1px; border: solid 2px rgb(0, 236, 255);' title='Indcates Provisional Result' class='Priority Legend LGShadow'><b style='color: BLUE;'>P</b></div>", "") %>
                                                        <input id="hidBmcCnt" type="hidden" runat="server" value='<%# Container.DataItem("BMC_CNT") %>' />
                                                        <input id="HidBmcSlno" type="hidden" runat="server" value='<%# Container.DataItem("bmc_slno") %>' />
                                                        <input id="hidBmno" type="hidden" runat="server" value='<%# Container.DataItem("Bm_NO") %>' />
                                                        <input id="hidPdCode" type="hidden" runat="server" value='<%# Container.DataItem("pd_code") %>' />
                                                        <input id="hidPdCodeSub" type="hidden" runat="server" value='<%# Container.DataItem("tsc_sub") %>' />
                                                        <input id="hidReporttype" type="hidden" runat="server" value='<%# Container.DataItem("PDC_TESTREPTYPE") %>' />
                                                        <input id="hidProGroup" type="hidden" runat="server" value='<%# Container.DataItem("PGC_DESC") %>' />
                                                        <input id="hidTestName" type="hidden" runat="server" value='<%# Container.DataItem("TSC_PDCODESUB") %>' />
                                                        <input id="hidSmcSlno" type="hidden" runat="server" value='<%# Container.DataItem("SMC_SLNO") %>' />
                                                        <asp:Button ID="btnViewResult" runat="server" CommandName="View" CssClass="NewButton"
                                                            Style="height: 24px; margin-top: -2px;" Text="View" Visible='<%# IIf(Container.DataItem("TSC_ENTERED") = "Y", True, False) %>' />
                                                    </td>
                                                </tr>
                                            </ItemTemplate>
                                            <FooterTemplate>
                                                </table>
                                            </FooterTemplate>
                    </asp:Repeater>
              </div>
                <input type="hidden" id="hidBmcSlnoCommon" runat="server" />
                <div id="DivMailConfirm" runat="server" style="height: 195px;">
                </div>
            </div>
            <input type="button" id="btnrefresh" runat="server" value="btndummy" style="display: none;" />
            <input type="hidden" id="hdnptno" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
        <iframe id="PrintFrameForEntryPage" style="width: 99%; display: none; height: 90%;">
        </iframe>
    </form>
</body>
</html>
