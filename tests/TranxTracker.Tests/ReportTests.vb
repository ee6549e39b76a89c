Imports System.IO
Imports System.Xml.Linq
Imports TranxTracker_v2._01.My

''' <summary>
''' Building a report in ReportOptions and running it on Start, over the sample company file.
''' </summary>
Public Class ReportTests
    Inherits ProgramTest

    ''' <summary>
    ''' NUnit runs the SetUp in ProgramTest first, so this saved connection goes on top of its reset
    ''' settings.
    ''' </summary>
    <SetUp>
    Public Sub Connect()
        SaveConnection()
    End Sub

    ''' <summary>Opens ReportOptions as Start does, with no accounts synced yet.</summary>
    Private Function ShowReportOptions(ByVal title As String) As ReportOptions
        ' Emptying MyAccounts leaves the account filter with only its All Accounts entry until a
        ' sync runs.
        Exec("DELETE From MyAccounts")
        Dim start As Start = MyProject.Forms.Start
        start.Show()
        ' An empty title starts a new report through Add New; any other title picks that saved
        ' report and opens it with Edit.
        If title = "" Then
            start.DDL_Report.SelectedItem = "Add New"
        Else
            start.DDL_Report.SelectedItem = title
            Click(start.BTN_Edit)
        End If
        Return MyProject.Forms.ReportOptions
    End Function

    ''' <summary>Opens ReportOptions, clicks Sync Filters and waits for the accounts.</summary>
    Private Function OpenReportOptions(ByVal title As String) As ReportOptions
        Dim options As ReportOptions = ShowReportOptions(title)
        Click(options.BTN_Sync)
        ' Checking is an account of the sample company, so its arrival in series one's account
        ' filter shows that the sync has loaded.
        Pump(Function() options.SeriesFilters(0)(0).Items.Contains("Checking"))
        Return options
    End Function

    ''' <summary>Saves a report whose series are (name, type, year, account, entity).</summary>
    Private Sub SaveReport(ByVal title As String, ParamArray series()() As String)
        Dim options As ReportOptions = OpenReportOptions("")
        options.TB_Title.Text = title
        ' Each series is (name, type, year, account, entity): the account goes to filter 0 and the
        ' entity to filter 2. Series that are not given stay unchecked.
        For n As Integer = 0 To series.Length - 1
            options.SeriesName(n).Text = series(n)(0)
            options.SeriesType(n).SelectedItem = series(n)(1)
            options.SeriesYear(n).SelectedItem = series(n)(2)
            options.SeriesEnabled(n).Checked = True
            options.SeriesFilters(n)(0).SelectedItem = series(n)(3)
            options.SeriesFilters(n)(2).SelectedItem = series(n)(4)
        Next
        Click(options.BTN_Save)
        Pump(Function() options.IsDisposed)
    End Sub

    Private Function RunReport(ByVal title As String, ByVal isLicensed As Boolean) As Start
        Dim start As Start = MyProject.Forms.Start
        start.Show()
        ' Evaluation mode is set directly on Start instead of going through the licence chain.
        start.isAppEval = Not isLicensed
        start.DDL_Report.SelectedItem = title
        Click(start.LBL_Start)
        ' Waits for the build to end, whether it completed, failed or was stopped.
        Pump(Function() Not start.isReportBuildUnderway)
        Return start
    End Function

    ''' <summary>Saves a company file of the given number of records beside the data file.</summary>
    Private Function SaveBigCompany(ByVal count As Integer, ByVal record As Func(Of Integer, XElement)) As String
        ' The file is written into this test's own temp folder, next to its data file.
        Dim bigCompany As String = Path.Combine(Path.GetDirectoryName(DataFile), "big.xml")
        ' Records are numbered from 1 to count, and each number is passed to record to build its
        ' element.
        Dim company As New XElement("Company", Enumerable.Range(1, count).Select(record))
        company.Save(bigCompany)
        Return bigCompany
    End Function

    Private Function SeriesRows() As Long
        ' COUNT arrives as a Long, hence the conversion.
        Return CLng(Scalar("SELECT COUNT(*) From MySeriesData"))
    End Function

    Private Shared ReadOnly InvoicesAndChecks()() As String = {
        New String() {"Invoices", "Invoice", "2023", "All Accounts", "All Entities"},
        New String() {"Checks", "Check", "2023", "All Accounts", "All Entities"}}

    <Test>
    Public Sub SyncFiltersFillsTheListsFromTheCompanyFile()
        Dim options As ReportOptions = ShowReportOptions("")
        CollectionAssert.AreEqual({"All Accounts"}, options.SeriesFilters(0)(0).Items)
        Assert.IsFalse(options.BTN_Discard.Visible)
        Click(options.BTN_Sync)
        ' Sync Filters is disabled while it runs, so its return to enabled marks the end of the
        ' sync.
        Pump(Function() options.BTN_Sync.Enabled)
        ' These are the counts the sample company gives after a sync; the account named Old
        ' Savings must not be among those stored.
        Assert.AreEqual(5L, Scalar("SELECT COUNT(*) From MyAccounts"))
        Assert.AreEqual(0L, Scalar("SELECT COUNT(*) From MyAccounts Where AccountName = 'Old Savings'"))
        Assert.AreEqual(2L, Scalar("SELECT COUNT(*) From MyClasses"))
        Assert.AreEqual(5L, Scalar("SELECT COUNT(*) From MyEntities"))
        Assert.AreEqual(6L, Scalar("SELECT COUNT(*) From MyItems"))
        ' The entity list keeps All Entities first, then the names in order, with a sub-entity
        ' written as parent:child.
        CollectionAssert.AreEqual({"All Entities", "Acme Corp", "Acme Corp:Plant 2", "Dana Smith", "Owner", "Paper Supply Co"}, options.SeriesFilters(4)(2).Items)
        Assert.AreEqual("Status: Ready", options.LBL_Status.Text)
    End Sub

    <Test>
    Public Sub WithNoCompanyFileTheSyncIsCancelledAndTheListsStay()
        ' A stored account that the failed sync must neither delete nor drop from the list.
        Exec("INSERT INTO MyAccounts (QBID, AccountName) VALUES ('1', 'Kept')")
        OpenCompany(Nothing)
        MyProject.Forms.Start.Show()
        MyProject.Forms.ReportOptions.Show()
        Click(MyProject.Forms.ReportOptions.BTN_Sync)
        ExpectMessage("failed to establish a connection with Quickbooks")
        Assert.AreEqual(1L, Scalar("SELECT COUNT(*) From MyAccounts"))
        CollectionAssert.AreEqual({"All Accounts", "Kept"}, MyProject.Forms.ReportOptions.SeriesFilters(0)(0).Items)
    End Sub

    <Test>
    Public Sub CancellingTheSyncKeepsTheStoredLists()
        ' 5000 accounts make the sync long enough for AbortBW, called right after the click, to
        ' stop it before it completes.
        OpenCompany(SaveBigCompany(5000, Function(i) New XElement("Account", New XAttribute("ListID", i), New XAttribute("FullName", "Account " & i.ToString))))
        Dim options As ReportOptions = ShowReportOptions("")
        Dim tables() As String = {"MyAccounts", "MyClasses", "MyEntities", "MyItems"}
        For Each table As String In tables
            ' There is no column list, so each of the four tables takes these two values.
            Exec("INSERT INTO " & table & " VALUES ('1', 'Kept')")
        Next
        Click(options.BTN_Sync)
        Mod_Filters.AbortBW()
        Pump(Function() options.BTN_Sync.Enabled)
        ' After the cancel, every table still holds only its Kept row.
        For Each table As String In tables
            Assert.AreEqual(1L, Scalar("SELECT COUNT(*) From " & table), table)
        Next
    End Sub

    <Test>
    Public Sub SavingAReportStoresOneRowUnderItsTitleAndEditShowsIt()
        SaveReport("Sales", InvoicesAndChecks)
        ' A new report is one row. Only the two given series are enabled, and unused series still
        ' store default filters such as All Items.
        Assert.AreEqual(1L, Scalar("SELECT COUNT(*) From MyReports Where ReportTitle = 'Sales'"))
        Assert.AreEqual("Invoice", Scalar("SELECT S1Type From MyReports"))
        Assert.AreEqual("True", Scalar("SELECT S2Enabled From MyReports"))
        Assert.AreEqual("False", Scalar("SELECT S3Enabled From MyReports"))
        Assert.AreEqual("All Items", Scalar("SELECT S5Item From MyReports"))
        CollectionAssert.Contains(MyProject.Forms.Start.DDL_Report.Items, "Sales")

        Dim options As ReportOptions = OpenReportOptions("Sales")
        Assert.AreEqual("Checks", options.SeriesName(1).Text)
        Assert.AreEqual("Check", options.SeriesType(1).Text)
        options.SeriesName(0).Text = "Invoiced"
        ' Saving after Edit changes the existing row rather than adding one, so the count stays 1
        ' and the row holds the new name.
        Click(options.BTN_Save)
        Pump(Function() options.IsDisposed)
        Assert.AreEqual(1L, Scalar("SELECT COUNT(*) From MyReports"))
        Assert.AreEqual("Invoiced", Scalar("SELECT S1Name From MyReports"))
    End Sub

    <Test>
    Public Sub DiscardDeletesTheReportOpenedWithEdit()
        SaveReport("Sales", InvoicesAndChecks)
        SaveReport("Costs", InvoicesAndChecks)
        Dim options As ReportOptions = ShowReportOptions("Sales")
        ' Discard after Edit deletes only that report, and Start's list keeps Add New last.
        Click(options.BTN_Discard)
        Pump(Function() options.IsDisposed)
        Assert.AreEqual("Costs", Scalar("SELECT ReportTitle From MyReports"))
        Assert.AreEqual(1L, Scalar("SELECT COUNT(*) From MyReports"))
        CollectionAssert.AreEqual({"Costs", "Add New"}, MyProject.Forms.Start.DDL_Report.Items)
    End Sub

    <Test>
    Public Sub AnEvaluationRunWritesEverySecondRow()
        SaveReport("Sales", InvoicesAndChecks)
        RunReport("Sales", False)
        ' The sample has 6 matching records for invoices and checks in 2023; evaluation writes
        ' every second one, 3 in all.
        ExpectMessage("displaying detail from 3 of 6 available records")
        Assert.AreEqual(3L, SeriesRows())
    End Sub

    <Test>
    Public Sub ALicensedRunWritesEveryRowAndShowsTheMonthlyTotals()
        SaveReport("Sales", InvoicesAndChecks)
        Dim start As Start = RunReport("Sales", True)
        Assert.AreEqual(6L, SeriesRows())
        ' Each grid row is series, month and total joined by spaces. The 6 records give 5 monthly
        ' totals, so two of them fall in the same month and are added together.
        Dim shownRows = start.DGV_Report.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value)))
        CollectionAssert.AreEqual({"Invoices January 1,500.50", "Invoices February 450.00", "Invoices March 99.99",
                                   "Checks January 75.25", "Checks February 40.00"}, shownRows)
        ' When the run ends, Start is enabled again and Stop is disabled.
        Assert.IsTrue(start.LBL_Start.Enabled)
        Assert.IsFalse(start.LBL_Stop.Enabled)
    End Sub

    ''' <summary>A filter keeps the name itself and every "Name:Sub" below it.</summary>
    <TestCase("Sales", "All Entities", 1L)>
    <TestCase("All Accounts", "Acme Corp", 5L)>
    Public Sub AFilterNarrowsTheRows(ByVal account As String, ByVal entity As String, ByVal rows As Long)
        ' With the All Transactions type, account Sales across all entities keeps 1 row. All
        ' accounts limited to one entity keep 5 rows, its sub-entity included.
        SaveReport("Filtered", New String() {"All", "All Transactions", "2023", account, entity})
        RunReport("Filtered", True)
        Assert.AreEqual(rows, SeriesRows())
    End Sub

    ''' <summary>Columns left NULL keep a series off and unfiltered; a value that cannot be read stops only that run.</summary>
    <Test>
    Public Sub ABadSavedValueStopsOnlyItsRunAndNullColumnsAreOffAndUnfiltered()
        ' Only series one is set. 'Yes please' in S1Enabled cannot be read as a Boolean, so the
        ' first run ends with an error.
        Exec("INSERT INTO MyReports (ReportTitle, S1Name, S1Type, S1Year, S1Enabled) VALUES ('Sales', 'Invoices', 'Invoice', '2023', 'Yes please')")
        Dim start As Start = RunReport("Sales", True)
        ExpectMessage("error while building your report")
        Assert.IsTrue(start.LBL_Start.Enabled)
        Exec("UPDATE MyReports SET S1Enabled = 'True'")
        RunReport("Sales", True)
        ' With S1Enabled set to True the same row runs, and its NULL filters count as no filter: 4
        ' rows, the 2023 invoices.
        Assert.AreEqual(4L, SeriesRows())
    End Sub

    <Test>
    Public Sub StopCancelsTheRunAndWritesNothing()
        ' 20000 invoices of 1.00 in May 2023 make the run long enough for Stop, clicked straight
        ' after Start, to cancel it before anything is written.
        Dim bigCompany As String = SaveBigCompany(20000, Function(i) New XElement("Transaction", New XAttribute("TxnID", i), New XAttribute("TxnType", "Invoice"),
            New XAttribute("TxnDate", "2023-05-01"), New XAttribute("AccountRef", "Sales"), New XAttribute("Amount", "1.00")))
        SaveReport("Sales", InvoicesAndChecks)
        ' Opened only after SaveReport, whose sync waits for the sample company's Checking
        ' account, which this file does not have.
        OpenCompany(bigCompany)
        Dim start As Start = MyProject.Forms.Start
        start.isAppEval = False
        start.DDL_Report.SelectedItem = "Sales"
        Click(start.LBL_Start)
        Click(start.LBL_Stop)
        Pump(Function() Not start.isReportBuildUnderway)
        Assert.AreEqual(0L, SeriesRows())
        ' The status goes back to Ready once the stopped run has ended.
        Assert.AreEqual("Status: Ready", start.LBL_Status.Text)
    End Sub

    <Test>
    Public Sub WithNoCompanyFileTheRunStopsAndTheConnectionIsMarkedFailed()
        SaveReport("Sales", InvoicesAndChecks)
        OpenCompany(Nothing)
        ' SaveConnection set QBConOK to True in SetUp, so a False afterwards shows that the failed
        ' run marked the connection as failed.
        Dim start As Start = RunReport("Sales", True)
        ExpectMessage("failed to establish a connection with Quickbooks")
        Assert.IsFalse(MySettings.Default.QBConOK)
        ' As after any run that has ended, Start is enabled again and the progress bar is hidden.
        Assert.IsTrue(start.LBL_Start.Enabled)
        Assert.IsFalse(start.LBL_Stop.Enabled)
        Assert.IsFalse(start.PBAR_1.Visible)
        Assert.AreEqual("Status: Ready", start.LBL_Status.Text)
    End Sub
End Class
