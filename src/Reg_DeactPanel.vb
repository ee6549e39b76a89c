' Lets the user deactivate this installation. On load, the form fills the key box from the Startup
' table. A key of exactly 36 characters enables deactivation. A click then runs the internet,
' service, key and deactivation checks in that order and stops at the first one that returns
' False. Only when all of them pass is the Startup row marked disabled, after which
' Start.LockStart is called and the form closes. Both database steps use the shared connection
' Start._conn and dispose only their own command objects.
Imports System.Data.SqlServerCe

Public Class Reg_DeactPanel

#Region "Form Close-Out"

    ''' <summary>
    ''' Closing this form exits the application when it is the last form open (the count still
    ''' includes this form), unless the close was itself caused by Application.Exit, which avoids a
    ''' second Exit call.
    ''' </summary>
    Private Sub Reg_DeactPanel_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Application.OpenForms.Count <= 1 AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then Application.Exit()
    End Sub

#End Region

    Private Sub Reg_DeactPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LBL_Status.Text = ""

        ' The command is disposed in Finally, but the shared connection from Start is not disposed
        ' here.
        Dim conn As New SqlCeCommand

        Try
            conn.Connection = Start._conn
            conn.CommandText = "SELECT LicenseKey From Startup Where ConfigName = 'OpenMode'"

            ' ExecuteScalar returns Nothing when no OpenMode row exists, which leaves the box
            ' empty; any error, including a database null that CStr cannot convert, is caught and
            ' ignored so the form still opens.
            Dim LicenseKey As Object = conn.ExecuteScalar

            If LicenseKey IsNot Nothing Then
                TB_ProdKey.Text = CStr(LicenseKey)
            End If
        Catch ex As Exception

        Finally
            conn.Dispose()
        End Try
    End Sub

    Private Sub TB_ProdKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TB_ProdKey.TextChanged
        ' Only a key of exactly 36 characters enables the button, so a 35 or 37 character entry
        ' leaves it disabled.
        If TB_ProdKey.Text.Length = 36 Then
            BTN_Deactivate.Enabled = True
        Else
            BTN_Deactivate.Enabled = False
        End If
    End Sub

    Private Sub BTN_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Cancel.Click
        Me.Close()
    End Sub

    Private Sub BTN_Deactivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles BTN_Deactivate.Click
        Dim Success As Boolean = False

        ' Both buttons stay disabled while the checks run, so the user cannot start a second
        ' request or close the form midway; every failure branch below turns them back on.
        BTN_Cancel.Enabled = False
        BTN_Deactivate.Enabled = False

        LBL_Status.Text = "Status: Confirming internet connection ... "
        ' The whole chain runs on the UI thread, so Refresh forces each status text to paint
        ' before the next blocking call.
        Me.Refresh()

        Dim ConnCheck As Boolean = InternetCheck()

        If ConnCheck = False Then
            MessageBox.Show("An internet connection is required to validate your License Key. " & _
                            "Please confirm that your machine is connected to the internet and try again." & vbCrLf & vbCrLf & _
                            "If you have an active internet connection and continue to receive this message, " & _
                            "try checking your firewall configuration.", "TranxTracker Info", MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)

            BTN_Cancel.Enabled = True
            BTN_Deactivate.Enabled = True
        Else
            LBL_Status.Text = "Status: Confirming service availability ... "
            Me.Refresh()

            Dim ServiceCheck As Boolean = Mod_Reg.ServiceCheck

            If ServiceCheck = False Then
                MessageBox.Show("Our activation servers are temporarily offline for update and cannot process " & _
                                "your request. We apologize for the inconvenience; please retry your request in a " & _
                                "couple of hours." & vbCrLf & vbCrLf & "If you continue to receive this message, " & _
                                "please contact Tech Support at www.soltanor.com.", "TranxTracker Info", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)

                BTN_Cancel.Enabled = True
                BTN_Deactivate.Enabled = True
            Else
                LBL_Status.Text = "Status: Validating License Key (this may take a moment) ... "
                Me.Refresh()

                Dim PasswordCheck As Boolean
                Dim LicenseKey As String = TB_ProdKey.Text.ToString

                ' GateCheck runs only after the internet and service checks succeed; a False
                ' result is reported to the user as a mistyped key.
                PasswordCheck = Mod_Reg.GateCheck(LicenseKey)

                If PasswordCheck = False Then
                    MessageBox.Show("Please confirm that you have entered your License Key exactly as provided " & _
                                    "(we recommend using copy/paste). When finished, please try again.", _
                                    "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    BTN_Cancel.Enabled = True
                    BTN_Deactivate.Enabled = True
                Else
                    ' License Key entered is in valid format, web service available, and internet connection confirmed.
                    ' Now check it!

                    Dim DeactResult As Boolean

                    DeactResult = Mod_Reg.DeactCheck(LicenseKey)

                    ' A False deactivation result only re-enables the buttons; this form shows no
                    ' message of its own in that case.
                    If DeactResult = False Then
                        BTN_Cancel.Enabled = True
                        BTN_Deactivate.Enabled = True
                    Else
                        ' Success! Deactivate this installation by disabling in the config table.

                        Dim dbconfig As New SqlCeCommand
                        dbconfig.Connection = Start._conn

                        Try
                            ' Success is set only if this update completes, so an exception leaves
                            ' the row unchanged by this code and the form open.
                            dbconfig.CommandText = "Update Startup Set IsDisabled = 'TRUE' Where ConfigName = 'OpenMode'"
                            dbconfig.ExecuteNonQuery()
                            Success = True
                        Catch ex As Exception
                            MessageBox.Show("TranxTracker encountered an error while processing your registration request; " & _
                                            "please try again. Should this problem persist, please reinstall TranxTracker.", _
                                            "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Finally
                            dbconfig.Dispose()
                        End Try
                    End If
                End If
            End If
        End If

        ' The status label is cleared on every path, whether the checks passed or failed.
        LBL_Status.Text = ""

        If Success = True Then
            ' After LockStart, closing this form triggers the FormClosing handler, which exits the
            ' application if no other form remains open.
            Start.LockStart()

            Me.Close()
        End If
    End Sub
End Class
