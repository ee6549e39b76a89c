Imports System.Text.RegularExpressions
Imports System.Data.SqlServerCe
Imports Interop.QBFC10
''' <summary>
''' Builds up to five transaction series from one saved report. It queries QuickBooks on a
''' BackgroundWorker, collects the rows in the "temp" DataTable, then writes them to MySeriesData.
''' In Partial mode only every second row is written.
''' </summary>
Module Mod_SeriesBuilder
#Region "Variables"
    'AppCode
    Dim worker As System.ComponentModel.BackgroundWorker
    'SeriesBuilder States
    Private appDetailState As String = "Partial"
    Private isInitializing As Boolean = False 'holds whether the worker process is initializing
    Private isQBConFailure As Boolean = False 'set to true only if QB connection fails
    Private isSQLConFailure As Boolean = False 'set to true only if SQL connection fails
    Private IsSyncFailure As Boolean = False 'set to true only if worker process fails
    Private IsSyncSuccess As Boolean = False 'set to true only if worker process succeeds
    Private IsSyncCancelled As Boolean = False 'set to true only if worker process is cancelled
    Private IncludeLineItems As Boolean = False 'set to false as default
    Private IncludeCustomItems As Boolean = False 'set to false as default
    Private conFailMsg As String = Nothing 'set to blank if there are no connection issues
    'Worker Process
    Private StartDate As DateTime = "12/01/2010"
    Private EndDate As DateTime = "12/10/2020"
    Private FieldType As String = "All Transactions"
    'add regex patterns below
    Private rgxPattern As String = "[\n\r\t\v]"
    'add Quickbooks class variables
    Private msgSetRq As IMsgSetRequest = Nothing 'Setup Quickbooks Package Message Set Request
    ''' <summary>
    ''' One session manager serves every run. InitializeBW opens its connection and session, and
    ''' DisposeBW ends and closes them.
    ''' </summary>
    Private SessMgr As QBSessionManager = New Interop.QBFC10.QBSessionManagerClass() 'Setup a Quickbooks Session Manager
    Public thread_conn As New SqlCeConnection("DataSource = |DataDirectory|\TranxTracker_DATA.sdf; password = YOUR_DB_PASSWORD")
    Private domains As New System.Data.DataSet 'declare the domain DataSet to temporarily store data harvested from QuickBooks
    Private dr As System.Data.DataRow 'Temporary data row for QuickBooks response parsing
    'set up + setup report series associations here
    Private s1enabled As Boolean = False
    Private s1name As String = Nothing
    Private s1type As String = Nothing
    Private s1year As String = Nothing
    Private s1account As String = Nothing
    Private s1class As String = Nothing
    Private s1entity As String = Nothing
    Private s1item As String = Nothing
    Private s2enabled As Boolean = False
    Private s2name As String = Nothing
    Private s2type As String = Nothing
    Private s2year As String = Nothing
    Private s2account As String = Nothing
    Private s2class As String = Nothing
    Private s2entity As String = Nothing
    Private s2item As String = Nothing
    Private s3enabled As Boolean = False
    Private s3name As String = Nothing
    Private s3type As String = Nothing
    Private s3year As String = Nothing
    Private s3account As String = Nothing
    Private s3class As String = Nothing
    Private s3entity As String = Nothing
    Private s3item As String = Nothing
    Private s4enabled As Boolean = False
    Private s4name As String = Nothing
    Private s4type As String = Nothing
    Private s4year As String = Nothing
    Private s4account As String = Nothing
    Private s4class As String = Nothing
    Private s4entity As String = Nothing
    Private s4item As String = Nothing
    Private s5enabled As Boolean = False
    Private s5name As String = Nothing
    Private s5type As String = Nothing
    Private s5year As String = Nothing
    Private s5account As String = Nothing
    Private s5class As String = Nothing
    Private s5entity As String = Nothing
    Private s5item As String = Nothing
#End Region
#Region "Series Data Prep"
    ''' <summary>
    ''' Runs on the calling thread before the worker starts. It wipes MySeriesData, rebuilds the
    ''' temp table and loads the s1..s5 settings for the named report.
    ''' </summary>
    Public Sub PrepSeriesData(ByVal thisRep As String)
        ' Adding a second "temp" table throws DuplicateNameException. The finalize and dispose
        ' paths clear Tables, so each run starts without one.
        domains.Tables.Add("temp")
        ' The column order must match the INSERT column list in FinalizePartialDetail and
        ' FinalizeFullDetail, because values are written in column order. TxnID lands in
        ' QuickBooksID.
        domains.Tables("temp").Columns.Add("SeriesNumber")
        domains.Tables("temp").Columns.Add("SeriesName")
        domains.Tables("temp").Columns.Add("TxnType")
        domains.Tables("temp").Columns.Add("TxnID")
        domains.Tables("temp").Columns.Add("TxnDate")
        domains.Tables("temp").Columns.Add("TxnMonth")
        domains.Tables("temp").Columns.Add("TxnRef")
        domains.Tables("temp").Columns.Add("TxnEntity")
        domains.Tables("temp").Columns.Add("TxnAccount")
        domains.Tables("temp").Columns.Add("TxnAmount")
        'clear all previous series data from the sqlCe series table
        Dim cmd As New SqlCeCommand
        ' Uses Start._conn, not thread_conn, so Start's connection must already be open.
        cmd.Connection = Start._conn
        ' Old series data is removed before the report definition is read. A build that fails or
        ' is cancelled later leaves MySeriesData empty.
        cmd.CommandText = "DELETE From MySeriesData"
        cmd.ExecuteNonQuery()

        'query sqlce saved reports for your current report and set your key parameters
        'most importantly, establish report detail state here by setting appState
        cmd.CommandText = "SELECT * From MyReports Where ReportTitle = @ReportTitle"
        ' A Nothing title becomes an empty string, so it only matches a report saved with an empty
        ' title.
        cmd.Parameters.AddWithValue("@ReportTitle", If(thisRep, ""))
        Dim dr As SqlCeDataReader = cmd.ExecuteReader
        ' If several rows match, the last one wins. If none match, the series variables keep
        ' whatever an earlier call set, since they are module level and never reset.
        Try
            While dr.Read = True
                'if record isn't null then set vars, else the value that leaves a series off or unfiltered

                If dr.Item(2) IsNot DBNull.Value Then s1name = dr.Item(2).ToString Else s1name = ""
                If dr.Item(3) IsNot DBNull.Value Then s1type = dr.Item(3).ToString Else s1type = ""
                If dr.Item(4) IsNot DBNull.Value Then s1year = dr.Item(4).ToString Else s1year = ""
                ' The text is converted to Boolean, so this column must hold a value such as True or
                ' False, or be NULL.
                If dr.Item(5) IsNot DBNull.Value Then s1enabled = dr.Item(5).ToString Else s1enabled = False
                If dr.Item(6) IsNot DBNull.Value Then s1account = dr.Item(6).ToString Else s1account = "All Accounts"
                If dr.Item(7) IsNot DBNull.Value Then s1class = dr.Item(7).ToString Else s1class = "All Classes"
                If dr.Item(8) IsNot DBNull.Value Then s1entity = dr.Item(8).ToString Else s1entity = "All Entities"
                If dr.Item(9) IsNot DBNull.Value Then s1item = dr.Item(9).ToString Else s1item = "All Items"

                If dr.Item(10) IsNot DBNull.Value Then s2name = dr.Item(10).ToString Else s2name = ""
                If dr.Item(11) IsNot DBNull.Value Then s2type = dr.Item(11).ToString Else s2type = ""
                If dr.Item(12) IsNot DBNull.Value Then s2year = dr.Item(12).ToString Else s2year = ""
                If dr.Item(13) IsNot DBNull.Value Then s2enabled = dr.Item(13).ToString Else s2enabled = False
                If dr.Item(14) IsNot DBNull.Value Then s2account = dr.Item(14).ToString Else s2account = "All Accounts"
                If dr.Item(15) IsNot DBNull.Value Then s2class = dr.Item(15).ToString Else s2class = "All Classes"
                If dr.Item(16) IsNot DBNull.Value Then s2entity = dr.Item(16).ToString Else s2entity = "All Entities"
                If dr.Item(17) IsNot DBNull.Value Then s2item = dr.Item(17).ToString Else s2item = "All Items"

                If dr.Item(18) IsNot DBNull.Value Then s3name = dr.Item(18).ToString Else s3name = ""
                If dr.Item(19) IsNot DBNull.Value Then s3type = dr.Item(19).ToString Else s3type = ""
                If dr.Item(20) IsNot DBNull.Value Then s3year = dr.Item(20).ToString Else s3year = ""
                If dr.Item(21) IsNot DBNull.Value Then s3enabled = dr.Item(21).ToString Else s3enabled = False
                If dr.Item(22) IsNot DBNull.Value Then s3account = dr.Item(22).ToString Else s3account = "All Accounts"
                If dr.Item(23) IsNot DBNull.Value Then s3class = dr.Item(23).ToString Else s3class = "All Classes"
                If dr.Item(24) IsNot DBNull.Value Then s3entity = dr.Item(24).ToString Else s3entity = "All Entities"
                If dr.Item(25) IsNot DBNull.Value Then s3item = dr.Item(25).ToString Else s3item = "All Items"

                If dr.Item(26) IsNot DBNull.Value Then s4name = dr.Item(26).ToString Else s4name = ""
                If dr.Item(27) IsNot DBNull.Value Then s4type = dr.Item(27).ToString Else s4type = ""
                If dr.Item(28) IsNot DBNull.Value Then s4year = dr.Item(28).ToString Else s4year = ""
                If dr.Item(29) IsNot DBNull.Value Then s4enabled = dr.Item(29).ToString Else s4enabled = False
                If dr.Item(30) IsNot DBNull.Value Then s4account = dr.Item(30).ToString Else s4account = "All Accounts"
                If dr.Item(31) IsNot DBNull.Value Then s4class = dr.Item(31).ToString Else s4class = "All Classes"
                If dr.Item(32) IsNot DBNull.Value Then s4entity = dr.Item(32).ToString Else s4entity = "All Entities"
                If dr.Item(33) IsNot DBNull.Value Then s4item = dr.Item(33).ToString Else s4item = "All Items"

                If dr.Item(34) IsNot DBNull.Value Then s5name = dr.Item(34).ToString Else s5name = ""
                If dr.Item(35) IsNot DBNull.Value Then s5type = dr.Item(35).ToString Else s5type = ""
                If dr.Item(36) IsNot DBNull.Value Then s5year = dr.Item(36).ToString Else s5year = ""
                If dr.Item(37) IsNot DBNull.Value Then s5enabled = dr.Item(37).ToString Else s5enabled = False
                If dr.Item(38) IsNot DBNull.Value Then s5account = dr.Item(38).ToString Else s5account = "All Accounts"
                If dr.Item(39) IsNot DBNull.Value Then s5class = dr.Item(39).ToString Else s5class = "All Classes"
                If dr.Item(40) IsNot DBNull.Value Then s5entity = dr.Item(40).ToString Else s5entity = "All Entities"
                If dr.Item(41) IsNot DBNull.Value Then s5item = dr.Item(41).ToString Else s5item = "All Items"

            End While
        Finally
            'dispose of series processing connections, also when a value cannot be read
            cmd.Dispose()
            dr.Dispose()
        End Try

    End Sub
#End Region
#Region "AppCode"

    Private Delegate Sub ChangeProgressBarHandler(ByVal percentage As Integer, ByVal curStat As String)
    ''' <summary>
    ''' Must be called on Start's UI thread because it updates Start's controls directly. It resets
    ''' every state flag so results from a previous run are not reused.
    ''' </summary>
    Public Sub InitializeBW()
        'build an initialization status protector so nothing fires while initialization is underway 
        isInitializing = True
        isQBConFailure = False
        isSQLConFailure = False
        IsSyncFailure = False
        IsSyncCancelled = False
        IsSyncSuccess = False
        IncludeLineItems = False
        IncludeCustomItems = False

        'initialize worker process
        Dim AppName As String 'app name key 
        Dim rel As String 'release version key 
        Dim MajVer As Short 'major version key (SDK Version)

        'load settings values into worker
        AppName = My.Settings.QBAppName
        rel = My.Settings.QBRelease
        MajVer = My.Settings.QBImplementation

        'Create Quickbooks Request
        Try
        msgSetRq = SessMgr.CreateMsgSetRequest(rel, MajVer, 0)
        SessMgr.OpenConnection("", AppName)
        ' The empty file path opens the company file currently open in QuickBooks.
        SessMgr.BeginSession("", ENOpenMode.omDontCare)
        Catch ex As Exception
            conFailMsg = ex.Message
            isQBConFailure = True
            ' Saved to settings, so the failed state persists beyond this run.
            My.Settings.QBConOK = False
            My.Settings.Save()
            'Since a failure occurred - dispose of anything that may have been started relative to this connection process
            Try
                domains.Tables.Clear()
                Start.LBL_Stop.Enabled = False
                Start.LBL_Start.Enabled = True
                Start.LBL_Status.Text = "Status: Ready"
                Start.PBAR_1.Visible = False
                Start.isReportBuildUnderway = False
                msgSetRq.ClearRequests()
                ' Without a session EndSession throws, and the connection must still be closed.
                Try
                    SessMgr.EndSession()
                Catch
                End Try
                SessMgr.CloseConnection()
                worker.Dispose()
            Catch 'there is no thread to terminate so do nothing but quit the Sub
            End Try
        End Try

        'if quickbooks connection is successful then test the sqlce connection
        If Not isQBConFailure Then
            Try
                ' Opening an already open connection throws. DisposeBW must have closed
                ' thread_conn after the previous run.
                thread_conn.Open()
            Catch ex As Exception
                conFailMsg = ex.Message
                isSQLConFailure = True
                SessMgr.EndSession()
                SessMgr.CloseConnection()
            End Try
        End If


        'if there is a connection issue report what it is and quit
        If isQBConFailure Then
            isInitializing = False
            MessageBox.Show("TranxTracker failed to establish a connection with Quickbooks (details to follow). " & _
            "Please confirm that a Company File is open in QuickBooks, check your TranxTracker connection settings and try again. " & _
            "Should this problem persist, see the Troubleshooting section of the User's Guide for more information." & vbCrLf & vbCrLf & _
            "Details: " & conFailMsg, "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        If isSQLConFailure Then
            isInitializing = False
            MessageBox.Show("TranxTracker failed to establish a connection with its backend data file and is unable to proceed with your export. " & _
            "If this issue persists after restarting TranxTracker, please reinstall TranxTracker to restore its data file." & vbCrLf & vbCrLf & _
            "Details: " & conFailMsg, "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Start.ReportBuildCancelled()
        End If

        'if there are no connection issues proceed
        If Not isQBConFailure And Not isSQLConFailure Then
            'call prep series data method; if it fails, release what was opened above and stop
            Try
                PrepSeriesData(Start.DDL_Report.SelectedItem.ToString)
            Catch ex As Exception
                domains.Tables.Clear()
                thread_conn.Close()
                msgSetRq.ClearRequests()
                SessMgr.EndSession()
                SessMgr.CloseConnection()
                MessageBox.Show("TranxTracker encountered the following error while building your report:" & vbCrLf & vbCrLf & ex.Message, "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Start.ReportBuildCancelled()
                Exit Sub
            End Try
            'set eval vs full mode here before report generation
            If Start.isAppEval = False Then
                appDetailState = "Full"
            End If
            If Start.isAppEval = True Then
                appDetailState = "Partial"
            End If

            'initialize the background worker object
            worker = New System.ComponentModel.BackgroundWorker
            worker.WorkerReportsProgress = True
            worker.WorkerSupportsCancellation = True
            AddHandler worker.DoWork, AddressOf OnWorkTree
            AddHandler worker.ProgressChanged, AddressOf OnProgressChanged
            AddHandler worker.RunWorkerCompleted, AddressOf OnWorkComplete
            isInitializing = False
            ' isInitializing is cleared just before the worker starts, so AbortBW can reach
            ' worker.CancelAsync from here on.
            worker.RunWorkerAsync()

        End If
    End Sub

    ''' <summary>
    ''' Releases the run's data, SQL connection, worker and QuickBooks session. Errors are
    ''' swallowed, and a throw at one step skips the steps after it.
    ''' </summary>
    Private Sub DisposeBW()
        Try
            domains.Tables.Clear()
            domains.Dispose()
            thread_conn.Close()
            worker.Dispose()
            msgSetRq.ClearRequests()
            SessMgr.EndSession()
            SessMgr.CloseConnection()
        Catch
        End Try
    End Sub

    'Closes the QuickBooks Connection and also tells SQL to release its resources 
    Public Sub AbortBW() 'call from abort image object mouse click event
        ' A cancel during initialization is dropped rather than queued, so the user must click
        ' again once the worker is running.
        If isInitializing = True Then 'if the background worker is initializing when cancellation is invoked do nothing 
            Exit Sub 'and wait for initialization to finish
        Else 'otherwise
            worker.CancelAsync()
        End If
    End Sub

    ''' <summary>
    ''' Raised after OnWorkTree returns. DoWork never sets e.Cancel, so cancellation is read from
    ''' IsSyncCancelled rather than e.Cancelled.
    ''' </summary>
    Private Sub OnWorkComplete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If e.Error IsNot Nothing Then
            DisposeBW()
            MessageBox.Show("TranxTracker encountered the following error while building your report: " & vbCrLf & vbCrLf & _
                             e.Error.Message & _
                             vbCrLf & vbCrLf & "Please retry running the selected report; should this problem persist, " & _
                             "please email the above error details to support@vendor.example and we'll be glad to assist you.", _
                             "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            DisposeBW()

            If IsSyncCancelled = False Then
                Start.ReportBuildComplete()

            End If
            If IsSyncCancelled = True Then
                Start.ReportBuildCancelled()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Invoke blocks the caller until ChangeProgressBar has run on Start's thread.
    ''' </summary>
    Private Sub OnProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        'use an invoke method so the progress bar can check whether or not its running on a ui thread using a delegate call
        Start.Invoke(New ChangeProgressBarHandler(AddressOf ChangeProgressBar), New Object() {e.ProgressPercentage, e.UserState})

        'for large syncs you can do memory cleanup here from time to time or per sync to prevent the program from running out of memory
    End Sub

    'delegate execution method
    Private Sub ChangeProgressBar(ByVal percentage As Integer, ByVal curStat As String)
        ' The value must lie within PBAR_1's Minimum..Maximum. BuildSeries reports 0 to 100.
        Start.PBAR_1.Value = percentage
        Start.LBL_Status.Text = curStat
    End Sub
