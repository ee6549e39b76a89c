Public Class ConSettings

#Region "Control Toolbox"

    Private Sub LNK_ConName_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LNK_ConName.LinkClicked
        MessageBox.Show("Your connection name represents the connection between TranxTracker and your QuickBooks Company File. Following a successful connection QuickBooks will list the provided connection name under its Integrated Applications menu, where you can later modify connection permissions as required.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub BTN_TestConn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_TestConn.Click
        Dim AppName As String, FC10Present As Boolean = False, QBConOK As Boolean = False
        Dim QBRelease As String = Nothing, QBMajorVersion As Short = Nothing

        If TB_ConnName.Text = "" Then
            MessageBox.Show("Please specify a connection name in the textbox above and try again.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If DDL_Implementation.SelectedIndex < 0 Then
            MessageBox.Show("Please specify the version of QuickBooks you are currently using and try again.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Both buttons stay disabled while the test runs. Each outcome below turns back on only
        ' the buttons that fit that result.
        BTN_TestConn.Enabled = False
        BTN_Save.Enabled = False

        'The application name and version info are captured and used to test QuickBooks connectivity. 

        AppName = TB_ConnName.Text

        'The corresponding QB release and version are assigned from the user provided QuickBooks version.

        Select Case DDL_Implementation.SelectedIndex
            ' The index-to-version mapping must follow the order of DDL_Implementation's items and
            ' match the copy in BTN_Save_Click. For example, index 5 gives US and 7, and index 6
            ' gives CA and 6.
            Case 0
                QBRelease = "US"
                QBMajorVersion = 2
            Case 1
                QBRelease = "US"
                QBMajorVersion = 3
            Case 2
                QBRelease = "US"
                QBMajorVersion = 4
            Case 3
                QBRelease = "US"
                QBMajorVersion = 5
            Case 4
                QBRelease = "US"
                QBMajorVersion = 6
            Case 5
                QBRelease = "US"
                QBMajorVersion = 7
            Case 6
                QBRelease = "CA"
                QBMajorVersion = 6
            Case 7
                QBRelease = "UK"
                QBMajorVersion = 6
        End Select


        'Unless FC10 is not installed, or otherwise unaccessible, the QuickBooks connection will be tested and QBConOK will be assigned a value of True. The results of the test are displayed to the user and the QBConOK setting determines whether access will be granted to the rest of the application's functions.

        Try
            'Create the message set request object to hold our request
            'Connect to QuickBooks and begin a session

            Dim sessionManager As New Interop.QBFC10.QBSessionManager
            Dim requestMsgSet As Interop.QBFC10.IMsgSetRequest = Nothing

            ' FC10Present is set only after the QBSessionManager constructor returns. If the
            ' framework is missing or unregistered, that constructor throws first, FC10Present
            ' stays False, and the Catch shows the install message. Keep this assignment below the
            ' New.
            FC10Present = True
            requestMsgSet = sessionManager.CreateMsgSetRequest(QBRelease, QBMajorVersion, 0)
            ' The AppName passed here is the name QuickBooks lists under Integrated Applications.
            ' The empty first argument leaves the application ID blank.
            sessionManager.OpenConnection("", AppName)
            ' An empty file path makes the session use the company file that is currently open in
            ' QuickBooks. The connection is closed even when the session fails to begin.
            Try
                sessionManager.BeginSession("", Interop.QBFC10.ENOpenMode.omDontCare)

                sessionManager.EndSession() 'End the session we created
            Finally
                sessionManager.CloseConnection() 'disconnect from QuickBooks
            End Try
            ' QBConOK becomes True only after the session has opened and closed. A throw from any
            ' step above leaves it False, so the Catch reports a connection error instead.
            QBConOK = True
        Catch ex As Exception
            If Not FC10Present Then
                MessageBox.Show("TranxTracker requires an up-to-date QuickBooks connectivity framework (QuickBooks Foundation Class 10 or later). This framework enables integrated applications like TranxTracker to communicate with QuickBooks. Please take a moment to download and install the following file before continuing:" + vbCrLf + vbCrLf + "File: QBFC10_Installer" + vbCrLf + "Publisher: Intuit, Inc." + vbCrLf + "Download Size: 8mb" + vbCrLf + "Download Location: http://www.vendor.example/downloads/framework10.zip", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                BTN_Save.Enabled = False
                BTN_TestConn.Enabled = True

            ElseIf Not QBConOK Then
                MessageBox.Show("The following error prevented TranxTracker from connecting to QuickBooks:" + vbCrLf + vbCrLf + ex.Message + vbCrLf + vbCrLf + "Please confirm that your Company File is open and that all dialog boxes and reminders have been acknowledged.  Should this problem persist, please see the Connection Troubleshooting section of the User's Guide (under the Help menu) or contact us at support@vendor.example.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                BTN_Save.Enabled = False
                BTN_TestConn.Enabled = True
            End If

        End Try

        ' On success the settings are saved at once, before Save is clicked, so a later load finds
        ' QBConOK True.
        If FC10Present And QBConOK Then
            'Update the Connection Settings form and enable the SAVE button allowing the user to save and close the form. 
            Me.Refresh()
            My.Settings.QBConOK = True
            My.Settings.QBAppName = AppName
            My.Settings.QBRelease = QBRelease
            My.Settings.QBImplementation = QBMajorVersion
            My.Settings.QBVersionIndex = DDL_Implementation.SelectedIndex
            My.Settings.Save()
            BTN_Save.Enabled = True

            MessageBox.Show("Connection OK! Click 'Save Settings' to continue.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' After a good test, only Save stays available.
            BTN_TestConn.Enabled = False
        Else
            Me.Refresh()
            BTN_TestConn.Enabled = True
            ' A failed test stores QBConOK False, so the next load opens with Save disabled.
            My.Settings.QBConOK = False
            My.Settings.Save()
            BTN_Save.Enabled = False
        End If
    End Sub

    Private Sub BTN_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Save.Click
        'This subroutine is executed whenever the "Save Settings" button is clicked.

        'Local variable declarations

        Dim AppName As String, QBRelease As String = Nothing, QBImplementation As Short = Nothing

        Try
            'Error handling returns user to the Connection Settings form should validation fail. Please see BTN_TestConn_Click above for specific descriptions of what each 'validation step' does and why.

            If TB_ConnName.Text = "" Then
                MessageBox.Show("Please specify a connection name in the textbox above and try again.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If DDL_Implementation.SelectedIndex < 0 Then
                MessageBox.Show("Please specify the version of QuickBooks you are currently using and try again.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Update the app settings with the values currently within the message boxes. Note that that the DDL index is used to populate the ProductRelease and Implementation variables for reference by the QuickBooks messaging system.

            AppName = TB_ConnName.Text

            Select Case DDL_Implementation.SelectedIndex
                Case 0
                    QBRelease = "US"
                    QBImplementation = 2
                Case 1
                    QBRelease = "US"
                    QBImplementation = 3
                Case 2
                    QBRelease = "US"
                    QBImplementation = 4
                Case 3
                    QBRelease = "US"
                    QBImplementation = 5
                Case 4
                    QBRelease = "US"
                    QBImplementation = 6
                Case 5
                    QBRelease = "US"
                    QBImplementation = 7
                Case 6
                    QBRelease = "CA"
                    QBImplementation = 6
                Case 7
                    QBRelease = "UK"
                    QBImplementation = 6
            End Select

            ' QBConOK is written as True without a new test. Save is enabled only after a good
            ' test in this session or a stored QBConOK of True.
            My.Settings.QBConOK = True
            My.Settings.QBAppName = AppName
            My.Settings.QBRelease = QBRelease
            My.Settings.QBImplementation = QBImplementation
            My.Settings.QBVersionIndex = DDL_Implementation.SelectedIndex
            My.Settings.Save()
        Catch ex As Exception
        Finally
            Me.Close()
        End Try

    End Sub

    Private Sub ConSettings_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' OpenForms still counts this form while it closes. A count of 1 or less means no other
        ' form is open, so the whole application exits.
        If Application.OpenForms.Count <= 1 AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then Application.Exit()
    End Sub

#End Region

    Private Sub ConSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            BTN_Save.Text = "Save Settings"
            ' "Unspecified" marks a name that was never saved; so does "", which Mono stores for a
            ' name never set when another setting is saved. The default name adds the current
            ' date in the local short format.
            If My.Settings.QBAppName = "Unspecified" OrElse My.Settings.QBAppName = "" Then
                TB_ConnName.Text = "TranxTracker " + Date.Now.ToShortDateString
            Else
                TB_ConnName.Text = My.Settings.QBAppName
            End If
            ' If any step in this Try throws, the Catch ends the load quietly and the steps after
            ' it do not run.
            DDL_Implementation.SelectedIndex = My.Settings.QBVersionIndex

            If My.Settings.QBConOK = False Then
                BTN_Save.Enabled = False
            Else
                BTN_Save.Enabled = True
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ConSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' This restores a minimized window before the dialog is raised.
        Me.WindowState = FormWindowState.Normal
        Me.BringToFront()
    End Sub
End Class
