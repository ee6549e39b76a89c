Imports System.Data.SqlServerCe

''' <summary>
''' Builds or edits a report: its title and five series, each with a name, transaction type, year,
''' Enabled, and account, class, entity and item filters. Sync Filters syncs the filter lists from
''' QuickBooks through Mod_Filters; Save writes the report into MyReports in the column order that
''' Mod_SeriesBuilder.PrepSeriesData reads, and Discard Report deletes the report opened with Edit.
''' </summary>
Public Class ReportOptions

    ''' <summary>
    ''' The title of the report to edit, or "" for a new one. Start sets it before Show.
    ''' </summary>
    Public EditTitle As String = ""
    Private isSyncUnderway As Boolean = False

    ' "All Transactions" and the types that Mod_SeriesBuilder.BuildSeries filters on.
    Private Shared ReadOnly TxnTypes() As String = {"All Transactions", "Accounts Receivable Refund", "Bill", "Bill Payment by Check",
        "Bill Payment by Card", "Build Assembly", "Charge", "Check", "Credit Card Charge", "Credit Card Credit", "Credit Memo", "Deposit",
        "Estimate", "Inventory Adjustment", "Invoice", "Item Receipt", "Journal Entry", "Liability Adjustment", "Paycheck",
        "Payroll Liability Check", "Purchase Order", "Receive Payment", "Sales Order", "Sales Receipt", "Sales Tax Payment", "Transfer",
        "Vendor Credit", "YTD Adjustment"}
    ' The four filters: their MyReports column suffix, the table Mod_Filters fills, its name column,
    ' and the choice that BuildSeries treats as no filter.
    Private Shared ReadOnly FilterFields() As String = {"Account", "Class", "Entity", "Item"}
    Private Shared ReadOnly FilterTables() As String = {"MyAccounts", "MyClasses", "MyEntities", "MyItems"}
    Private Shared ReadOnly FilterColumns() As String = {"AccountName", "ClassName", "EntityName", "ItemName"}
    Private Shared ReadOnly FilterAll() As String = {"All Accounts", "All Classes", "All Entities", "All Items"}
    ' A series' MyReports column suffixes, in the order PrepSeriesData reads them.
    Private Shared ReadOnly SeriesFields() As String = {"Name", "Type", "Year", "Enabled"}.Concat(FilterFields).ToArray()

    Friend ReadOnly SeriesName(4) As TextBox
    Friend ReadOnly SeriesType(4) As ComboBox
    Friend ReadOnly SeriesYear(4) As ComboBox
    Friend ReadOnly SeriesEnabled(4) As CheckBox
    ''' <summary>
    ''' Per series, the account, class, entity and item filter lists, in FilterFields order.
    ''' </summary>
    Friend ReadOnly SeriesFilters(4)() As ComboBox

    Public Sub New()
        InitializeComponent()
        For n As Integer = 0 To 4
            AddSeriesPage(n)
        Next
    End Sub

    Private Sub AddSeriesPage(ByVal n As Integer)
        Dim page As New TabPage("Series " & (n + 1).ToString)
        Dim years As New List(Of String)
        For y As Integer = Date.Now.Year To Date.Now.Year - 10 Step -1
            years.Add(y.ToString)
        Next
        SeriesName(n) = New TextBox With {.Text = "Series " & (n + 1).ToString}
        SeriesType(n) = NewList(TxnTypes)
        SeriesYear(n) = NewList(years.ToArray)
        SeriesEnabled(n) = New CheckBox With {.Text = "Enabled", .Checked = (n = 0)}
        AddRow(page, 0, "Name:", SeriesName(n))
        AddRow(page, 1, "Type:", SeriesType(n))
        AddRow(page, 2, "Year:", SeriesYear(n))
        AddRow(page, 3, "", SeriesEnabled(n))
        SeriesFilters(n) = New ComboBox(3) {}
        For f As Integer = 0 To 3
            SeriesFilters(n)(f) = NewList({FilterAll(f)})
            AddRow(page, 4 + f, FilterFields(f) & ":", SeriesFilters(n)(f))
        Next
        TAB_Series.TabPages.Add(page)
    End Sub

    Private Shared Function NewList(ByVal choices() As String) As ComboBox
        Dim list As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        list.Items.AddRange(choices)
        list.SelectedIndex = 0
        Return list
    End Function

    Private Shared Sub AddRow(ByVal page As TabPage, ByVal row As Integer, ByVal caption As String, ByVal input As Control)
        page.Controls.Add(New Label With {.Text = caption, .Location = New Point(10, 15 + row * 28), .AutoSize = True})
        input.Location = New Point(80, 12 + row * 28)
        input.Width = 290
        page.Controls.Add(input)
    End Sub

    ''' <summary>
    ''' Selects a value, adding it first when the list lacks it (a saved filter not synced yet).
    ''' </summary>
    Private Shared Sub SelectValue(ByVal list As ComboBox, ByVal value As String)
        If Not list.Items.Contains(value) Then list.Items.Add(value)
        list.SelectedItem = value
    End Sub

    Private Sub ReportOptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If isSyncUnderway = True Then Mod_Filters.AbortBW()
        If Application.OpenForms.Count <= 1 AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then Application.Exit()
    End Sub

    Private Sub ReportOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TB_Title.Text = EditTitle
        FillFilters()
        If EditTitle <> "" Then LoadReport(EditTitle)
        BTN_Discard.Visible = (EditTitle <> "")
    End Sub

    Private Sub BTN_Sync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Sync.Click
        BTN_Sync.Enabled = False
        isSyncUnderway = True
        Mod_Filters.InitializeBW()
    End Sub

    ''' <summary>
    ''' Offers "All …" and then the synced names in each filter list, keeping each selection.
    ''' </summary>
    Private Sub FillFilters()
        Dim cmd As New SqlCeCommand
        cmd.Connection = Start._conn
        For f As Integer = 0 To 3
            Dim names As New List(Of String) From {FilterAll(f)}
            cmd.CommandText = "SELECT " & FilterColumns(f) & " From " & FilterTables(f) & " Order By " & FilterColumns(f)
            Dim dr As SqlCeDataReader = cmd.ExecuteReader
            While dr.Read = True
                names.Add(dr.Item(0).ToString)
            End While
            dr.Dispose()
            For n As Integer = 0 To 4
                Dim chosen As String = SeriesFilters(n)(f).Text
                SeriesFilters(n)(f).Items.Clear()
                SeriesFilters(n)(f).Items.AddRange(names.ToArray)
                SelectValue(SeriesFilters(n)(f), chosen)
            Next
        Next
        cmd.Dispose()
    End Sub

    Private Sub LoadReport(ByVal title As String)
        Dim cmd As New SqlCeCommand
        cmd.Connection = Start._conn
        cmd.CommandText = "SELECT * From MyReports Where ReportTitle = @ReportTitle"
        cmd.Parameters.AddWithValue("@ReportTitle", title)
        Dim dr As SqlCeDataReader = cmd.ExecuteReader
        While dr.Read = True
            For n As Integer = 0 To 4
                Dim i As Integer = 2 + n * 8
                SeriesName(n).Text = dr.Item(i).ToString
                SelectValue(SeriesType(n), dr.Item(i + 1).ToString)
                SelectValue(SeriesYear(n), dr.Item(i + 2).ToString)
                SeriesEnabled(n).Checked = CBool(dr.Item(i + 3).ToString)
                For f As Integer = 0 To 3
                    SelectValue(SeriesFilters(n)(f), dr.Item(i + 4 + f).ToString)
                Next
            Next
        End While
        dr.Dispose()
        cmd.Dispose()
    End Sub

    Private Sub ShowIdle()
        isSyncUnderway = False
        BTN_Sync.Enabled = True
        PBAR1.Value = 0
        LBL_Status.Text = "Status: Ready"
    End Sub

    Public Sub FilterSyncComplete()
        ShowIdle()
        FillFilters()
    End Sub

    Public Sub FilterSyncCancelled()
        ShowIdle()
    End Sub

    ''' <summary>
    ''' Deletes the report of this title and returns the command, which still holds @ReportTitle.
    ''' </summary>
    Private Function DeleteReport(ByVal title As String) As SqlCeCommand
        Dim cmd As New SqlCeCommand
        cmd.Connection = Start._conn
        cmd.CommandText = "DELETE From MyReports Where ReportTitle = @ReportTitle"
        cmd.Parameters.AddWithValue("@ReportTitle", title)
        cmd.ExecuteNonQuery()
        Return cmd
    End Function

    ''' <summary>
    ''' Replaces any report of the same title with this one, every series field set, then lists it
    ''' on Start and closes.
    ''' </summary>
    Private Sub BTN_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Save.Click
        Dim title As String = TB_Title.Text.Trim
        If title = "" Then
            MessageBox.Show("Please specify a report title and try again.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim cmd As SqlCeCommand = DeleteReport(title)
        Dim columns As New List(Of String) From {"ReportTitle"}
        For n As Integer = 0 To 4
            Dim values As New List(Of String) From {SeriesName(n).Text, SeriesType(n).Text, SeriesYear(n).Text, SeriesEnabled(n).Checked.ToString}
            values.AddRange(SeriesFilters(n).Select(Function(list) list.Text))
            For i As Integer = 0 To SeriesFields.Length - 1
                Dim column As String = "S" & (n + 1).ToString & SeriesFields(i)
                columns.Add(column)
                cmd.Parameters.AddWithValue("@" & column, values(i))
            Next
        Next
        cmd.CommandText = "INSERT INTO MyReports (" & String.Join(", ", columns) & ") VALUES (@" & String.Join(", @", columns) & ")"
        cmd.ExecuteNonQuery()
        cmd.Dispose()

        Start.LoadReports()
        Start.DDL_Report.SelectedItem = title
        Me.Close()
    End Sub

    Private Sub BTN_Discard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Discard.Click
        DeleteReport(EditTitle).Dispose()
        Start.LoadReports()
        Me.Close()
    End Sub
End Class
