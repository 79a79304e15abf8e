Imports System.Globalization
Imports System.IO
Imports Xunit

' The page's jobs over HTTP, on rows that the tests put into MariaDB (hospital H1 and user U1 of src/web.config).
Public Class LabResultViewTests
    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test gets its own Browser, cookie
    ''' jar and session.
    ''' </summary>
    Private ReadOnly browser As Browser = New Browser

    ''' <summary>
    ''' Resets the fixture rows before every test. REPLACE, and DELETE followed by INSERT, let
    ''' reruns reach the same state instead of failing on duplicate keys.
    ''' </summary>
    Public Sub New()
        ' Hospital H1. The 7 matches the seven-days-back from date that the tests expect, and L1
        ' matches the lab of every Testresult row inserted below.
        Browser.Execute("REPLACE INTO Hospmast VALUES ('H1', 'MAIN', 7, 'L1')")
        Browser.Execute("DELETE FROM Usermenu WHERE HO_CODE = 'H1' AND USER_CODE = 'U1'")
        ' GetUserMenuData returns these rights for module LR and type S; the first test then
        ' expects hidHideResultRight to be 1.
        For Each right As String In {"ALLOW_TO_VIEW_HIDDEN_RESU", "ALLOW_TO_PRINT"}
            Browser.Execute("INSERT INTO Usermenu VALUES ('H1', 'U1', 'LR', 'S', ?)", right)
        Next
        ' TD3's name holds an ampersand, so the look-up test can check HTML encoding.
        Browser.Execute("REPLACE INTO Docmast VALUES ('TD1', 'DR TEST ONE'), ('TD2', 'DR TEST TWO'), ('TD3', 'DR SMITH & JONES')")
        Browser.Execute("REPLACE INTO Procmast VALUES ('TCBC', 'TEST PANEL', 'N', 'HAEMATOLOGY'), ('THB', 'HAEMO TEST', 'N', 'HAEMATOLOGY'), ('TWBC', 'WHITE TEST', 'N', 'HAEMATOLOGY')")
        Browser.Execute("REPLACE INTO Companymast VALUES ('TC1', 'TEST COMPANY')")
        Browser.Execute("REPLACE INTO Insurancemast VALUES ('TI1', 'TEST INSURANCE')")
        ' UHIDs around U123 that each match mode tells apart; TS5's result is not entered, so it is never listed.
        For Each bill As String() In {({"TS1", "TB1", "U123", "TD1"}), ({"TS2", "TB2", "U123S", "TD1"}), ({"TS3", "TB3", "NU123", "TD1"}), ({"TS4", "TB4", "WU123W", "TD2"}), ({"TS5", "TB5", "U123", "TD1"})}
            ' Each patient is named PATIENT plus the UHID, which the CS test reads back.
            Browser.Execute("REPLACE INTO Patmast VALUES (?, ?, 'F', '1990-01-01', ?)", bill(2), "PATIENT " & bill(2), "a@example.org")
            ' Bills dated NOW() fall inside the default seven-day search range.
            Browser.Execute("REPLACE INTO Billmast VALUES (?, 'H1', ?, NOW(), ?, ?, 'OP', 'PANEL')", bill(0), bill(1), bill(2), bill(3))
            ' Testresult rows are inserted rather than replaced, so the bill's old lines are
            ' deleted first. TS5 alone is marked N where the others have Y.
            Browser.Execute("DELETE FROM Testresult WHERE BMC_SLNO = ?", bill(0))
            Browser.Execute("INSERT INTO Testresult VALUES (?, 1, 'TCBC', 'TCBC', 'THB', 'L1', 'SM1', '13.5', 'g/dL', '13-17', NOW(), NULL, ?, 'P')", bill(0), If(bill(0) = "TS5", "N", "Y"))
        Next
        ' A second line on TS1 with its own values (7000, 4000-11000), which the Fill, View and
        ' print tests look for.
        Browser.Execute("INSERT INTO Testresult VALUES ('TS1', 2, 'TCBC', 'TWBC', 'TWBC', 'L1', 'SM1', '7000', '/uL', '4000-11000', NOW(), NOW(), 'Y', 'N')")
        ' Opens the page, so the first Click has a form and view state to post back.
        browser.Open(Browser.PageUrl)
    End Sub

    ''' <summary>
    ''' Formats a date the way the page shows it, dd/MM/yyyy; Day(0) is today.
    ''' </summary>
    Private Shared Function Day(ByVal daysBack As Integer) As String
        Return DateTime.Now.AddDays(-daysBack).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    Private Function Field(ByVal name As String) As String
        Return browser.Fields()(name)
    End Function

    ''' <summary>
    ''' Finds single-digit bill numbers that end a table cell, removes duplicates, sorts them and
    ''' joins them with commas. For example, TB2 twice and TB1 once gives TB1,TB2.
    ''' </summary>
    Private Function ListedBills() As String
        Return String.Join(",", Text.RegularExpressions.Regex.Matches(browser.Html, "\b(TB\d)\s*</td>").Select(Function(m) m.Groups(1).Value).Distinct().OrderBy(Function(b) b))
    End Function

    Private Sub FillBillTB1()
        ' An exact search for U123 lists only TB1, so the first repeater row's button, ctl01,
        ' belongs to TB1.
        browser.Click("btnSearch", "txtPtNo=U123", "cmbSearch=EX")
        browser.Click("RptTestStatusMainList$ctl01$Button1")
    End Sub

    <Fact>
    Public Sub OpenFillsDatesRightsAndThePatientFromCS()
        ' Opening with FrmPage=CS and a Ptno fills in the patient's UHID and name.
        browser.Open(Browser.PageUrl & "?FrmPage=CS&Ptno=U123")
        Assert.Equal(Day(7), Field("txtFromDate"))
        Assert.Equal(Day(0), Field("txtToDate"))
        Assert.Equal("1", Field("hidHideResultRight"))
        Assert.Equal("U123", Field("txtPtNo"))
        Assert.Equal("PATIENT U123", Field("txtPtName"))
    End Sub

    <Fact>
    Public Sub SearchListsTheBillsOfDoctorTestNameAndUhid()
        ' The hidden fields carry the codes that the look-ups would set. Only TB4 has doctor TD2.
        browser.Click("btnSearch", "txtDoctor=DR TEST TWO", "HidDoctor=TD2", "txtTestName=HAEMO TEST", "HidTestname=THB", "cmbSearch=EX")
        Assert.Equal("TB4", ListedBills())
        ' The filters are cleared and the UHID is typed with a space and in lower case, so
        ' matching U123S shows the page converts it first.
        browser.Click("btnrefresh", "txtDoctor=", "txtTestName=", "txtPtNo= u123s")
        Assert.Equal("TB2", ListedBills())
        Assert.Equal("U123S", Field("hdnptno"))
    End Sub

    <Theory>
    <InlineData("AW", "TB1,TB2,TB3,TB4")>
    <InlineData("ED", "TB1,TB3")>
    <InlineData("EX", "TB1")>
    <InlineData("ST", "TB1,TB2")>
    Public Sub MatchModesNarrowTheUhid(ByVal mode As String, ByVal bills As String)
        ' U123 is tested against U123, U123S, NU123 and WU123W. By the expected lists, ED keeps
        ' the ends-with matches, EX the exact one, ST the starts-with ones and AW all four. TB5
        ' never shows.
        browser.Click("btnSearch", "txtPtNo=U123", "cmbSearch=" & mode)
        Assert.Equal(bills, ListedBills())
    End Sub

    <Fact>
    Public Sub SearchWithNoBillSaysNoResultFound()
        browser.Click("btnSearch", "txtPtNo=NOSUCH")
        Assert.Contains("ShowError('Warning',' No Result Found');", browser.Html)
    End Sub

    <Theory>
    <InlineData("txtFromDate", "ShowError('Warning','Please enter from date ');")>
    <InlineData("txtToDate", "ShowError('Warning','Please enter to date ');")>
    Public Sub AnEmptyDateIsWarned(ByVal box As String, ByVal warning As String)
        ' Only the named date box is emptied, and the other keeps its default.
        browser.Click("btnSearch", box & "=")
        Assert.Contains(warning, browser.Html)
    End Sub

    <Fact>
    Public Sub ADateNotDdMmYyyyIsLogged()
        Dim log As String = Path.Combine(AppContext.BaseDirectory, "../../../../src/App_Data/ErrorLog.txt")
        ' Only the log text written after this point is searched, so older entries cannot satisfy
        ' the assertion.
        Dim before As Integer = If(File.Exists(log), File.ReadAllText(log).Length, 0)
        ' A yyyy-MM-dd date is posted where the page expects dd/MM/yyyy.
        browser.Click("btnSearch", "txtFromDate=2026-12-01")
        Assert.Contains("ShowError('Error','Error on load repeater');", browser.Html)
        Assert.Contains("Method : FillMainRepeater , Exception: Invalid date format", File.ReadAllText(log).Substring(before))
    End Sub

    <Fact>
    Public Sub FillShowsTheBillsResultLines()
        FillBillTB1()
        Assert.Contains("7000", browser.Html)
        Assert.Contains("WHITE TEST", browser.Html)
        Assert.Contains("$('#DivMailBtn').show();", browser.Html)
    End Sub

    <Fact>
    Public Sub ViewSendsThePrintPreviewThatShowsTheResult()
        FillBillTB1()
        ' The second row's View previews only its own line: the preview shows 4000-11000 but not
        ' the first line's 13-17.
        browser.Click("rptDetails$ctl02$btnViewResult")
        Assert.Contains("PrintPreview('../LabResult/ResultPrintPreview.aspx?Page=ResultPrint');", browser.Html)
        browser.Open(Browser.Site & "LabResult/ResultPrintPreview.aspx?Page=ResultPrint")
        Assert.Contains("TB1", browser.Html)
        Assert.Contains("4000-11000", browser.Html)
        Assert.DoesNotContain("13-17", browser.Html)
        ' A new Browser has a new session with no PrintData, so the preview says Nothing to print.
        Assert.Contains("Nothing to print", New Browser().Open(Browser.Site & "LabResult/ResultPrintPreview.aspx?Page=ResultPrint"))
    End Sub

    <Fact>
    Public Sub ViewWithAKeyMissingIsAnError()
        FillBillTB1()
        ' Blanking the row's hidden report type makes View fail, so no preview script is sent.
        browser.Click("rptDetails$ctl01$btnViewResult", "rptDetails$ctl01$hidReporttype=")
        Assert.Contains("ShowError('Error','Error on load view result ');", browser.Html)
        Assert.DoesNotContain("PrintPreview('", browser.Html)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheBoxesAndLists()
        FillBillTB1()
        ' The changed boxes must still return to their defaults or to empty.
        browser.Click("btnClear", "txtFromDate=01/01/2026", "txtBillNo=TB1")
        Assert.Equal("", Field("txtPtNo"))
        Assert.Equal("", Field("txtBillNo"))
        Assert.Equal(Day(7), Field("txtFromDate"))
        Assert.Equal("", ListedBills())
        Assert.DoesNotContain("7000", browser.Html)
    End Sub

    <Fact>
    Public Sub LoadAjaxListsEachLookUp()
        ' The expected results show that the look-ups match lower-case parts of names, and that
        ' the red span shows the typed text HTML-encoded. The Insurence spelling is the type name
        ' the page method expects.
        Assert.Contains("InsertDoctor('DR TEST TWO','TD2');", browser.LoadAjax("Doctor", "test two"))
        Assert.Contains("<span style='color:red'>&amp; jones</span>", browser.LoadAjax("Doctor", "& jones"))
        Assert.Contains("InsertTestName('HAEMO TEST','THB');", browser.LoadAjax("TestName", "haemo t"))
        Assert.Contains("InsertCompany('TEST COMPANY','TC1');", browser.LoadAjax("Company", "test comp"))
        Assert.Contains("InsertInsurance('TEST INSURANCE','TI1');", browser.LoadAjax("Insurence", "test ins"))
        ' A filter that matches nothing gets No Data Found instead of an empty list.
        Assert.Contains("No Data Found", browser.LoadAjax("TestName", "no such test"))
    End Sub
End Class
