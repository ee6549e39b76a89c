' Pulls four lists from QuickBooks through QBFC10 (active accounts, all classes, entities and
' items) and replaces the matching SQL Server CE tables with their IDs and names. InitializeBW
' opens the QuickBooks session and the database connection on the calling thread. If both open, it
' starts a BackgroundWorker whose DoWork handler runs the four Get methods in a fixed order. They
' share one request set, session and connection held in module fields. Each appends its one query,
' sends it, and clears the set before the next starts, and the completion handler closes
' everything and reports the outcome to ReportOptions.
Imports Interop
Imports System.Text.RegularExpressions
Imports System.Data.SqlServerCe


''' <summary>
''' Module-level fields hold the state of one sync run. InitializeBW resets the flags at the start
''' of every run, but the session manager and the database connection are created once with the
''' module and reused by every run.
''' </summary>
Module Mod_Filters

    ''' <summary>
    ''' The signature matches ChangeProgressBar, so OnProgressChanged can hand that method to
    ''' ReportOptions.Invoke with the percentage and status text as its two arguments.
    ''' </summary>
    Private Delegate Sub ChangeProgressBarHandler(ByVal percentage As Integer, ByVal curStat As String)
    ''' <summary>
    ''' A new instance is created by each InitializeBW that gets both connections open, and the
    ''' field is Nothing until the first one does. The Get methods report progress and poll for
    ''' cancellation through this field rather than through their sender argument.
    ''' </summary>
    Private worker As System.ComponentModel.BackgroundWorker

    ' Application Flags & Vars
    Private isInitializing As Boolean = False
    ''' <summary>
    ''' These are set when opening QuickBooks or the database throws. InitializeBW reads them to
    ''' pick the error dialog and to decide whether to start the worker.
    ''' </summary>
    Private isQBConFailure As Boolean = False
    Private isSQLConFailure As Boolean = False
    Private IsSyncFailure As Boolean = False
    Private IsSyncSuccess As Boolean = False
    ''' <summary>
    ''' IsSyncCancelled is set by any Get method that sees a pending cancellation and is only reset
    ''' by InitializeBW, so every later Get method in the same run also skips its database write.
    ''' OnWorkComplete reads it to choose between FilterSyncComplete and FilterSyncCancelled.
    ''' </summary>
    Private IsSyncCancelled As Boolean = False
    Private IncludeLineItems As Boolean = False
    Private IncludeCustomItems As Boolean = False
    Private conFailMsg As String = Nothing
    Private StartDate As DateTime = Nothing
    Private EndDate As DateTime = Nothing
    Private FieldType As String = "All Accounts"
    ''' <summary>
    ''' Each newline, carriage return, tab or vertical tab character matches on its own, so a CR LF
    ''' pair between two words becomes two semicolons when the Get methods clean names before
    ''' storing them.
    ''' </summary>
    Private rgxPattern As String = "[\n\r\t\v]"

    ' QB comms vars
    Private msgSetRq As QBFC10.IMsgSetRequest = Nothing
    ''' <summary>
    ''' Created once with the module and reused across runs. InitializeBW opens its connection and
    ''' session, and DisposeBW or one of the failure paths ends them again.
    ''' </summary>
    Private SessMgr As New QBFC10.QBSessionManager

    ' SQLCE comms vars
    Private thread_conn As New SqlCeConnection("DataSource = |DataDirectory|\TranxTracker_DATA.sdf; password = <DATABASE_PASSWORD>")

    ''' <summary>
    ''' Runs on the caller's thread. It resets the run flags, opens QuickBooks and then the
    ''' database, and starts the worker only when both opened. On either failure it shows a dialog
    ''' and calls ReportOptions.FilterSyncCancelled instead of starting anything.
    ''' </summary>
    Public Sub InitializeBW()
        ' While this is True, AbortBW returns without touching worker, which is only created near
        ' the end of this method.
        isInitializing = True
        isQBConFailure = False
        isSQLConFailure = False
        IsSyncFailure = False
        IsSyncCancelled = False
        IsSyncSuccess = False
        IncludeLineItems = False
        IncludeCustomItems = False

        ' Init and Start Quickbooks Connection
        Dim qba As String = My.Settings.QBAppName
        ' These values are read from My.Settings and passed unchanged to CreateMsgSetRequest and
        ' OpenConnection. The request set built from them is the one every Get method appends its
        ' query to.
        Dim qbr As String = My.Settings.QBRelease
        Dim qbimp As Short = My.Settings.QBImplementation

        Try
            ' An exception from any of these three calls goes to the Catch below, which keeps the
            ' message in conFailMsg for the dialog shown later.
            msgSetRq = SessMgr.CreateMsgSetRequest(qbr, qbimp, 0)
            ' An empty string is passed as the application ID, and the configured name is passed
            ' as the application name.
            SessMgr.OpenConnection("", qba)
            ' An empty company file path makes QuickBooks use the company file it has open, and
            ' omDontCare accepts whichever open mode that file is in.
            SessMgr.BeginSession("", QBFC10.ENOpenMode.omDontCare)
        Catch ex As Exception
            ' The message is kept so that the QuickBooks failure dialog further down can append it
            ' as details.
            conFailMsg = ex.Message
            isQBConFailure = True

            ' The failure may have come before a connection or session existed, so errors from
            ' these calls are ignored, each in its own Try so that the connection is closed even
            ' when there was no session to end.
            Try
                SessMgr.EndSession()
            Catch iex As Exception
            End Try
            Try
                SessMgr.CloseConnection()
            Catch iex As Exception
            End Try
        End Try

        ' Init and Start SQL Connection
        If isQBConFailure = False Then
            ' The database is only tried once QuickBooks opened, so at most one of the two failure
            ' flags is set and at most one dialog appears.
            Try
                thread_conn.Open()
            Catch ex As Exception
                conFailMsg = ex.Message
                isSQLConFailure = True
                ' The QuickBooks step succeeded to get here, so the session and connection exist
                ' and are ended directly, without the guarded Try blocks used above.
                SessMgr.EndSession()
                SessMgr.CloseConnection()
            End Try
        End If

        ' Clearing isInitializing lets a later AbortBW get past its early return.
        ' FilterSyncCancelled is the same call OnWorkComplete makes for a cancelled run.
        If isQBConFailure = True Then
            isInitializing = False
            MessageBox.Show("TranxTracker failed to establish a connection with Quickbooks (details to follow). Please check your connection settings under the Utilities menu and try again. Should this problem persist, see the Troubleshooting section of the User's Guide for more information." & vbCrLf & vbCrLf & "Details: " & conFailMsg, "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ReportOptions.FilterSyncCancelled()
        End If

        ' Only reachable after QuickBooks opened, because the database open is skipped on a
        ' QuickBooks failure.
        If isSQLConFailure = True Then
            isInitializing = False
            MessageBox.Show("TranxTracker failed to establish a connection with its backend data file and is unable to proceed with your export. If this issue persists after restarting TranxTracker, please reinstall TranxTracker to restore its data file." & vbCrLf & vbCrLf & "Details: " & conFailMsg, "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ReportOptions.FilterSyncCancelled()
        End If

        ' Reached only with both connections open. A new worker is made each run, so handlers from
        ' an earlier run are never attached to it a second time.
        If (isQBConFailure = False) And (isSQLConFailure = False) Then

            ' Create a new BW instance with easy access to main app thread
            worker = New System.ComponentModel.BackgroundWorker()

            ' Tell worker to auto report progress and set cncl
            worker.WorkerReportsProgress = True
            ' Cancellation support is needed for AbortBW's CancelAsync call. The Get methods poll
            ' CancellationPending once per record.
            worker.WorkerSupportsCancellation = True

            ' Add notifier functions to the event
            AddHandler worker.DoWork, AddressOf OnWorkTree
            ' BackgroundWorker raises ProgressChanged and RunWorkerCompleted through the
            ' synchronization context captured when RunWorkerAsync is called, not on the worker
            ' thread.
            AddHandler worker.ProgressChanged, AddressOf OnProgressChanged
            AddHandler worker.RunWorkerCompleted, AddressOf OnWorkComplete

            ' Start Working (in bg)
            isInitializing = False
            ' isInitializing is cleared before the start, so a cancel request arriving once the
            ' worker runs reaches CancelAsync.
            worker.RunWorkerAsync()

        End If
    End Sub

    ''' <summary>
    ''' Releases what InitializeBW opened, in this order, inside one Try. The first step that throws
    ''' ends the sequence and its exception is discarded. ClearRequests empties the shared request
    ''' set so the next run starts with no queued query.
    ''' </summary>
    Private Sub DisposeBW()
        Try
            thread_conn.Close()
            worker.Dispose()
            msgSetRq.ClearRequests()
            SessMgr.EndSession()
            SessMgr.CloseConnection()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This only requests cancellation. The worker stops adding records at the next
    ''' CancellationPending check inside a Get method's loop, and OnWorkComplete later sees
    ''' IsSyncCancelled.
    ''' </summary>
    Public Sub AbortBW()
        If isInitializing = True Then
            Exit Sub
        Else
            worker.CancelAsync()
        End If
    End Sub

    ''' <summary>
    ''' Runs once the DoWork chain ends, normally or by exception, and both branches call DisposeBW
    ''' first. An exception from any Get method arrives as e.Error and only produces the dialog. In
    ''' that case neither FilterSyncComplete nor FilterSyncCancelled is called.
    ''' </summary>
    Private Sub OnWorkComplete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If e.Error IsNot Nothing Then
            DisposeBW()
            System.Windows.Forms.MessageBox.Show("TranxTracker encountered the following error while building your report: " & vbCrLf & vbCrLf & e.Error.Message & vbCrLf & vbCrLf & "Please retry running the selected report; should this problem persist, please send the above error details to support@vendor.example and we'll be glad to assist you.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            DisposeBW()

            ' IsSyncCancelled alone decides the outcome. A cancel request that arrives after the
            ' last record loop finished, or while no loop ran, leaves it False, so the run counts
            ' as complete.
            If IsSyncCancelled = False Then
                ReportOptions.FilterSyncComplete()
            End If

            If IsSyncCancelled = True Then
                ReportOptions.FilterSyncCancelled()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs for each ReportProgress call. ReportOptions.Invoke runs ChangeProgressBar on the thread
    ''' that owns ReportOptions, passing the percentage and the UserState text as its two arguments.
    ''' </summary>
    Private Sub OnProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        ReportOptions.Invoke(New ChangeProgressBarHandler(AddressOf ChangeProgressBar), e.ProgressPercentage, e.UserState)
    End Sub

    ''' <summary>
    ''' Writes straight to the progress bar and status label, so it must run on ReportOptions'
    ''' thread, which OnProgressChanged arranges through Invoke.
    ''' </summary>
    Private Sub ChangeProgressBar(ByVal percentage As Integer, ByVal curStat As String)
        ReportOptions.PBAR1.Value = percentage
        ReportOptions.LBL_Status.Text = curStat
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''
    '' BW Directory
    Private Sub OnWorkTree(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' The four steps run one after another on the worker thread, all through the shared
        ' msgSetRq, SessMgr and thread_conn. Each relies on the previous step having cleared the
        ' request set at its end. A cancel does not keep later steps from querying QuickBooks,
        ' only from writing to the database.
        GetAccounts(worker, e)
        GetClasses(worker, e)
        GetEntities(worker, e)
        GetItems(worker, e)
    End Sub

    ''' <summary>
    ''' Requests active accounts with only ListID and FullName returned and copies them into a
    ''' temporary DataSet while reporting progress. Then, unless the run was cancelled, it cleans
    ''' control characters out of the values and replaces every MyAccounts row with them.
    ''' </summary>
    Private Sub GetAccounts(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' The percentage is 0 with a waiting message, because DoRequests below blocks until
        ' QuickBooks answers.
        worker.ReportProgress(0, "Status: " & "Awaiting response from Quickbooks ... ")

        Dim comm As New SqlCeCommand
        ' Uses the module connection opened in InitializeBW. This command is disposed at the end
        ' of the method, but the connection stays open for the next Get method.
        comm.Connection = thread_conn

        Dim QBAccount As QBFC10.IAccountQuery = Nothing
        Dim QBARList As QBFC10.IMsgSetResponse = Nothing
        Dim QBRList As QBFC10.IResponseList = Nothing
        Dim QBResponse As QBFC10.IResponse = Nothing
        Dim QBRType As QBFC10.IResponseType = Nothing
        Dim QBRRetList As QBFC10.IAccountRetList = Nothing
        Dim QBRRet As QBFC10.IAccountRet = Nothing

        Dim RCount As Integer = 0
        Dim MaxRecords As Integer = 0

        ' Initialise data processing objects
        msgSetRq.Attributes.OnError = QBFC10.ENRqOnError.roeContinue
        ' Appends the only query this method sends. Because every Get method clears the set at its
        ' end, the response to this query is at index 0.
        QBAccount = msgSetRq.AppendAccountQueryRq

        ' Only active accounts are requested. IncludeRetElementList limits each returned account
        ' to its ListID and FullName.
        QBAccount.ORAccountListQuery.AccountListFilter.ActiveStatus.SetValue(QBFC10.ENActiveStatus.asActiveOnly)
        QBAccount.IncludeRetElementList.Add("ListID")
        QBAccount.IncludeRetElementList.Add("FullName")

        Dim ds As New DataSet
        ' The columns are added without a type, so they hold strings. Missing fields are stored as
        ' empty strings rather than DBNull.
        ds.Tables.Add("temp")
        ds.Tables("temp").Columns.Add("QBID")
        ds.Tables("temp").Columns.Add("FullName")

        Dim row As DataRow = Nothing
        Dim cur_name As String = Nothing
        Dim cur_qbId As String = Nothing

        ' Send the request and get the response from QuickBooks
        QBARList = SessMgr.DoRequests(msgSetRq)
        QBRList = QBARList.ResponseList
        ' GetAt(0) is the account query's response, since the request set holds only that one
        ' request.
        QBResponse = QBRList.GetAt(0)

        ' Process the response
        If QBResponse.StatusCode = 0 Then
            ' Reached only for status 0. The type check makes sure Detail is read as an account
            ' list only when the response really is an account query response.
            QBRType = QBResponse.Type
            If QBRType.GetValue = QBFC10.ENResponseType.rtAccountQueryRs Then

                ' Build the result dataset
                QBRRetList = QBResponse.Detail
                ' Count minus one is the last index. An empty list gives -1, so the loop below
                ' runs zero times and only the DELETE below takes effect.
                MaxRecords = QBRRetList.Count - 1
                ' Progress is RCount / MaxRecords * 100. With 4 records MaxRecords is 3, so RCount
                ' 0 to 3 gives 0, 33.3, 66.7 and 100, which the Integer parameter of
                ' ReportProgress turns into 0, 33, 67 and 100.
                Dim curOper As Double = 0.0

                For RCount = 0 To MaxRecords
                    ' Cancellation is checked per record. Once it is pending, the remaining
                    ' iterations add no rows and only set IsSyncCancelled, so the loop still runs
                    ' to MaxRecords.
                    If Not worker.CancellationPending Then

                        ' With a single record, MaxRecords is 0 and 0/0 gives NaN. The MaxRecords
                        ' > 0 test below keeps that value away from ReportProgress.
                        curOper = (RCount / MaxRecords) * 100
                        ' Both values are reset per record, so a missing ListID or FullName is
                        ' stored as an empty string rather than as the previous record's value.
                        cur_qbId = ""
                        cur_name = ""
                        QBRRet = QBRRetList.GetAt(RCount)

                        If Not QBRRet.ListID Is Nothing Then
                            cur_qbId = QBRRet.ListID.GetValue
                        End If

                        If Not QBRRet.FullName Is Nothing Then
                            cur_name = QBRRet.FullName.GetValue
                        End If

                        row = ds.Tables("temp").NewRow
                        row("QBID") = cur_qbId
                        row("FullName") = cur_name
                        ds.Tables("temp").Rows.Add(row)

                        'Report BW must not directly interract with GUI:
                        'Avoid a simple MsgBox - make it "curStat", invoke sub
                        If MaxRecords > 0 Then
                            worker.ReportProgress(curOper, "Status: Account Sync Underway")
                        End If
                    Else
                        IsSyncCancelled = True
                    End If
                Next
            End If

        End If

        ' Import results to SQL database
        If Not IsSyncCancelled Then

            ' The QBFC references are dropped before the database work. From here on, only the
            ' temporary DataSet carries the data.
            QBAccount = Nothing
            QBARList = Nothing
            QBRList = Nothing
            QBResponse = Nothing
            QBRType = Nothing
            QBRRetList = Nothing
            QBRRet = Nothing

            ' Cache dataset parameters
            Dim CellMaxCols As Integer = ds.Tables("temp").Columns.Count - 1

            ' Trim away white space pattern from results
            Dim objRegExp As New System.Text.RegularExpressions.Regex(rgxPattern, RegexOptions.IgnoreCase)

            ' In every cell, each newline, carriage return, tab and vertical tab is replaced by a
            ' semicolon. Rows built above always hold strings, so the DBNull test only matters for
            ' other values.
            For Each oData As DataRow In ds.Tables("temp").Rows
                For CellCount = 0 To CellMaxCols
                    If oData(CellCount) IsNot DBNull.Value Then
                        oData(CellCount) = objRegExp.Replace(oData(CellCount), ";")
                    End If
                Next
            Next

            ' The old list goes only now, so a cancelled run keeps it. A non-zero status still
            ' leaves MyAccounts empty.
            comm.CommandText = "DELETE From MyAccounts"
            ' The delete and each insert are separate statements on the shared connection. An
            ' exception from any of them ends DoWork, skips the remaining Get methods, and reaches
            ' OnWorkComplete as e.Error.
            comm.ExecuteNonQuery()

            ' Build insertion command
            For Each oData As DataRow In ds.Tables("temp").Rows
                ' Parameters are cleared per row, so each INSERT binds only this row's two values.
                ' ToString hands the cell's text to the parameter.
                comm.Parameters.Clear()
                comm.Parameters.AddWithValue("@QBID", oData("QBID").ToString)
                comm.Parameters.AddWithValue("@FullName", oData("FullName").ToString)

                ' Enter in DATABASE
                comm.CommandText = "INSERT INTO MyAccounts (QBID, AccountName) VALUES (@QBID, @FullName)"
                comm.ExecuteNonQuery()
            Next

        Else
            ' Sent instead of the database write when the run was cancelled. The collected rows
            ' are discarded with the DataSet below.
            worker.ReportProgress(0, "Status: " & "Export Cancelled ...")
        End If

        ' Dispose complete
        comm.Dispose()

        ' Clean-up process
        ds.Tables.Clear()
        ds.Dispose()
        ' This must run on every normal exit, so that the next Get method's query is alone in the
        ' set and its response is found at index 0.
        msgSetRq.ClearRequests()

    End Sub

    ''' <summary>
    ''' Follows the same flow as GetAccounts, but for classes. The class FullName is stored in the
    ''' ClassName column of MyClasses.
    ''' </summary>
    Private Sub GetClasses(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' The wait message covers the blocking DoRequests call further down.
        worker.ReportProgress(0, "Status: " & "Awaiting response from Quickbooks ... ")

        Dim comm As New SqlCeCommand
        comm.Connection = thread_conn

        Dim QBClass As QBFC10.IClassQuery = Nothing
        Dim QBCRList As QBFC10.IMsgSetResponse = Nothing
        Dim QBRList As QBFC10.IResponseList = Nothing
        Dim QBResponse As QBFC10.IResponse = Nothing
        Dim QBRType As QBFC10.IResponseType = Nothing
        Dim QBRRetList As QBFC10.IClassRetList = Nothing
        Dim QBRRet As QBFC10.IClassRet = Nothing

        Dim RCount As Integer = 0
        Dim MaxRecords As Integer = 0

        ' Initialise data processing objects
        msgSetRq.Attributes.OnError = QBFC10.ENRqOnError.roeContinue
        ' This query is the only one in the set, because GetAccounts cleared its own before
        ' returning.
        QBClass = msgSetRq.AppendClassQueryRq

        ' The filter is asAll here, unlike the accounts query, so inactive classes are stored as
        ' well.
        QBClass.ORListQuery.ListFilter.ActiveStatus.SetValue(QBFC10.ENActiveStatus.asAll)
        QBClass.IncludeRetElementList.Add("ListID")
        QBClass.IncludeRetElementList.Add("FullName")

        Dim ds As New DataSet
        ds.Tables.Add("temp")
        ds.Tables("temp").Columns.Add("QBID")
        ds.Tables("temp").Columns.Add("FullName")

        Dim row As DataRow = Nothing
        Dim cur_name As String = Nothing
        Dim cur_qbId As String = Nothing

        ' Send the request and get the response from QuickBooks
        QBCRList = SessMgr.DoRequests(msgSetRq)
        QBRList = QBCRList.ResponseList
        ' Index 0 is the class query's response, since the request set holds only that one
        ' request.
        QBResponse = QBRList.GetAt(0)

        ' Process the response
        If QBResponse.StatusCode = 0 Then
            QBRType = QBResponse.Type
            If QBRType.GetValue = QBFC10.ENResponseType.rtClassQueryRs Then

                ' Build the result dataset
                QBRRetList = QBResponse.Detail
                ' An empty list gives -1, so no rows are built, yet MyClasses is still cleared
                ' below unless the run was cancelled.
                MaxRecords = QBRRetList.Count - 1
                Dim curOper As Double = 0.0

                For RCount = 0 To MaxRecords
                    If Not worker.CancellationPending Then

                        ' The same progress arithmetic as in GetAccounts applies: a single class
                        ' gives NaN, which the MaxRecords > 0 test keeps from being reported.
                        curOper = (RCount / MaxRecords) * 100
                        cur_qbId = ""
                        cur_name = ""
                        QBRRet = QBRRetList.GetAt(RCount)

                        If Not QBRRet.ListID Is Nothing Then
                            cur_qbId = QBRRet.ListID.GetValue
                        End If

                        If Not QBRRet.FullName Is Nothing Then
                            cur_name = QBRRet.FullName.GetValue
                        End If

                        row = ds.Tables("temp").NewRow
                        row("QBID") = cur_qbId
                        row("FullName") = cur_name
                        ds.Tables("temp").Rows.Add(row)

                        'Report BW must not directly interract with GUI:
                        'Avoid a simple MsgBox - make it "curStat", invoke sub
                        If MaxRecords > 0 Then
                            worker.ReportProgress(curOper, "Status: Class Sync Underway")
                        End If
                    Else
                        ' Sets the shared flag that the following Get methods and OnWorkComplete
                        ' read.
                        IsSyncCancelled = True
                    End If
                Next
            End If

        End If

        ' Import results to SQL database
        If Not IsSyncCancelled Then
            ' The query references are released here. The class data lives only in the temporary
            ' table from this point.
            QBClass = Nothing
            QBCRList = Nothing
            QBRList = Nothing
            QBResponse = Nothing
            QBRType = Nothing
            QBRRetList = Nothing
            QBRRet = Nothing

            ' Cache dataset parameters
            Dim CellMaxCols As Integer = ds.Tables("temp").Columns.Count - 1

            ' Trim away white space pattern from results
            Dim objRegExp As New System.Text.RegularExpressions.Regex(rgxPattern, RegexOptions.IgnoreCase)

            For Each oData As DataRow In ds.Tables("temp").Rows
                For CellCount = 0 To CellMaxCols
                    If oData(CellCount) IsNot DBNull.Value Then
                        oData(CellCount) = objRegExp.Replace(oData(CellCount), ";")
                    End If
                Next
            Next

            ' This runs even when no class came back, so a non-zero status code empties MyClasses.
            comm.CommandText = "DELETE From MyClasses"
            comm.ExecuteNonQuery()

            ' Build insertion command
            For Each oData As DataRow In ds.Tables("temp").Rows
                comm.Parameters.Clear()
                comm.Parameters.AddWithValue("@QBID", oData("QBID").ToString)
                comm.Parameters.AddWithValue("@FullName", oData("FullName").ToString)

                ' Enter in DATABASE
                comm.CommandText = "INSERT INTO MyClasses (QBID, ClassName) VALUES (@QBID, @FullName)"
                comm.ExecuteNonQuery()
            Next

        Else
            worker.ReportProgress(0, "Status: " & "Export Cancelled ...")
        End If

        ' Dispose complete
        comm.Dispose()

        ' Clean-up process
        ds.Tables.Clear()
        ds.Dispose()
        ' Clears the class query so GetEntities finds its own query alone at index 0.
        msgSetRq.ClearRequests()

    End Sub

    ''' <summary>
    ''' Follows the same flow for entities. Each entry in the response is one of several types, and
    ''' the ListID and a name are taken from whichever type is present before being stored in
    ''' MyEntities.
    ''' </summary>
    Private Sub GetEntities(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        worker.ReportProgress(0, "Status: " & "Awaiting response from Quickbooks ... ")

        Dim comm As New SqlCeCommand
        comm.Connection = thread_conn

        Dim QBEntity As QBFC10.IEntityQuery = Nothing
        Dim QBERList As QBFC10.IMsgSetResponse = Nothing
        Dim QBRList As QBFC10.IResponseList = Nothing
        Dim QBResponse As QBFC10.IResponse = Nothing
        Dim QBRType As QBFC10.IResponseType = Nothing
        Dim QBRRetList As QBFC10.IOREntityRetList = Nothing
        Dim QBRRet As QBFC10.IOREntityRet = Nothing

        Dim RCount As Integer = 0
        Dim MaxRecords As Integer = 0

        ' Initialise data processing objects
        msgSetRq.Attributes.OnError = QBFC10.ENRqOnError.roeContinue
        ' No active-status filter is set on this query.
        QBEntity = msgSetRq.AppendEntityQueryRq

        QBEntity.IncludeRetElementList.Add("ListID")
        QBEntity.IncludeRetElementList.Add("FullName")
        ' Name is requested alongside FullName because employee, other-name and vendor entries are
        ' read from Name below, while customers are read from FullName.
        QBEntity.IncludeRetElementList.Add("Name")

        Dim ds As New DataSet
        ds.Tables.Add("temp")
        ds.Tables("temp").Columns.Add("QBID")
        ds.Tables("temp").Columns.Add("FullName")

        Dim row As DataRow = Nothing
        Dim cur_name As String = Nothing
        Dim cur_qbId As String = Nothing

        ' Send the request and get the response from QuickBooks
        QBERList = SessMgr.DoRequests(msgSetRq)
        QBRList = QBERList.ResponseList
        ' Index 0 is the entity query's response, since the request set holds only that one
        ' request.
        QBResponse = QBRList.GetAt(0)

        ' Process the response
        If QBResponse.StatusCode = 0 Then
            QBRType = QBResponse.Type
            If QBRType.GetValue = QBFC10.ENResponseType.rtEntityQueryRs Then

                ' Build the result dataset
                QBRRetList = QBResponse.Detail
                ' An empty list gives -1, so no rows are built, but MyEntities is still cleared
                ' below unless the run was cancelled.
                MaxRecords = QBRRetList.Count - 1
                Dim curOper As Double = 0.0

                For RCount = 0 To MaxRecords
                    If Not worker.CancellationPending Then

                        curOper = (RCount / MaxRecords) * 100
                        cur_qbId = ""
                        cur_name = ""

                        QBRRet = QBRRetList.GetAt(RCount)

                        ' The branches are tried in order and the first non-Nothing type supplies
                        ' the values. An entry of none of these four types still gets a row, with
                        ' an empty QBID and name.
                        If Not QBRRet.CustomerRet Is Nothing Then
                            If Not QBRRet.CustomerRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.CustomerRet.ListID.GetValue
                            End If
                            If Not QBRRet.CustomerRet.FullName Is Nothing Then
                                cur_name = QBRRet.CustomerRet.FullName.GetValue
                            End If

                        ElseIf Not QBRRet.EmployeeRet Is Nothing Then
                            If Not QBRRet.EmployeeRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.EmployeeRet.ListID.GetValue
                            End If
                            If Not QBRRet.EmployeeRet.Name Is Nothing Then
                                cur_name = QBRRet.EmployeeRet.Name.GetValue
                            End If

                        ElseIf Not QBRRet.OtherNameRet Is Nothing Then
                            If Not QBRRet.OtherNameRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.OtherNameRet.ListID.GetValue
                            End If
                            If Not QBRRet.OtherNameRet.Name Is Nothing Then
                                cur_name = QBRRet.OtherNameRet.Name.GetValue
                            End If

                        ElseIf Not QBRRet.VendorRet Is Nothing Then
                            If Not QBRRet.VendorRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.VendorRet.ListID.GetValue
                            End If
                            If Not QBRRet.VendorRet.Name Is Nothing Then
                                cur_name = QBRRet.VendorRet.Name.GetValue
                            End If
                        End If

                        row = ds.Tables("temp").NewRow
                        row("QBID") = cur_qbId
                        row("FullName") = cur_name
                        ds.Tables("temp").Rows.Add(row)

                        'Report BW must not directly interract with GUI:
                        'Avoid a simple MsgBox - make it "curStat", invoke sub
                        If MaxRecords > 0 Then
                            worker.ReportProgress(curOper, "Status: Entity Sync Underway ...")
                        End If
                    Else
                        ' Sets the shared flag, so GetItems also skips its write and
                        ' OnWorkComplete reports a cancelled run.
                        IsSyncCancelled = True
                    End If
                Next
            End If

        End If

        ' Import results to SQL database
        If Not IsSyncCancelled Then
            QBEntity = Nothing
            QBERList = Nothing
            QBRList = Nothing
            QBResponse = Nothing
            QBRType = Nothing
            QBRRetList = Nothing
            QBRRet = Nothing

            ' Cache dataset parameters
            Dim CellMaxCols As Integer = ds.Tables("temp").Columns.Count - 1

            ' Trim away white space pattern from results
            Dim objRegExp As New System.Text.RegularExpressions.Regex(rgxPattern, RegexOptions.IgnoreCase)

            ' The same semicolon replacement as in the other Get methods is applied to both cells
            ' of every entity row.
            For Each oData As DataRow In ds.Tables("temp").Rows
                For CellCount = 0 To CellMaxCols
                    If oData(CellCount) IsNot DBNull.Value Then
                        oData(CellCount) = objRegExp.Replace(oData(CellCount), ";")
                    End If
                Next
            Next

            ' This runs even when no entity came back, so a non-zero status code empties
            ' MyEntities.
            comm.CommandText = "DELETE From MyEntities"
            comm.ExecuteNonQuery()

            ' Build insertion command
            For Each oData As DataRow In ds.Tables("temp").Rows
                comm.Parameters.Clear()
                comm.Parameters.AddWithValue("@QBID", oData("QBID").ToString)
                comm.Parameters.AddWithValue("@FullName", oData("FullName").ToString)

                ' Enter in DATABASE
                comm.CommandText = "INSERT INTO MyEntities (QBID, EntityName) VALUES (@QBID, @FullName)"
                comm.ExecuteNonQuery()
            Next

        Else
            worker.ReportProgress(0, "Status: " & "Export Cancelled ...")
        End If


        ' Dispose complete
        comm.Dispose()

        ' Clean-up process
        ds.Tables.Clear()
        ds.Dispose()
        ' Clears the entity query so GetItems finds its own query alone at index 0.
        msgSetRq.ClearRequests()

    End Sub

    ''' <summary>
    ''' Follows the same flow for items, reading each entry's ListID and name from whichever item
    ''' type it carries and replacing the rows of MyItems. This is the last step that DoWork runs.
    ''' </summary>
    Private Sub GetItems(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        worker.ReportProgress(0, "Status: " & "Awaiting response from Quickbooks ... ")

        Dim comm As New SqlCeCommand
        comm.Connection = thread_conn

        Dim QBItem As QBFC10.IItemQuery = Nothing
        Dim QBIRList As QBFC10.IMsgSetResponse = Nothing
        Dim QBRList As QBFC10.IResponseList = Nothing
        Dim QBResponse As QBFC10.IResponse = Nothing
        Dim QBRType As QBFC10.IResponseType = Nothing
        Dim QBRRetList As QBFC10.IORItemRetList = Nothing
        Dim QBRRet As QBFC10.IORItemRet = Nothing

        Dim RCount As Integer = 0
        Dim MaxRecords As Integer = 0

        ' Initialise data processing objects
        msgSetRq.Attributes.OnError = QBFC10.ENRqOnError.roeContinue
        ' No active-status filter is set on this query.
        QBItem = msgSetRq.AppendItemQueryRq

        QBItem.IncludeRetElementList.Add("ListID")
        QBItem.IncludeRetElementList.Add("FullName")
        ' Name is requested as well because half of the item types below are read from Name
        ' instead of FullName.
        QBItem.IncludeRetElementList.Add("Name")

        Dim ds As New DataSet
        ds.Tables.Add("temp")
        ds.Tables("temp").Columns.Add("QBID")
        ds.Tables("temp").Columns.Add("FullName")

        Dim row As DataRow = Nothing
        Dim cur_name As String = Nothing
        Dim cur_qbId As String = Nothing

        ' Send the request and get the response from QuickBooks
        QBIRList = SessMgr.DoRequests(msgSetRq)
        QBRList = QBIRList.ResponseList
        ' Index 0 is the item query's response, since the request set holds only that one request.
        QBResponse = QBRList.GetAt(0)

        ' Process the response
        If QBResponse.StatusCode = 0 Then
            QBRType = QBResponse.Type
            If QBRType.GetValue = QBFC10.ENResponseType.rtItemQueryRs Then

                ' Build the result dataset
                QBRRetList = QBResponse.Detail
                ' An empty list gives -1, so no rows are built, but MyItems is still cleared below
                ' unless the run was cancelled.
                MaxRecords = QBRRetList.Count - 1
                Dim curOper As Double = 0.0

                For RCount = 0 To MaxRecords
                    If Not worker.CancellationPending Then

                        curOper = (RCount / MaxRecords) * 100
                        cur_qbId = ""
                        cur_name = ""

                        QBRRet = QBRRetList.GetAt(RCount)

                        ' Twelve item types are checked in order, and the first present one
                        ' supplies the values. Discount, inventory assembly, inventory,
                        ' non-inventory, other charge and service items take FullName. Fixed
                        ' asset, group, payment, sales tax group, sales tax and subtotal items
                        ' take Name. An item of none of these types is stored with empty strings.
                        If Not QBRRet.ItemDiscountRet Is Nothing Then
                            If Not QBRRet.ItemDiscountRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemDiscountRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemDiscountRet.FullName Is Nothing Then
                                cur_name = QBRRet.ItemDiscountRet.FullName.GetValue
                            End If

                        ElseIf Not QBRRet.ItemFixedAssetRet Is Nothing Then
                            If Not QBRRet.ItemFixedAssetRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemFixedAssetRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemFixedAssetRet.Name Is Nothing Then
                                cur_name = QBRRet.ItemFixedAssetRet.Name.GetValue
                            End If


                        ElseIf Not QBRRet.ItemGroupRet Is Nothing Then
                            If Not QBRRet.ItemGroupRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemGroupRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemGroupRet.Name Is Nothing Then
                                cur_name = QBRRet.ItemGroupRet.Name.GetValue
                            End If

                        ElseIf Not QBRRet.ItemInventoryAssemblyRet Is Nothing Then
                            If Not QBRRet.ItemInventoryAssemblyRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemInventoryAssemblyRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemInventoryAssemblyRet.FullName Is Nothing Then
                                cur_name = QBRRet.ItemInventoryAssemblyRet.FullName.GetValue
                            End If

                        ElseIf Not QBRRet.ItemInventoryRet Is Nothing Then
                            If Not QBRRet.ItemInventoryRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemInventoryRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemInventoryRet.FullName Is Nothing Then
                                cur_name = QBRRet.ItemInventoryRet.FullName.GetValue
                            End If

                        ElseIf Not QBRRet.ItemNonInventoryRet Is Nothing Then
                            If Not QBRRet.ItemNonInventoryRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemNonInventoryRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemNonInventoryRet.FullName Is Nothing Then
                                cur_name = QBRRet.ItemNonInventoryRet.FullName.GetValue
                            End If

                        ElseIf Not QBRRet.ItemOtherChargeRet Is Nothing Then
                            If Not QBRRet.ItemOtherChargeRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemOtherChargeRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemOtherChargeRet.FullName Is Nothing Then
                                cur_name = QBRRet.ItemOtherChargeRet.FullName.GetValue
                            End If

                        ElseIf Not QBRRet.ItemPaymentRet Is Nothing Then
                            If Not QBRRet.ItemPaymentRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemPaymentRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemPaymentRet.Name Is Nothing Then
                                cur_name = QBRRet.ItemPaymentRet.Name.GetValue
                            End If

                        ElseIf Not QBRRet.ItemSalesTaxGroupRet Is Nothing Then
                            If Not QBRRet.ItemSalesTaxGroupRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemSalesTaxGroupRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemSalesTaxGroupRet.Name Is Nothing Then
                                cur_name = QBRRet.ItemSalesTaxGroupRet.Name.GetValue
                            End If

                        ElseIf Not QBRRet.ItemSalesTaxRet Is Nothing Then
                            If Not QBRRet.ItemSalesTaxRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemSalesTaxRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemSalesTaxRet.Name Is Nothing Then
                                cur_name = QBRRet.ItemSalesTaxRet.Name.GetValue
                            End If

                        ElseIf Not QBRRet.ItemServiceRet Is Nothing Then
                            If Not QBRRet.ItemServiceRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemServiceRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemServiceRet.FullName Is Nothing Then
                                cur_name = QBRRet.ItemServiceRet.FullName.GetValue
                            End If

                        ElseIf Not QBRRet.ItemSubtotalRet Is Nothing Then
                            If Not QBRRet.ItemSubtotalRet.ListID Is Nothing Then
                                cur_qbId = QBRRet.ItemSubtotalRet.ListID.GetValue
                            End If
                            If Not QBRRet.ItemSubtotalRet.Name Is Nothing Then
                                cur_name = QBRRet.ItemSubtotalRet.Name.GetValue
                            End If

                        End If

                        row = ds.Tables("temp").NewRow
                        row("QBID") = cur_qbId
                        row("FullName") = cur_name
                        ds.Tables("temp").Rows.Add(row)

                        'Report BW must not directly interract with GUI:
                        'Avoid a simple MsgBox - make it "curStat", invoke sub
                        If MaxRecords > 0 Then
                            worker.ReportProgress(curOper, "Status: Item Sync Underway ...")
                        End If
                    Else
                        ' Sets the flag that OnWorkComplete reads once this last step returns.
                        IsSyncCancelled = True
                    End If
                Next
            End If
        End If

        ' Import results to SQL database
        If Not IsSyncCancelled Then
            QBItem = Nothing
            QBIRList = Nothing
            QBRList = Nothing
            QBResponse = Nothing
            QBRType = Nothing
            QBRRetList = Nothing
            QBRRet = Nothing


            ' Cache dataset parameters
            Dim CellMaxCols As Integer = ds.Tables("temp").Columns.Count - 1

            ' Trim away white space pattern from results
            Dim objRegExp As New System.Text.RegularExpressions.Regex(rgxPattern, RegexOptions.IgnoreCase)

            ' The same semicolon replacement as in the other Get methods is applied to both cells
            ' of every item row.
            For Each oData As DataRow In ds.Tables("temp").Rows
                For CellCount = 0 To CellMaxCols
                    If oData(CellCount) IsNot DBNull.Value Then
                        oData(CellCount) = objRegExp.Replace(oData(CellCount), ";")
                    End If
                Next
            Next

            ' This runs even when no item came back, so a non-zero status code empties MyItems.
            comm.CommandText = "DELETE From MyItems"
            comm.ExecuteNonQuery()

            ' Build insertion command
            For Each oData As DataRow In ds.Tables("temp").Rows
                comm.Parameters.Clear()
                comm.Parameters.AddWithValue("@QBID", oData("QBID").ToString)
                comm.Parameters.AddWithValue("@FullName", oData("FullName").ToString)


                '## Enter in DATABASE
                comm.CommandText = "INSERT INTO MyItems (QBID, ItemName) VALUES (@QBID, @FullName)"
                comm.ExecuteNonQuery()
            Next

        Else
            ' With this final message, the status label keeps the cancelled text until the
            ' ReportOptions handlers update it.
            worker.ReportProgress(0, "Status: " & "Export Cancelled ...")
        End If

        ' Dispose complete
        comm.Dispose()

        ' Clean-up process
        ds.Tables.Clear()
        ds.Dispose()
        ' After this returns, DoWork ends and OnWorkComplete runs DisposeBW, which clears the
        ' request set again before ending the session.
        msgSetRq.ClearRequests()

    End Sub

End Module
