Imports System.Data.SqlServerCe

''' <summary>
''' The main window: lists the saved reports, runs the selected one through Mod_SeriesBuilder and
''' shows each series' monthly totals when the build is complete.
''' </summary>
Public Class Start

    ''' <summary>
    ''' The program's connection to its data file. It is opened when Start is first created, so
    ''' the forms that borrow it (Reg_Validate, Reg_DeactPanel, Mod_SeriesBuilder) find it open even
    ''' before Start is shown.
    ''' </summary>
    Public _conn As New SqlCeConnection("DataSource = |DataDirectory|\TranxTracker_DATA.sdf; password = YOUR_DB_PASSWORD")
    Public isAppEval As Boolean = True
    Public isReportBuildUnderway As Boolean = False
    ''' <summary>
    ''' Shared because Mod_SeriesBuilder clears it from its worker thread, where the default
    ''' instance "Start" would be another form; VB does not evaluate the instance for a shared member.
    ''' </summary>
    Public Shared isReportBlank As Boolean = True

    Private Const AddNew As String = "Add New"

    Public Sub New()
        InitializeComponent()
        _conn.Open()
    End Sub

    Private Sub Start_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Application.OpenForms.Count <= 1 AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then Application.Exit()
    End Sub

    Private Sub Start_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadReports()
        If My.Settings.IsFirstRun = True Then UsersGuide.Show()
    End Sub

    ''' <summary>
    ''' Lists the saved report titles, then "Add New".
    ''' </summary>
    Public Sub LoadReports()
        Dim cmd As New SqlCeCommand
        cmd.Connection = _conn
        cmd.CommandText = "SELECT ReportTitle From MyReports Order By ReportTitle"
        Dim dr As SqlCeDataReader = cmd.ExecuteReader
        DDL_Report.Items.Clear()
        While dr.Read = True
            DDL_Report.Items.Add(dr.Item(0).ToString)
        End While
        DDL_Report.Items.Add(AddNew)
        dr.Dispose()
        cmd.Dispose()
    End Sub

    Private Sub DDL_Report_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDL_Report.SelectedIndexChanged
        If DDL_Report.SelectedItem Is Nothing OrElse DDL_Report.SelectedItem.ToString <> AddNew Then Exit Sub
        DDL_Report.SelectedIndex = -1
        ShowReportOptions("")
    End Sub

    Private Sub BTN_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Edit.Click
        If DDL_Report.SelectedIndex < 0 Then Exit Sub
        ShowReportOptions(DDL_Report.SelectedItem.ToString)
    End Sub

    ''' <summary>
    ''' ReportOptions syncs its filters from QuickBooks, so it opens only with a working connection;
    ''' otherwise the connection settings open.
    ''' </summary>
    Private Sub ShowReportOptions(ByVal title As String)
        If My.Settings.QBConOK = False Then
            ConSettings.Show()
            Exit Sub
        End If
        ReportOptions.EditTitle = title
        ReportOptions.Show()
    End Sub

    Private Sub LBL_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBL_Start.Click
        If isReportBuildUnderway = True OrElse DDL_Report.SelectedIndex < 0 Then Exit Sub
        If My.Settings.QBConOK = False Then
            ConSettings.Show()
            Exit Sub
        End If
        LBL_Start.Enabled = False
        LBL_Stop.Enabled = True
        PBAR_1.Visible = True
        isReportBuildUnderway = True
        isReportBlank = True
        DGV_Report.Rows.Clear()
        Mod_SeriesBuilder.InitializeBW()
    End Sub

    Private Sub LBL_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBL_Stop.Click
        Mod_SeriesBuilder.AbortBW()
    End Sub

    ''' <summary>
    ''' The idle state that InitializeBW's failure path also puts back.
    ''' </summary>
    Private Sub ShowIdle()
        LBL_Stop.Enabled = False
        LBL_Start.Enabled = True
        LBL_Status.Text = "Status: Ready"
        PBAR_1.Visible = False
        isReportBuildUnderway = False
    End Sub

    Public Sub ReportBuildCancelled()
        ShowIdle()
    End Sub

    ''' <summary>
    ''' Shows each series' monthly totals from MySeriesData.
    ''' </summary>
    Public Sub ReportBuildComplete()
        ShowIdle()
        If isReportBlank = True Then Exit Sub
        Dim cmd As New SqlCeCommand
        cmd.Connection = _conn
        cmd.CommandText = "SELECT SeriesName, TxnMonth, SUM(TxnAmount) From MySeriesData " &
                          "Group By SeriesNumber, SeriesName, TxnMonth Order By SeriesNumber, CAST(TxnMonth AS int)"
        Dim dr As SqlCeDataReader = cmd.ExecuteReader
        While dr.Read = True
            DGV_Report.Rows.Add(dr.Item(0).ToString, MonthName(CInt(dr.Item(1))), FormatNumber(dr.Item(2), 2))
        End While
        dr.Dispose()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' After a deactivation this installation is disabled until reactivated: so are its report functions.
    ''' </summary>
    Public Sub LockStart()
        SetReportFunctions(False)
    End Sub

    Public Sub UnlockStart()
        SetReportFunctions(True)
    End Sub

    Private Sub SetReportFunctions(ByVal isEnabled As Boolean)
        DDL_Report.Enabled = isEnabled
        BTN_Edit.Enabled = isEnabled
        LBL_Start.Enabled = isEnabled
    End Sub

    Private Sub MNU_ConSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_ConSettings.Click
        ConSettings.Show()
    End Sub

    Private Sub MNU_Validate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Validate.Click
        Reg_Validate.Show()
    End Sub

    Private Sub MNU_Deactivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Deactivate.Click
        Reg_DeactPanel.Show()
    End Sub

    Private Sub MNU_UsersGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_UsersGuide.Click
        UsersGuide.Show()
    End Sub
End Class
