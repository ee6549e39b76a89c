' Lets the user enter a license key, checks it through a chain of calls, and records the
' activation in a local SQL Server Compact database. On load, the form opens its single shared
' connection and reads any stored key from the Startup row whose ConfigName is 'OpenMode' into the
' text box. The Activate handler runs InternetCheck, ServiceCheck, GateCheck and KeyCheck in that
' order. It stops at the first one that returns False, and only when all four pass does it update
' that same Startup row, reusing the connection that Load opened. A successful update hands
' control to the Start form, and closing this form releases the connection.
Imports System.Data.SqlServerCe

Public Class Reg_ActPanel

    ''' <summary>
    ''' Shared by Load, which opens it, and the activation update, which runs on it without opening
    ''' it again; FormClosing closes and disposes it.
    ''' </summary>
    Dim temp_conn As New SqlCeConnection("DataSource = |DataDirectory|\TranxTracker_DATA.sdf; password = YOUR_DATABASE_PASSWORD")


    Private Sub Reg_ActPanel_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            temp_conn.Close()
            temp_conn.Dispose()
        Catch ex As Exception
            'do nothing
        Finally
            ' OpenForms still counts this form while it closes, so a count of 1 means it is the
            ' last one; a close caused by Application.Exit is skipped so Exit is not called again
            ' during shutdown.
            If Application.OpenForms.Count <= 1 AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then
                Application.Exit()
            End If
        End Try
    End Sub

    Private Sub Reg_ActPanel_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        'Populates text box with existing LicenseKey (if exists)

        LBL_Status.Text = ""

        ' Any database failure here is swallowed, so the text box simply keeps its designer value.
        Dim temp_cmd As New SqlCeCommand

        Try

            temp_cmd.Connection = temp_conn
            temp_conn.Open()

            temp_cmd.CommandText = "SELECT LicenseKey From Startup Where ConfigName = 'OpenMode'"

            Dim tempCHK As Object
            ' ExecuteScalar returns Nothing when no OpenMode row exists, which leaves the text box
            ' untouched.
            tempCHK = temp_cmd.ExecuteScalar()

            If tempCHK IsNot Nothing Then
                TB_ProdKey.Text = tempCHK
            End If
        Catch ex As Exception
            'do nothing
        Finally
            temp_cmd.Dispose()
        End Try

    End Sub

    Private Sub BTN_Cancel_Click(sender As Object, e As EventArgs) Handles BTN_Cancel.Click
        Me.Close()
    End Sub

    Private Sub BTN_Activate_Click(sender As Object, e As EventArgs) Handles BTN_Activate.Click

        Dim AppIsRegistered As Boolean = False

        ' Both buttons stay disabled for the whole sequence so that a second click cannot start
        ' another run; each failing branch below re-enables them, and the success path closes the
        ' form instead.
        BTN_Cancel.Enabled = False
        BTN_Activate.Enabled = False


        'check connection 

        LBL_Status.Text = "Status: Confirming internet connection ... "
        ' Refresh repaints right away so the status text is visible before the check blocks the UI
        ' thread.
        Refresh()

        Dim NetOK As Boolean = InternetCheck()

        If NetOK = False Then
            MessageBox.Show("An internet connection is required to validate your License Key. Please confirm that your machine is connected to the internet and try again." & vbNewLine & vbNewLine & "If you have an active internet connection and continue to receive this message, try checking your firewall configuration.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            BTN_Cancel.Enabled = True
            BTN_Activate.Enabled = True
        Else

            'Check server

            LBL_Status.Text = "Status: Confirming service availability ... "
            Refresh()

            Dim QID_Gate As Boolean = ServiceCheck()

            If QID_Gate = False Then
                MessageBox.Show("Our activation servers are temporarily offline for update and cannot process your request. We apologize for the inconvenience; please retry your request in a couple of hours." & vbNewLine & vbNewLine & "If you continue to receive this message, please contact Tech Support at www.soltanor.com.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                BTN_Cancel.Enabled = True
                BTN_Activate.Enabled = True
            Else

                'check LicenseKey with server and establish Status

                LBL_Status.Text = "Status: Validating License Key (this may take a moment) ... "
                Refresh()

                Dim T_ProductID As String = TB_ProdKey.Text.ToString
                Dim IsKEYok As Boolean

                ' The same raw text goes to both GateCheck and KeyCheck.
                IsKEYok = GateCheck(T_ProductID)

                If IsKEYok = False Then
                    MessageBox.Show("Please confirm that you have entered your License Key exactly as provided (we recommend using copy/paste). When finished, please try again.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    BTN_Cancel.Enabled = True
                    BTN_Activate.Enabled = True
                Else

                    'activate if key is valid

                    Dim Key_Status As Boolean = False
                    Key_Status = KeyCheck(T_ProductID)

                    ' Unlike the earlier checks, a False from KeyCheck shows no message here; the
                    ' buttons are simply re-enabled.
                    If Key_Status = False Then
                        BTN_Cancel.Enabled = True
                        BTN_Activate.Enabled = True
                    Else

                        Dim temp_cmd As New SqlCeCommand
                        temp_cmd.Connection = temp_conn

                        Try

                            ' The key and timestamp are passed as parameters;
                            ' DateTime.Now.ToString formats the date using the current culture.
                            temp_cmd.CommandText = "Update Startup Set IsDisabled = 'FALSE', IsKEYok = 'TRUE', LicenseKey = @LicenseKey, ValidatedOn = @ValidatedOn Where ConfigName = 'OpenMode'"
                            temp_cmd.Parameters.AddWithValue("@LicenseKey", T_ProductID)
                            temp_cmd.Parameters.AddWithValue("@ValidatedOn", DateTime.Now.ToString)
                            ' The affected-row count is not checked, so AppIsRegistered becomes
                            ' True whenever the statement runs without an exception.
                            temp_cmd.ExecuteNonQuery()

                            AppIsRegistered = True

                        Catch ex As Exception
                            MessageBox.Show("TranxTracker encountered an error while processing your registration request; please try again. Should this problem persist, please reinstall TranxTracker.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Finally
                            temp_cmd.Dispose()
                        End Try

                    End If
                End If
            End If
        End If


        ' The status label is cleared on every path, whether the run succeeded or failed.
        LBL_Status.Text = ""

        If AppIsRegistered = True Then
            ' Start is marked as no longer in evaluation mode, unlocked and shown before this form
            ' closes.
            Start.isAppEval = False
            Start.UnlockStart()
            Start.Show()
            Me.Close()
        End If

    End Sub

    Private Sub TB_ProdKey_TextChanged(sender As Object, e As EventArgs) Handles TB_ProdKey.TextChanged

        ' Activate is enabled only at exactly 36 characters, so 35 or 37 characters disables it;
        ' the content itself is not checked here.
        If TB_ProdKey.Text.Length = 36 Then
            BTN_Activate.Enabled = True
        Else
            BTN_Activate.Enabled = False
        End If

    End Sub
End Class
