<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="ResultPrintPreview.aspx.vb"
    Inherits="LabResult_ResultPrintPreview" %>

<html>
<head>
    <title>Result Print Preview</title>
    <link href="../bootstrap/css/bootstrap.min.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="PrintForm" runat="server">
    <asp:Label ID="lblNothing" runat="server" Visible="false">Nothing to print</asp:Label>
    <asp:Repeater ID="rptPrint" runat="server">
        <HeaderTemplate>
            <input type="button" value="Print" onclick="window.print();" />
        </HeaderTemplate>
        <ItemTemplate>
            <h4>Bill No: <%# Container.DataItem("BmNo") %></h4>
            <asp:Repeater ID="rptLines" runat="server" DataSource='<%# ResultLines(Container.DataItem) %>'>
                <HeaderTemplate>
                    <table class="table table-bordered">
                        <tr><th>Attribute</th><th>Result</th><th>Units</th><th>Normal</th><th>Entered</th><th>Checked</th></tr>
                </HeaderTemplate>
                <ItemTemplate>
                        <tr>
                            <td><%# Container.DataItem("PDC_DESC") %></td>
                            <td><%# Container.DataItem("result") %></td>
                            <td><%# Container.DataItem("TSC_UNITS") %></td>
                            <td><%# Container.DataItem("normal") %></td>
                            <td><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:dd/MM/yyyy hh:mm:ss tt}", Container.DataItem("TSD_ENTDATE")) %></td>
                            <td><%# String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:dd/MM/yyyy hh:mm:ss tt}", Container.DataItem("TSD_CHECKDATE")) %></td>
                        </tr>
                </ItemTemplate>
                <FooterTemplate>
                    </table>
                </FooterTemplate>
            </asp:Repeater>
        </ItemTemplate>
    </asp:Repeater>
    </form>
</body>
</html>
