' Gatekeeps startup with a license-agreement screen backed by the StartUp table in a local SQL CE
' database. Load reads the registered host CPU and the accepted flag from the 'OpenMode' row and
' compares the CPU with the one WMI reports. It then either closes itself, hands over to
' Reg_License, or shows the agreement. Continue writes the current CPU and the accepted flag back
' through the connection Load opened, so it relies on Load having succeeded. Closing the last open
' form ends the application.
Imports System.Data.SqlServerCe
Imports System.Management
Public Class Reg_EULA
    ''' <summary>
    ''' Opened in Load and kept open for the form's life so Continue can reuse it; closed and
    ''' disposed in FormClosing.
    ''' </summary>
    Dim temp_conn As New SqlCeConnection("DataSource = |DataDirectory|\TranxTracker_DATA.sdf; password = YOUR_DB_PASSWORD")
    ''' <summary>
    ''' Fallback used when WMI yields no usable processor ID; Continue stores whatever value this
    ''' holds when it runs.
    ''' </summary>
    Dim thisCPU As String = "9876543210123456"
    ''' <summary>
    ''' Set by Load when the form should close instead of becoming visible.
    ''' </summary>
    Dim ToBeClosed As Boolean = False

    Private Sub Reg_EULA_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            temp_conn.Close()
            temp_conn.Dispose()
        Catch ex As Exception
            ' do nothing
        Finally
            ' Exits only when this is the last open form; after Continue shows Reg_License the
            ' count is 2, so the application keeps running.
            If Application.OpenForms.Count <= 1 AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then Application.Exit()
        End Try
    End Sub

    Private Sub Reg_EULA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Kept hidden until the checks below decide the form should actually be shown.
        Me.Visible = False
        Dim temp_cmd As New SqlCeCommand
        Dim error_condition As Boolean = False
        Dim disallowDueToOtherCPU As Boolean = False
        Dim EULA_ISOK As Boolean = False

        BTN_Continue.Enabled = False
        BTN_Cancel.Enabled = True
        CB_Acknowledge.Checked = False
        CB_Acknowledge.Select()

        Dim tempCommand As String = ""

        Try

            temp_conn.Open()
            temp_cmd.Connection = temp_conn

            ' get StartUp details
            ' ..... first, see which CPU the registered key is installed on
            temp_cmd.CommandText = "SELECT HostCPU From StartUp Where ConfigName = 'OpenMode'"
            tempCommand = CType(temp_cmd.ExecuteScalar, String)

            temp_cmd.CommandText = "SELECT IsEULAok From StartUp Where ConfigName = 'OpenMode'"
            ' A DBNull value cannot be cast to Boolean, so it throws and is reported as a database
            ' error.
            EULA_ISOK = CType(temp_cmd.ExecuteScalar, Boolean)
            error_condition = False
        Catch ex As Exception
            error_condition = True
        Finally
            temp_cmd.Dispose()
        End Try

        If error_condition = True Then

            MessageBox.Show("TranxTracker encountered an error while attempting to connect to its backend database. Should this problem persist, please reinstall TranxTracker.", "TranxTracker Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ToBeClosed = True
            GoTo closing_time
        End If
        ' configure system

        thisCPU = "9876543210123456"
        Try
            Dim mosprocessors As New ManagementObjectSearcher("Select ProcessorId From Win32_Processor")
            Dim moccpu As ManagementObjectCollection
            moccpu = mosprocessors.Get
            ' Takes the first processor with a real ID, skipping empty or "Not Applicable" values;
            ' if none qualify, the fallback stays.
            For Each otheritem As ManagementObject In moccpu
                If otheritem("ProcessorID") IsNot Nothing AndAlso otheritem("ProcessorID").ToString <> "" AndAlso otheritem("ProcessorID").ToString <> "Not Applicable" Then
                    thisCPU = otheritem("ProcessorID").ToString
                    Exit For
                End If
            Next
        Catch ex As Exception
            thisCPU = "9876543210123456"
        End Try

        ' "Undefined" means no CPU is registered yet, so any machine passes; any other stored
        ' value must equal thisCPU exactly.
        If tempCommand = "Undefined" Then
            disallowDueToOtherCPU = False
        ElseIf tempCommand <> thisCPU Then
            disallowDueToOtherCPU = True
        End If
        If disallowDueToOtherCPU = True Then
            MessageBox.Show("This installation of TranxTracker appears to be registered to another CPU. If you feel that you've received this message in error, please restart TranxTracker. Otherwise, please run Setup to install TranxTracker on this machine.", "TranxTracker Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ToBeClosed = True
            GoTo closing_time
        End If

        ' The agreement was already accepted, so the form skips the agreement and goes straight to
        ' Reg_License.
        If EULA_ISOK = True Then
            Reg_License.Show()
            ToBeClosed = True
            GoTo closing_time
        End If

closing_time:

        If ToBeClosed Then
            ' Queued with BeginInvoke so the close runs after Load returns rather than inside it.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        Else
            Me.Visible = True
        End If

    End Sub

    Private Sub CB_Acknowledge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Acknowledge.CheckedChanged
        ' Continue is usable only while the acknowledgement box is ticked.
        If CB_Acknowledge.Checked = True Then
            BTN_Continue.Enabled = True
        Else
            BTN_Continue.Enabled = False
        End If
    End Sub

    Private Sub BTN_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Cancel.Click
        Me.Close()
    End Sub

    Private Sub BTN_Continue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Continue.Click
        Dim temp_cmd As New SqlCeCommand

        Try

            temp_cmd.Connection = temp_conn
            ' Binds the agreement to this machine's CPU, so later Loads on a different CPU are
            ' rejected.
            temp_cmd.CommandText = "Update StartUp Set HostCPU = @HostCPU, IsEULAok = 'True' Where ConfigName = 'OpenMode'"
            temp_cmd.Parameters.AddWithValue("@HostCPU", thisCPU)
            temp_cmd.ExecuteNonQuery()

            ' Saved immediately so the flag persists even if the application exits next.
            My.Settings.IsFirstRun = True
            My.Settings.Save()

            ' show the registration form
            Reg_License.Show()
            ' Reg_License is shown first so FormClosing sees two open forms and does not exit the
            ' application.
            Me.Close()

        Catch ex As Exception

        Finally
            temp_cmd.Dispose()
        End Try
    End Sub
End Class
