Imports System.Data.SqlServerCe
''' <summary>
''' Windows Forms dialog that loads a stored license key, lets the user submit it and runs a chain
''' of checks before recording the validation. On load it reads the key from the Startup row whose
''' ConfigName is 'OpenMode' through the form's own connection. The validate button is enabled only
''' while the box holds exactly 36 characters. A click runs InternetCheck, ServiceCheck, GateCheck
''' and Mod_Reg.Validate in that order, each reached only when the one before passed, and builds a
''' single message that the Finally block shows. On success it writes ValidatedOn through
''' Start._conn, clears Start.isAppEval, shows Start and closes this form, whose closing handler
''' exits the application if no other form remains.
''' </summary>
Public Class Reg_Validate
    ''' <summary>
    ''' Used only by the load handler and disposed on closing; the validation update goes through
    ''' Start._conn instead.
    ''' </summary>
    Dim temp_conn As New SqlCeConnection("DataSource = |DataDirectory|\TranxTracker_DATA.sdf; password = YOUR_DB_PASSWORD")

    Private Sub Reg_Validate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            temp_conn.Close()
            temp_conn.Dispose()
        Catch ex As Exception

        Finally
            ' Count <= 1 means this form is the last one open; skipping ApplicationExitCall avoids
            ' calling Application.Exit again while an exit is already under way.
            If Application.OpenForms.Count <= 1 AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then
                'everything is now closed
                Application.Exit()

            End If
        End Try

    End Sub

    Private Sub Reg_Validate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LBL_Status.Text = ""
        Dim temp_cmd As New SqlCeCommand
        Try
            temp_cmd.Connection = temp_conn
            temp_conn.Open()

            temp_cmd.CommandText = "SELECT LicenseKey From Startup Where ConfigName = 'OpenMode'"
            ' ExecuteScalar returns Nothing when no OpenMode row exists, and the text box is then
            ' left as it was.
            Dim LicStored As Object = temp_cmd.ExecuteScalar
            If LicStored IsNot Nothing Then
                TB_ProdKey.Text = LicStored
            End If


        Catch ex As Exception


        Finally
            temp_cmd.Dispose()
        End Try

    End Sub

    Private Sub BTN_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Cancel.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' Compared as an exact string with what Mod_Reg.Validate returns, so "2.01" and "2.010" would
    ''' count as different versions.
    ''' </summary>
    Dim thisVersion As String = "2.01"


    Private Sub TB_ProdKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_ProdKey.TextChanged
        ' Setting the text in Load also raises this event, so a stored 36-character key enables
        ' the button at once; a 35-character paste keeps it disabled.
        If TB_ProdKey.Text.Length = 36 Then
            Me.BTN_Validate.Enabled = True
        Else
            Me.BTN_Validate.Enabled = False
        End If
    End Sub

    Private Sub BTN_Validate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Validate.Click
        Dim AVSUpdated As Boolean = False
        Dim StatusMsg As String = Nothing
        ' Both buttons stay disabled while the stages run, and each failing stage enables them
        ' again.
        BTN_Cancel.Enabled = False
        BTN_Validate.Enabled = False


        Dim tempCmd As New SqlCeCommand
        tempCmd.Connection = Start._conn

        'PHASE 1: Confirm Internet Connection
        LBL_Status.Text = "Status: Confirming internet connection ... "
        ' The checks block the UI thread, so the form is repainted first to make the new status
        ' text visible.
        Me.Refresh()
        Try
            Dim isOnline As Boolean = InternetCheck()
            If isOnline = False Then
                StatusMsg = "An internet connection is required to validate your License Key. Please confirm that your machine is connected to the internet and try again." & vbCrLf &
                            vbCrLf &
                            "If you have an active internet connection and continue to receive this message, try checking your firewall configuration."
                BTN_Cancel.Enabled = True
                BTN_Validate.Enabled = True

            Else

                'PHASE 2: ServiceCheck
                LBL_Status.Text = "Status: Confirming service availability ... "
                Me.Refresh()
                Dim AVSOnline As Boolean = ServiceCheck()
                If AVSOnline = False Then
                    StatusMsg = "Our activation servers are temporarily offline for update and cannot process your request. We apologize for the inconvenience; please retry your request in a couple of hours." & vbCrLf &
                                vbCrLf &
                                "If you continue to receive this message, please contact Tech Support at www.contoso.example."
                    BTN_Cancel.Enabled = True
                    BTN_Validate.Enabled = True

                Else

                    LBL_Status.Text = "Status: Checking for updates (this may take a moment) ... "
                    Me.Refresh()

                    'Phase 3: GateCheck
                    Dim prodKey As String = TB_ProdKey.Text.ToString
                    Dim GateOK As Boolean = GateCheck(prodKey)
                    If GateOK = False Then
                        StatusMsg = "Please confirm that you have entered your License Key exactly as provided (we recommend using copy/paste). When finished, please try again."
                        BTN_Cancel.Enabled = True
                        BTN_Validate.Enabled = True
                    Else

                        'PHASE 4: VALIDATE
                        Dim retStr As String = Mod_Reg.Validate(prodKey)
                        ' Two fixed strings mark failures, and any other return is taken as the
                        ' latest version number; both "Update_Failed" and a version string count
                        ' as a validated key.
                        Select Case retStr.ToString
                            Case "AVS_Failed"
                                AVSUpdated = False
                                StatusMsg = "We were unable to validate your License Key; please check your License Key and try again." & vbCrLf &
                                            vbCrLf &
                                            "If you feel that you've received this message in error, please contact Tech Support at www.contoso.example."

                            Case "Update_Failed"
                                AVSUpdated = True
                                StatusMsg = "Your License Key has been validated, but we were unable to determine the availability of updates."


                            Case Else
                                AVSUpdated = True
                                If retStr.ToString = thisVersion Then
                                    StatusMsg = "Validation complete!" & vbCrLf &
                                                "This version of TranxTracker is currently up-to-date."
                                Else
                                    StatusMsg = "A new version of TranxTracker is now available for download!" & vbCrLf &
                                                vbCrLf &
                                                "Your Version: " & thisVersion & vbCrLf &
                                                "Latest Version: " & retStr.ToString & vbCrLf &
                                                vbCrLf &
                                                "You may continue to use this version or upgrade to the latest version at no charge. For update details or to download the latest release of TranxTracker, please visit us online at www.contoso.example."
                                End If

                        End Select
                    End If
                End If
            End If

            ' Exit Try skips the database update, but the Finally block still runs, so the failure
            ' message is shown.
            If AVSUpdated = False Then
                BTN_Cancel.Enabled = True
                BTN_Validate.Enabled = True
                Exit Try

            Else

                'PHASE 4: MODIFY APP MODE
                '==========================================
                'THIS WILL UPDATE STARTUP RECORD FOR LATER STARTUP
                '==========================================

                tempCmd.CommandText = "Update Startup Set ValidatedOn = @ValidatedOn" &
                                      " Where ConfigName = 'OpenMode'"
                ' Date.Now.ToString stores the date as text in the current culture's format. The
                ' parameter is added to a command created on each click, so it is added only once
                ' per command.
                tempCmd.Parameters.AddWithValue("@ValidatedOn", Date.Now.ToString)
                tempCmd.ExecuteNonQuery()

                Start.isAppEval = False
                ' Start is shown before this form closes, so when FormClosing runs more than one
                ' form is open and the application keeps running.
                Start.Show()
                Me.Close()

            End If


        Catch ex As Exception
            ' An exception from any stage or from the update replaces whatever message was built
            ' so far.
            StatusMsg = ex.Message.ToString

        Finally
            LBL_Status.Text = ""
            tempCmd.Dispose()
            ' Runs on every path, including success after Me.Close, so the user always sees the
            ' final status message.
            MessageBox.Show(StatusMsg, "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