#End Region
#Region "OnWorkTree"
    ''' <summary>
    ''' Series run in order s1..s5 and all append to the same temp table. It is finalized once,
    ''' after the last enabled series.
    ''' </summary>
    Private Sub OnWorkTree(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        'this branched nested sub builds each series on its own branch and passes worker, e into BuildSeries
        'if series is enabled bg build 
        If s1enabled = True Then
            BuildSeries(worker, e, "s1")
        End If
        If s2enabled = True Then
            BuildSeries(worker, e, "s2")
        End If
        If s3enabled = True Then
            BuildSeries(worker, e, "s3")
        End If
        If s4enabled = True Then
            BuildSeries(worker, e, "s4")
        End If
        If s5enabled = True Then
            BuildSeries(worker, e, "s5")
        End If


        'call the FinalizeDetail sub to either complete the new report build or partial report build based on appstate
        If appDetailState = "Partial" Then
            FinalizePartialDetail()

        End If
        If appDetailState = "Full" Then
            FinalizeFullDetail()
        End If

    End Sub

#End Region
#Region "FinalizeDetail"
    ''' <summary>
    ''' Same as FinalizeFullDetail, except that only even-numbered rows are inserted.
    ''' </summary>
    Private Sub FinalizePartialDetail()
        'Finalize Partial (For Evaluation License)
        If IsSyncCancelled = False Then 'only perform updates if the worker job didn't end
            Dim cmd As New SqlCeCommand
            cmd.Connection = thread_conn
            Try
                ' Index of the last column, because the loop below runs from 0 to fCount
                ' inclusive.
                Dim fCount As Integer = domains.Tables("temp").Columns.Count - 1 'record number of columns in output dataset
                Dim rCount As Integer = domains.Tables("temp").Rows.Count 'record total number of rows in dataset
                If rCount > 0 Then
                    Start.isReportBlank = False
                    Dim re As Regex = New Regex(rgxPattern, RegexOptions.IgnoreCase) 'create a regular expression object for processing qb strings
                    'QuickBooks strings come with a lot of junk attached that will not write to SQL unless removed.
                    'the next two below sanitizes the datatable data according to the pattern and also removes problematic quote enclosure characters
                    'prior to output
                    For Each row As System.Data.DataRow In domains.Tables("temp").Rows
                        For i As Integer = 0 To fCount
                            If Not row(i) Is DBNull.Value Then
                                'replace any unwanted characters in each string in the datarows fields 
                                row(i) = re.Replace(row(i), ";") 'replace chr(13), chr(9), chr(10), chr(11) with a standard ";"
                                ' Values are later placed inside single-quoted SQL literals, so
                                ' quotes are doubled first: it's becomes it''s. This loop must
                                ' finish before the INSERT loop below builds its text.
                                row(i) = Replace(row(i).ToString, "'", "''")
                            End If
                        Next
                    Next

                    Dim cnt As Integer = domains.Tables("temp").Rows.Count 'get the total number of records in the export
                    Dim vCnt As Integer = 1 'set a viewing counter to one
                    Dim vCnt2 As Integer = 0 'set the total records trimmed (as the value changes)
                    Dim strCMD As String 'create a string for holding the record data
                    For Each row As System.Data.DataRow In domains.Tables("temp").Rows
                        strCMD = "" 'clear the command string variable
                        Dim SB As New System.Text.StringBuilder 'get a new stringbuilder object for the current row
                        'iterate over the columns
                        For Each column As System.Data.DataColumn In domains.Tables("temp").Columns
                            SB.Append("'" & row(column.ColumnName).ToString & "',")
                        Next
                        strCMD = SB.ToString.TrimEnd(New Char() {","c}) 'set the value of the record in strcmd without the trailing comma
                        ' vCnt starts at 1, so rows 1, 3, 5 … are counted as trimmed and rows 2,
                        ' 4, 6 … are inserted. A one-row result inserts nothing.
                        If vCnt Mod 2 <> 0 Then 'skip every first line, pass every other
                            vCnt2 = vCnt2 + 1
                        Else 'pass everything else
                        cmd.CommandText = "INSERT INTO MySeriesData " & _
                            "(SeriesNumber, SeriesName, TxnType, QuickBooksID, TxnDate, TxnMonth, TxnRef, TxnEntity, TxnAccount, TxnAmount) " & _
                            "VALUES (" & strCMD & ")"
                            cmd.ExecuteNonQuery()
                        End If
                        vCnt = vCnt + 1 'increment the view loop variable by one
                    Next
                    'show an alert to the user about the trimmed records
                    MessageBox.Show("Evaluation Mode: Your report is displaying detail from " & (cnt - vCnt2).ToString & " of " & cnt.ToString & " available records." & vbCrLf & vbCrLf & _
                                    "To unlock full detail, please enter a License Key when TranxTracker is started.", "Evaluation Advisory", _
                                 MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Your report has returned no matching detail in QuickBooks." & vbCrLf & vbCrLf & _
                                "To modify your query, select your report (if needed) then click the Edit button.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show("TranxTracker encountered the following error while building your report:" & vbCrLf & vbCrLf & _
                            ex.Message & vbCrLf & vbCrLf & _
                            "Should this problem persist, please send the above error message to support@vendor.example; we'll be glad to assist you.", _
                            "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' Runs whether or not the inserts succeed, so the temp rows are gone after every
                ' finalize.
                cmd.Dispose() 'free up cpu and memory resources
                domains.Tables.Clear() 'clear out the dataset
                domains.Dispose() 'dispose the dataset
                ' This is the module-level DataRow used by BuildSeries. The reader named dr in
                ' PrepSeriesData is a separate local.
                dr = Nothing 'free up the datarow
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes every temp row to MySeriesData after the same sanitizing as the partial path. A
    ''' cancelled run writes nothing.
    ''' </summary>
    Private Sub FinalizeFullDetail()
        'Finalize Full (for Registered Users)
        If IsSyncCancelled = False Then 'only perform updates if the worker job didn't end
            Dim cmd As New SqlCeCommand
            cmd.Connection = thread_conn
            Try
                Dim fCount As Integer = domains.Tables("temp").Columns.Count - 1 'record number of columns in output dataset
                Dim rCount As Integer = domains.Tables("temp").Rows.Count 'record total number of rows in dataset
                If rCount > 0 Then
                    Start.isReportBlank = False
                    Dim re As Regex = New Regex(rgxPattern, RegexOptions.IgnoreCase) 'create a regular expression object for processing qb strings
                    'QuickBooks strings come with a lot of junk attached that will not write to SQL unless removed.
                    'the next two below sanitizes the datatable data according to the pattern and also removes problematic quote enclosure characters
                    'prior to output
                    For Each row As System.Data.DataRow In domains.Tables("temp").Rows
                        For i As Integer = 0 To fCount
                            If Not row(i) Is DBNull.Value Then
                                'replace any unwanted characters in each string in the datarows fields 
                                row(i) = re.Replace(row(i), ";") 'replace chr(13), chr(9), chr(10), chr(11) with a standard ";"
                                row(i) = Replace(row(i).ToString, "'", "''")
                            End If
                        Next
                    Next

                    Dim strCMD As String 'create a string for holding the record data
                    For Each row As System.Data.DataRow In domains.Tables("temp").Rows
                        strCMD = "" 'clear the command string variable
                        Dim SB As New System.Text.StringBuilder 'get a new stringbuilder object for the current row
                        'iterate over the columns
                        For Each column As System.Data.DataColumn In domains.Tables("temp").Columns
                            SB.Append("'" & row(column.ColumnName).ToString & "',")
                        Next
                        strCMD = SB.ToString.TrimEnd(New Char() {","c}) 'set the value of the record in strcmd without the trailing comma
                        cmd.CommandText = "INSERT INTO MySeriesData " & _
                        "(SeriesNumber, SeriesName, TxnType, QuickBooksID, TxnDate, TxnMonth, TxnRef, TxnEntity, TxnAccount, TxnAmount) " & _
                        "VALUES (" & strCMD & ")"
                        cmd.ExecuteNonQuery()
                    Next
                Else
                    MessageBox.Show("Your report has returned no matching detail in QuickBooks." & vbCrLf & vbCrLf & _
                                "To modify your query, select your report (if needed) then click the Edit button.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show("TranxTracker encountered the following error while building your report:" & vbCrLf & vbCrLf & _
                        ex.Message & vbCrLf & vbCrLf & _
                        "Should this problem persist, please send the above error message to support@vendor.example; we'll be glad to assist you.", _
                        "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                cmd.Dispose() 'free up cpu and memory resources
                domains.Tables.Clear() 'clear out the dataset
                domains.Dispose() 'dispose the dataset
                dr = Nothing 'free up the datarow
            End Try
        End If
    End Sub
#End Region
#Region "BuildSeries"
    ''' <summary>
    ''' Runs on the worker thread. It queries one series by year, type and optional account, class,
    ''' entity and item filters, and appends one temp row per returned transaction that has a date.
    ''' </summary>
    Private Sub BuildSeries(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs, ByVal sNum As String)
        'From here we start calling the QBFC object model
        worker.ReportProgress(0, "Status: Awaiting response from QuickBooks ... ")

        'declare objects for object model that will be edited per request item
        'Declare spanning use variables that should be re/set once per entry 
        Dim thisTxnSet As ITransactionQuery = Nothing
        Dim msgsRS As IMsgSetResponse = Nothing
        Dim msgRSResp As IResponseList = Nothing
        Dim msgRS As IResponse = Nothing
        Dim msgType As IResponseType = Nothing
        Dim TxnSetRet As ITransactionRetList = Nothing
        Dim TxnRet As ITransactionRet = Nothing
        Dim numItems As Integer = 0
        'Declare and initialize local variables
        Dim txnRI As Integer = 0 'records increment 

        'declare temporary local output containers  
        Dim serName As String 'series name (temporary value)
        Dim serNumb As String 'series number (temporary value)
        'declare temp container variables per item (temp variables for writing to dataset)
        Dim oTxnID, oTxnDate, oMonth, oMemo, oEntityRef, oAcctRef, oTxnType As String
        Dim oAmtTemp As Double
        'build the report detail here by running a query thru the Quickbooks SDK
        msgSetRq.Attributes.OnError = ENRqOnError.roeContinue 'set on error code for when an instance of QB fails
        thisTxnSet = msgSetRq.AppendTransactionQueryRq()

        'define query paramaters here
        Dim statMsg As String = Nothing 'status message for the current series
        Dim rName As String = Nothing 'name of the report to compile
        Dim rType As String = Nothing 'type of the report to compile
        Dim rStartDt As String = Nothing 'beginning date of the report
        Dim rEndDt As String = Nothing 'end date of the report
        Dim rAcct As String = Nothing 'account filter for the report
        Dim rClass As String = Nothing 'class filter for the report
        Dim rEntity As String = Nothing 'entity filter for the report
        Dim rItem As String = Nothing 'item filter for the report

        'select the proper series that corresponds with the calling subs series number, declare params for that report and associate variables both globally and locally
        If sNum = "s1" Then

            rName = s1name
            rType = s1type
            ' The year becomes a full calendar range: "2015" gives 01/01/2015 to 12/31/2015.
            ' DateTime.Parse reads these strings with the current culture, which must accept
            ' month/day/year order.
            rStartDt = "01/01/" & s1year
            rEndDt = "12/31/" & s1year
            rAcct = s1account
            rClass = s1class
            rEntity = s1entity
            rItem = s1item

            'define message variable per item here
            statMsg = "Status: Building " & s1name
        ElseIf sNum = "s2" Then

            rName = s2name
            rType = s2type
            rStartDt = "01/01/" & s2year
            rEndDt = "12/31/" & s2year
            rAcct = s2account
            rClass = s2class
            rEntity = s2entity
            rItem = s2item

            'define message variable per item here
            statMsg = "Status: Building " & s2name
        ElseIf sNum = "s3" Then

            rName = s3name
            rType = s3type
            rStartDt = "01/01/" & s3year
            rEndDt = "12/31/" & s3year
            rAcct = s3account
            rClass = s3class
            rEntity = s3entity
            rItem = s3item

            'define message variable per item here
            statMsg = "Status: Building " & s3name
        ElseIf sNum = "s4" Then

            rName = s4name
            rType = s4type
            rStartDt = "01/01/" & s4year
            rEndDt = "12/31/" & s4year
            rAcct = s4account
            rClass = s4class
            rEntity = s4entity
            rItem = s4item

            'define message variable per item here
            statMsg = "Status: Building " & s4name
        ElseIf sNum = "s5" Then

            rName = s5name
            rType = s5type
            rStartDt = "01/01/" & s5year
            rEndDt = "12/31/" & s5year
            rAcct = s5account
            rClass = s5class
            rEntity = s5entity
            rItem = s5item

            'define message variable here
            statMsg = "Status: Building " & s5name
        End If

        'set filter variables
        Dim filterTxnType As ENTxnTypeFilter
        filterTxnType = ENTxnTypeFilter.ttfAll
        ' Text that matches none of these cases, such as "All Transactions", keeps ttfAll.
        Select Case rType
            Case "Accounts Receivable Refund" : filterTxnType = ENTxnTypeFilter.ttfARRefundCreditCard
            Case "Bill" : filterTxnType = ENTxnTypeFilter.ttfBill
            Case "Bill Payment by Check" : filterTxnType = ENTxnTypeFilter.ttfBillPaymentCheck
            Case "Bill Payment by Card" : filterTxnType = ENTxnTypeFilter.ttfBillPaymentCreditCard
            Case "Build Assembly" : filterTxnType = ENTxnTypeFilter.ttfBuildAssembly
            Case "Charge" : filterTxnType = ENTxnTypeFilter.ttfCharge
            Case "Check" : filterTxnType = ENTxnTypeFilter.ttfCheck
            Case "Credit Card Charge" : filterTxnType = ENTxnTypeFilter.ttfCreditCardCharge
            Case "Credit Card Credit" : filterTxnType = ENTxnTypeFilter.ttfCreditCardCredit
            Case "Credit Memo" : filterTxnType = ENTxnTypeFilter.ttfCreditMemo
            Case "Deposit" : filterTxnType = ENTxnTypeFilter.ttfDeposit
            Case "Estimate" : filterTxnType = ENTxnTypeFilter.ttfEstimate
            Case "Inventory Adjustment" : filterTxnType = ENTxnTypeFilter.ttfInventoryAdjustment
            Case "Invoice" : filterTxnType = ENTxnTypeFilter.ttfInvoice
            Case "Item Receipt" : filterTxnType = ENTxnTypeFilter.ttfItemReceipt
            Case "Journal Entry" : filterTxnType = ENTxnTypeFilter.ttfJournalEntry
            Case "Liability Adjustment" : filterTxnType = ENTxnTypeFilter.ttfLiabilityAdjustment
            Case "Paycheck" : filterTxnType = ENTxnTypeFilter.ttfPaycheck
            Case "Payroll Liability Check" : filterTxnType = ENTxnTypeFilter.ttfPayrollLiabilityCheck
            Case "Purchase Order" : filterTxnType = ENTxnTypeFilter.ttfPurchaseOrder
            Case "Receive Payment" : filterTxnType = ENTxnTypeFilter.ttfReceivePayment
            Case "Sales Order" : filterTxnType = ENTxnTypeFilter.ttfSalesOrder
            Case "Sales Receipt" : filterTxnType = ENTxnTypeFilter.ttfSalesReceipt
            Case "Sales Tax Payment" : filterTxnType = ENTxnTypeFilter.ttfSalesTaxPaymentCheck
            Case "Transfer" : filterTxnType = ENTxnTypeFilter.ttfTransfer
            Case "Vendor Credit" : filterTxnType = ENTxnTypeFilter.ttfVendorCredit
            Case "YTD Adjustment" : filterTxnType = ENTxnTypeFilter.ttfYTDAdjustment
        End Select

        'build the query
        thisTxnSet.ORTransactionQuery.TransactionFilter.TransactionDetailLevelFilter.SetValue(ENTransactionDetailLevelFilter.tdlfSummaryOnly)
        thisTxnSet.ORTransactionQuery.TransactionFilter.TransactionDateRangeFilter.ORTransactionDateRangeFilter.TxnDateRange.FromTxnDate.SetValue(DateTime.Parse(rStartDt))
        thisTxnSet.ORTransactionQuery.TransactionFilter.TransactionDateRangeFilter.ORTransactionDateRangeFilter.TxnDateRange.ToTxnDate.SetValue(DateTime.Parse(rEndDt))
        thisTxnSet.ORTransactionQuery.TransactionFilter.TransactionTypeFilter.TxnTypeFilterList.Add(filterTxnType)
        'Account Filters for Initial Series - This Rock Node
        If rAcct <> "All Accounts" Then
            thisTxnSet.ORTransactionQuery.TransactionFilter.TransactionAccountFilter.ORTransactionAccountFilter. _
            FullNameWithChildren.SetValue(rAcct)
        End If
        'Class Filters for Initial Series - This Rock Node
        If rClass <> "All Classes" Then
            thisTxnSet.ORTransactionQuery.TransactionFilter.TransactionClassFilter.ORTransactionClassFilter. _
            FullNameWithChildren.SetValue(rClass)
        End If
        'Entity Filters for Initial Series - This Rock Node
        If rEntity <> "All Entities" Then
            thisTxnSet.ORTransactionQuery.TransactionFilter.TransactionEntityFilter.ORTransactionEntityFilter. _
            FullNameWithChildren.SetValue(rEntity)
        End If
        'Item Filters for Initial Series - This Rock Node
        If rItem <> "All Items" Then
            thisTxnSet.ORTransactionQuery.TransactionFilter.TransactionItemFilter.ORTransactionItemFilter. _
            FullNameWithChildren.SetValue(rItem)
        End If
        'Add Retelements Here (otherwise no data is returned)
        thisTxnSet.IncludeRetElementList.Add("TxnID")
        thisTxnSet.IncludeRetElementList.Add("EntityRef")
        thisTxnSet.IncludeRetElementList.Add("AccountRef")
        thisTxnSet.IncludeRetElementList.Add("TxnDate")
        thisTxnSet.IncludeRetElementList.Add("Memo")
        thisTxnSet.IncludeRetElementList.Add("Amount")

        'set the temporary variables for series name and number (to write to the sql temp if the series is selected for use via procedural action)
        serNumb = sNum
        serName = rName


        'clear the temporary value holders
        oTxnType = rType
        oTxnID = Nothing
        oTxnDate = Nothing
        oMonth = Nothing
        oMemo = Nothing
        oEntityRef = Nothing
        oAcctRef = Nothing
        ' Assigning Nothing to a Double stores 0, so a missing amount is written as 0.
        oAmtTemp = Nothing

        'Submit the account query request and get a response
        msgsRS = SessMgr.DoRequests(msgSetRq)
        msgRSResp = msgsRS.ResponseList
        ' Each call appends exactly one request, so the first response is this series' result.
        msgRS = msgRSResp.GetAt(0)

        'if msgRS.StatusCode = 0 and the response is a transaction query response then execute return items process below
        If msgRS.StatusCode = 0 Then
            msgType = msgRS.Type
            If msgType.GetValue = ENResponseType.rtTxnQueryRs Then

                ' Get the TransactionRetList from the response - below will be called per rock type
                TxnSetRet = msgRS.Detail

                'Count the total items for the loop (per each data rock)
                numItems = TxnSetRet.Count - 1

                'when the returned item count > 0
                If numItems + 1 > 0 Then

                    'loop thru the returned loop object and collect the prop data per item index (list variable per item collected)
                    Dim numAsPercent As Double = 0.0
                    Dim displaycounter As String = ""
                    For txnRI = 0 To numItems
                        If worker.CancellationPending = False Then
                            ' With 5 items, numItems is 4 and index 2 gives 50. A single item
                            ' gives 0/0, which is why progress is reported only when numItems > 0.
                            numAsPercent = (txnRI / numItems) * 100.0
                            displaycounter = "(" & (txnRI + 1).ToString & " of " & (numItems + 1).ToString & ")"

                            'set the variables that hold values specific to the selected account
                            oTxnID = "[Unspecified]"
                            oTxnDate = "[Unspecified]"
                            oMonth = "[Unspecified]"
                            oMemo = "[Unspecified]"
                            oEntityRef = "[Unspecified]"
                            oAcctRef = "[Unspecified]"
                            oAmtTemp = Nothing 'clear the amount holder

                            'set the required variables if QBRet Object has values, else keep the defaults (repeat lines below for required data):
                            TxnRet = TxnSetRet.GetAt(txnRI)
                            If Not TxnRet.TxnID Is Nothing Then oTxnID = TxnRet.TxnID.GetValue()
                            If Not TxnRet.TxnDate Is Nothing Then oTxnDate = TxnRet.TxnDate.GetValue()
                            ' The month is stored as 1 to 12 with no leading zero.
                            If oTxnDate <> "[Unspecified]" Then oMonth = CDate(oTxnDate).Month.ToString
                            If Not TxnRet.EntityRef Is Nothing Then If Not TxnRet.EntityRef.FullName Is Nothing Then oEntityRef = TxnRet.EntityRef.FullName.GetValue()

                            If Not TxnRet.AccountRef Is Nothing Then If Not TxnRet.AccountRef.FullName Is Nothing Then oAcctRef = TxnRet.AccountRef.FullName.GetValue()

                            If Not TxnRet.Amount Is Nothing Then oAmtTemp = CDbl(TxnRet.Amount.GetAsString())
                            If Not TxnRet.Memo Is Nothing Then oMemo = TxnRet.Memo.GetValue()
                            ' Memos longer than 250 characters are cut to their first 250.
                            If oMemo.Count > 250 Then oMemo = oMemo.Remove(250)
                            'write the item to the temporary table
                            If oTxnDate <> "[Unspecified]" Then
                                ' Uses the module-level dr field.
                                dr = domains.Tables("temp").NewRow 'create a new row to add to your domains datatable
                                dr.Item("SeriesNumber") = serNumb 'fired once per rock type
                                dr.Item("SeriesName") = serName 'fired once per rock type
                                dr.Item("TxnType") = oTxnType 'required - set per rock defined per series (is s1type at runtime)
                                dr.Item("TxnID") = oTxnID 'required (set by calling code at runtime)
                                dr.Item("TxnDate") = oTxnDate 'required (set by calling code at runtime)
                                dr.Item("TxnMonth") = oMonth 'required (set by calling code at runtime)
                                dr.Item("TxnRef") = oMemo 'optional (when present, set by calling code)
                                dr.Item("TxnEntity") = oEntityRef 'optional (when present, set by calling code)
                                dr.Item("TxnAccount") = oAcctRef 'required (set by calling code at runtime)
                                dr.Item("TxnAmount") = oAmtTemp 'required (set by calling code at runtime)
                                domains.Tables("temp").Rows.Add(dr)
                            End If
                            'update background worker progress bar
                            If numItems > 0 Then worker.ReportProgress(CInt(numAsPercent), statMsg & " " & displaycounter)
                        Else
                            ' After a cancel, the remaining iterations only set this flag. Later
                            ' series still query, and both finalize routines skip writing.
                            IsSyncCancelled = True
                        End If
                    Next

                End If
            End If
        End If

        'unload and clear connections
        thisTxnSet = Nothing
        msgsRS = Nothing
        msgRSResp = Nothing
        msgRS = Nothing
        msgType = Nothing
        TxnSetRet = Nothing
        TxnRet = Nothing
        ' msgSetRq is shared across series. Without clearing, the next DoRequests would resend
        ' earlier queries and GetAt(0) would return the first series' response again.
        msgSetRq.ClearRequests()
    End Sub
#End Region
End Module
