' Decides at startup which screen opens, based on the 'OpenMode' row of the StartUp table. A
' disabled row shows Reg_ActPanel. A key validated within the last 60 days opens Start in
' non-evaluation mode, and one validated 60 or more days ago opens Reg_Validate. Any other row
' makes this form itself appear so a key can be entered. Activation runs the Mod_Reg checks in a
' fixed order (internet, service, gate, key), and only when all of them pass does it store the key
' and date and open Start. The connection opened in Load stays open for activation and is closed
' when the form closes.
Imports System.Data.SqlServerCe

Public Class Reg_License

    ''' <summary>
    ''' Opened once in Load and reused, still open, by the activation update; FormClosing is where
    ''' it is closed and disposed.
    ''' </summary>
    Dim temp_conn As New SqlCeConnection("DataSource = |DataDirectory|\TranxTracker_DATA.sdf; password = YOUR_DB_PASSWORD")
    ''' <summary>
    ''' Set in Load to True when another screen takes over, so the form closes itself instead of
    ''' being shown.
    ''' </summary>
    Dim ToBeClosed As Boolean = False

    Private Sub Reg_License_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            temp_conn.Close()
            temp_conn.Dispose()
        Catch ex As Exception

        Finally
            ' Other forms are opened before this one closes, so the count then exceeds 1 and the
            ' application keeps running; the application exits only if the user closes this form
            ' while it is the last one open.
            If Windows.Forms.Application.OpenForms.Count <= 1 AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then
                Windows.Forms.Application.Exit()
            End If
        End Try
    End Sub

    Private Sub Reg_License_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form stays hidden and minimized until the StartUp row decides whether the user needs
        ' to see it.
        Me.WindowState = FormWindowState.Minimized
        Me.Visible = False

        LBL_Status.Text = ""
        TB_ProdKey.Text = ""
        BTN_Activate.Enabled = False
        BTN_Evaluate.Enabled = True

        Dim cmd As New SqlCeCommand

        Dim bln_IsDisabled As Boolean = False
        Dim has_Validated As Boolean = False
        Dim validated_On As Object = Nothing

        Try

            temp_conn.Open()

            cmd.Connection = temp_conn

            cmd.CommandText = "SELECT IsDisabled From StartUp Where ConfigName = 'OpenMode'"
            ' Each ExecuteScalar result is implicitly converted to the declared type; the three
            ' queries read separate columns of the same row.
            bln_IsDisabled = cmd.ExecuteScalar

            cmd.CommandText = "SELECT IsKEYok From StartUp Where ConfigName = 'OpenMode'"
            has_Validated = cmd.ExecuteScalar

            cmd.CommandText = "SELECT ValidatedOn From StartUp Where ConfigName = 'OpenMode'"
            validated_On = cmd.ExecuteScalar

            ' The disabled flag is tested first, so a disabled row wins even if IsKEYok is also
            ' true.
            If bln_IsDisabled = True Then                         'if the app is disabled forever due to expired trial

                Reg_ActPanel.Show()           ' show the panel that says the app is disabled.
                ToBeClosed = True

            ElseIf has_Validated = True Then

                ToBeClosed = True

                If Not validated_On Is Nothing Then

                    Dim n As Integer = 60
                    Dim tr_From As Date = validated_On
                    Dim tr_To As Date = Date.Now
                    ' Example: validated 10 January, today 15 March of a non-leap year gives 64
                    ' days, which is at least 60, so Reg_Validate opens. Math.Abs makes a date 70
                    ' days in the future also count as 70.
                    Dim tr_rv As Integer = DateDiff(DateInterval.Day, tr_From, tr_To)
                    Dim days_Since_Activation As Integer = Math.Abs(tr_rv)

                    If days_Since_Activation >= n Then
                        Reg_Validate.Show()
                    Else
                        Start.isAppEval = False
                        Start.Show()
                    End If

                End If

            Else
                ToBeClosed = False
            End If

        Catch ex As Exception
        Finally
            cmd.Dispose()
            If ToBeClosed = True Then
                ' Queues Close to run after the Load handler returns, rather than closing from
                ' inside it.
                Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf Me.Close))
            Else
                ' Restored before it is shown: under Mono a window mapped while minimized never
                ' reports itself shown, and Show waits for it forever.
                Me.WindowState = FormWindowState.Normal
                Me.Visible = True
            End If
        End Try

    End Sub

    Private Sub BTN_Evaluate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Evaluate.Click
        ' Start is shown in evaluation mode before this form closes, so FormClosing sees another
        ' open form and does not exit.
        Start.isAppEval = True
        Start.Show()
        Me.Close()
    End Sub

    Private Sub BTN_Activate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Activate.Click

        ' ******* Disable activation button until all routines succeed unless an exception halts
        ' ******* execution as code is sensitive

        Dim all_Validated As Boolean = False     'default

        ' Every failed check below turns the button back on and jumps to clean_exit; only a
        ' successful database update sets all_Validated.
        BTN_Activate.Enabled = False                ' Disable the activate button

        LBL_Status.Text = "Status: Confirming internet connection ... "
        LBL_Status.Refresh()


        'Check if connected to the internet
        Dim conStatus As Boolean = Mod_Reg.InternetCheck()

        If conStatus = False Then
            MessageBox.Show("An internet connection is required to validate your Registration Key. Please confirm that your machine is connected to the internet and try again." & vbNewLine & vbNewLine & _
                            "If you have an active internet connection and continue to receive this message, try checking your firewall configuration.", _
                            "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            BTN_Activate.Enabled = True
            GoTo clean_exit
        End If

        'Check Service
        LBL_Status.Text = "Status: Confirming service availability ... "
        LBL_Status.Refresh()

        Dim srvcStatus As Boolean = Mod_Reg.ServiceCheck()

        If srvcStatus = False Then
            MessageBox.Show("Our activation servers are temporarily offline for update and cannot process your request. We apologize for the inconvenience; please retry your request in a couple of hours." & _
                            vbNewLine & vbNewLine & _
                            "If you continue to receive this message, please contact Tech Support at www.ledgerworks.example.", _
                            "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)

            BTN_Activate.Enabled = True
            GoTo clean_exit
        End If

        'Check Firewall/Key Format
        LBL_Status.Text = "Status: Validating Registration Key ... "
        LBL_Status.Refresh()

        Dim gateStatus As Boolean
        ' The same text is passed to GateCheck and KeyCheck and is then stored as LicenseKey.
        Dim thekey As String = TB_ProdKey.Text.ToString
        gateStatus = Mod_Reg.GateCheck(thekey)

        If gateStatus = False Then
            MessageBox.Show("Please confirm that you have entered your Registration Key exactly as provided (we recommend using copy/paste)." & _
                            " Should you continue to receive this message, please contact us at support@ledgerworks.example (we'll be glad to assist you).", _
                            "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            BTN_Activate.Enabled = True
            GoTo clean_exit
        End If

        'Check Supplied Key
        Dim keyCheck As Boolean
        keyCheck = Mod_Reg.KeyCheck(thekey)

        ' No message is shown here when the key check fails.
        If keyCheck = False Then
            BTN_Activate.Enabled = True
            GoTo clean_exit
        End If

        'Update Registration

        Dim command As New SqlCeCommand
        command.Connection = temp_conn

        Try
            ' The key is bound as a parameter. The date is written as a short date string, and
            ' Load reads it back later for the 60-day comparison.
            command.CommandText = "Update Startup Set IsKEYok = 'TRUE', LicenseKey = @LicenseKey, ValidatedOn = '" & System.DateTime.Now.ToShortDateString & "' Where ConfigName = 'OpenMode'"
            command.Parameters.AddWithValue("@LicenseKey", thekey)
            command.ExecuteNonQuery()

            all_Validated = True                                        ' Set to true

        Catch ex As Exception
            MessageBox.Show("TranxTracker encountered an error while processing your registration request; please try again." & _
                            " Should this problem persist, please reinstall TranxTracker.", _
                            "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' all_Validated stays False, so the form remains open after the message.
            Exit Try
        Finally
            command.Dispose()
        End Try

' Reached by the GoTo from any failed check and by falling through after the update.
clean_exit:

        LBL_Status.Text = ""


        ' Start opens in non-evaluation mode before Close, which keeps FormClosing from exiting
        ' the application.
        If all_Validated = True Then
            Start.isAppEval = False
            Start.Show()
            Me.Close()
        End If

    End Sub

    Private Sub TB_ProdKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_ProdKey.TextChanged
        ' Only the length gates the button: 36 characters enable it, while 35 or 37 disable it.
        ' The key's content is checked later by GateCheck and KeyCheck.
        If TB_ProdKey.Text.Length = 36 Then
            BTN_Activate.Enabled = True
        Else
            BTN_Activate.Enabled = False
        End If
    End Sub


End Class
