Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports TranxTracker_v2._01.My

''' <summary>
''' Each test starts the program's parts on a fresh data file made from the shipped schema, with
''' default settings and the sample company file open in the QBFC10 stand-in. Message boxes are
''' recorded in Messages and closed as they appear. A hidden-away window stays open so that a form
''' closing in a test never finds itself the last one.
''' </summary>
Public MustInherit Class ProgramTest
    ''' <summary>
    ''' Three folders above the test output directory; the schema script and the sample company file
    ''' are found under it.
    ''' </summary>
    Protected Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", ".."))
    Protected Shared ReadOnly SampleCompany As String = Path.Combine(Root, "stubs", "Interop.QBFC10", "SampleCompany.xml")
    ''' <summary>
    ''' Filled by Closer_Tick and read by Shown, both under a lock on the list.
    ''' </summary>
    Protected ReadOnly Messages As New List(Of String)
    Protected DataFile As String
    Protected Anchor As Form
    Private WithEvents Closer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Boxes already recorded. A box whose deferred Close has not run yet is seen again on the next
    ''' tick and must not be added twice.
    ''' </summary>
    Private ReadOnly closed As New HashSet(Of Form)

    <SetUp>
    Public Sub StartOnAFreshDataFile()
        ' Components that capture the current synchronization context, such as BackgroundWorker,
        ' then post their events back to this thread, where the DoEvents call in Pump runs them.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim dir As String = Path.Combine(Path.GetTempPath(), "tt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' The SqlServerCe stub resolves |DataDirectory| from this value, so every connection
        ' naming it reaches this test's own folder.
        AppDomain.CurrentDomain.SetData("DataDirectory", dir)
        DataFile = Path.Combine(dir, "TranxTracker_DATA.sdf")
        ' The whole shipped script runs as one command, creating the data file and its schema.
        ' Settings are then reset so that no test inherits another test's values.
        Exec(File.ReadAllText(Path.Combine(Root, "src", "TranxTracker_DATA.sql")))
        MySettings.Default.Reset()
        Messages.Clear()
        OpenCompany(SampleCompany)
        ' Placed off-screen and kept out of the taskbar; it is disposed only in TearDown.
        Anchor = New Form With {.ShowInTaskbar = False, .StartPosition = FormStartPosition.Manual, .Location = New Drawing.Point(-2000, -2000)}
        Anchor.Show()
        ' A Windows Forms timer ticks only while this thread pumps messages. That happens in Pump
        ' and inside the modal loop of a message box being shown.
        Closer = New System.Windows.Forms.Timer With {.Interval = 50}
        Closer.Start()
    End Sub

    <TearDown>
    Public Sub CloseEverything()
        Closer.Stop()
        ' Setting a My.Forms property to Nothing disposes that default instance, so the next test
        ' gets new forms.
        For Each name As String In {"Start", "ReportOptions", "ConSettings", "UsersGuide", "Reg_EULA", "Reg_License", "Reg_ActPanel", "Reg_Validate", "Reg_DeactPanel"}
            CallByName(MyProject.Forms, name, CallType.Set, New Object() {Nothing})
        Next
        Anchor.Dispose()
        MySettings.Default.Reset()
    End Sub

    Private Sub Closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Closer.Tick
        ' Message boxes are recognised by the name of their form type, and their text is read from
        ' its private msgbox_text field.
        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            If closed.Add(box) Then
                SyncLock Messages
                    Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                End SyncLock
                ' Close is posted rather than called, so the box closes after this tick; that ends
                ' its modal loop and lets the program carry on.
                box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
            End If
        Next
    End Sub

    ''' <summary>The company file open in the host; Nothing for none.</summary>
    Protected Shared Sub OpenCompany(ByVal path As String)
        ' Setting the variable to Nothing removes it, which the tests use to mean that no company
        ' file is open.
        Environment.SetEnvironmentVariable("QBFC10_COMPANY_FILE", path)
    End Sub

    ''' <summary>A working connection, as ConSettings saves it.</summary>
    Protected Shared Sub SaveConnection()
        ' Lets tests skip ConSettings. ReportTests applies it in its own SetUp, which NUnit runs
        ' after this class's SetUp.
        MySettings.Default.QBConOK = True
        MySettings.Default.QBAppName = "TranxTracker tests"
        MySettings.Default.QBRelease = "US"
        MySettings.Default.QBImplementation = 7
        MySettings.Default.QBVersionIndex = 5
    End Sub

    ''' <summary>Runs the message loop until the condition holds, for ten seconds at most.</summary>
    Protected Sub Pump(ByVal condition As Func(Of Boolean))
        Dim limit As Date = Date.Now.AddSeconds(30)
        Do Until condition()
            ' The failure message lists every message recorded so far, to show what the program
            ' said instead.
            If Date.Now > limit Then Assert.Fail("Timed out waiting for the program; it said: " & String.Join(" / ", Messages))
            ' DoEvents runs Closer's ticks and any posted callbacks; the short sleep keeps the
            ' loop from spinning.
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Waits until a message containing the text has been shown.</summary>
    Protected Sub ExpectMessage(ByVal text As String)
        Pump(Function() Shown(text))
    End Sub

    Protected Function Shown(ByVal text As String) As Boolean
        SyncLock Messages
            Return Messages.Any(Function(m) m.Contains(text))
        End SyncLock
    End Function

    Protected Shared Function IsOpen(Of T As Form)() As Boolean
        ' Only visible instances count, so a form that is hidden rather than closed reads as not
        ' open.
        Return Application.OpenForms.OfType(Of T).Any(Function(f) f.Visible)
    End Function

    Protected Shared Sub Click(ByVal control As Control)
        ' The protected OnClick raises Click whether or not the control is enabled or visible, so
        ' tests check Enabled separately.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    Protected Shared Sub ClickLink(ByVal link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    Protected Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' Nested containers are searched too; a name that is not found throws on the empty result.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Runs SQL on the data file with its values as @p0, @p1, ….</summary>
    Private Function Run(Of T)(ByVal sql As String, ByVal values() As Object, ByVal execute As Func(Of SqlCeCommand, T)) As T
        ' A new connection is made for each call and closed by Using before the result is
        ' returned, so execute must read everything it needs inside.
        Using conn As New SqlCeConnection("DataSource = " & DataFile), cmd As New SqlCeCommand
            conn.Open()
            cmd.Connection = conn
            cmd.CommandText = sql
            For i As Integer = 0 To values.Length - 1
                ' Parameter names follow the position in values, so the first value is @p0.
                cmd.Parameters.AddWithValue("@p" & i.ToString, values(i))
            Next
            Return execute(cmd)
        End Using
    End Function

    Protected Function Exec(ByVal sql As String, ParamArray values() As Object) As Integer
        Return Run(sql, values, Function(cmd) cmd.ExecuteNonQuery())
    End Function

    Protected Function Scalar(ByVal sql As String) As Object
        ' COUNT comes back as a Long here, which is why the tests compare with 5L and the like.
        Return Run(sql, {}, Function(cmd) cmd.ExecuteScalar())
    End Function

    Protected Function StartupRow() As String
        Return Run("SELECT * From Startup", {},
                   Function(cmd)
                       Dim dr As SqlCeDataReader = cmd.ExecuteReader()
                       ' The result of Read is not checked, so this expects Startup to hold a row.
                       ' Its first seven columns are joined with | so a whole row can be compared
                       ' as one string.
                       dr.Read()
                       Dim row As String = String.Join("|", Enumerable.Range(0, 7).Select(Function(i) dr.Item(i).ToString))
                       dr.Dispose()
                       Return row
                   End Function)
    End Function
End Class
