Imports TranxTracker_v2._01.My

''' <summary>
''' The licence chain against the licence server stand-in, which refuses every key: each path is
''' followed up to that refusal, and the Startup row stays as it was.
''' </summary>
Public Class RegistrationTests
    Inherits ProgramTest

    ''' <summary>
    ''' Thirty-six characters: 32 hex digits and four hyphens, the length the Activate button waits
    ''' for.
    ''' </summary>
    Private Const Key As String = "7F3A9B2C-4D5E-6F70-8192-A3B4C5D6E7F8"
    Private Const KeyRefused As String = "exactly as provided"

    <Test>
    Public Sub ContinueEvaluationOpensStartInEvaluationMode()
        ' On a first run, Evaluate is expected to open Start in evaluation mode together with
        ' UsersGuide.
        MySettings.Default.IsFirstRun = True
        Dim license As Reg_License = MyProject.Forms.Reg_License
        license.Show()
        Click(license.BTN_Evaluate)
        ' Reg_License disposes itself once it has handed over.
        Pump(Function() license.IsDisposed)
        Assert.IsTrue(IsOpen(Of Start)())
        Assert.IsTrue(MyProject.Forms.Start.isAppEval)
        Assert.IsTrue(IsOpen(Of UsersGuide)())
    End Sub

    <Test>
    Public Sub ActivateTakesExactly36CharactersAndTheKeyIsRefused()
        Dim before As String = StartupRow()
        Dim license As Reg_License = MyProject.Forms.Reg_License
        license.Show()
        ' Dropping the first character leaves 35, one short, so the button stays disabled.
        license.TB_ProdKey.Text = Key.Substring(1)
        Assert.IsFalse(license.BTN_Activate.Enabled)
        license.TB_ProdKey.Text = Key
        Assert.IsTrue(license.BTN_Activate.Enabled)

        Dim calls As Integer = LicenceServer.Refused()
        Click(license.BTN_Activate)
        ExpectMessage(KeyRefused)
        Assert.Greater(LicenceServer.Refused(), calls)
        Assert.IsTrue(license.Visible)
        Assert.IsFalse(IsOpen(Of Start)())
        ' A refused key must leave the stored Startup row exactly as it was.
        Assert.AreEqual(before, StartupRow())
    End Sub

    <Test>
    Public Sub AKeyWithAScreenedWordIsRefusedBeforeAnyCall()
        Dim license As Reg_License = MyProject.Forms.Reg_License
        license.Show()
        ' Replacing the first six characters with the six-letter word keeps 36 characters, so only
        ' the word screening can stop the key. The unchanged count shows that no call was made.
        license.TB_ProdKey.Text = "select" & Key.Substring(6)
        Dim calls As Integer = LicenceServer.Refused()
        Click(license.BTN_Activate)
        ExpectMessage(KeyRefused)
        Assert.AreEqual(calls, LicenceServer.Refused())
    End Sub

    <Test>
    Public Sub WithoutTheServerAnInternetConnectionIsAskedFor()
        LicenceServer.Stop()
        Try
            Dim license As Reg_License = MyProject.Forms.Reg_License
            license.Show()
            license.TB_ProdKey.Text = Key
            Click(license.BTN_Activate)
            ExpectMessage("internet connection is required")
            Assert.IsTrue(license.BTN_Activate.Enabled)
        Finally
            LicenceServer.Start()
        End Try
    End Sub

    <TestCase("Update Startup Set IsDisabled = 'TRUE'", 0, GetType(Reg_ActPanel))>
    <TestCase("Update Startup Set IsKEYok = 'TRUE', LicenseKey = @p1, ValidatedOn = @p0", 0, GetType(Start))>
    <TestCase("Update Startup Set IsKEYok = 'TRUE', LicenseKey = @p1, ValidatedOn = @p0", 60, GetType(Reg_Validate))>
    Public Sub TheStoredStateRoutesTheStart(ByVal update As String, ByVal daysSinceValidation As Integer, ByVal opened As Type)
        ' @p0 is the validation date that many days back and @p1 is the key; the first case uses
        ' neither.
        Exec(update, Date.Now.AddDays(-daysSinceValidation).ToShortDateString, Key)
        Dim license As Reg_License = MyProject.Forms.Reg_License
        license.Show()
        ' On load, Reg_License routes by the stored state and disposes itself. A disabled row
        ' opens Reg_ActPanel, a validation from today opens Start, and one 60 days old opens
        ' Reg_Validate.
        Pump(Function() license.IsDisposed)
        Assert.IsTrue(Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType() Is opened AndAlso f.Visible))
        If opened Is GetType(Start) Then Assert.IsFalse(MyProject.Forms.Start.isAppEval)
    End Sub

    ''' <summary>
    ''' Reactivate (Reg_ActPanel), validate (Reg_Validate) and deactivate (Reg_DeactPanel) load
    ''' the stored key and run the chain up to the refusal.
    ''' </summary>
    <TestCase("Reg_ActPanel", "BTN_Activate")>
    <TestCase("Reg_Validate", "BTN_Validate")>
    <TestCase("Reg_DeactPanel", "BTN_Deactivate")>
    Public Sub TheStoredKeyIsRefused(ByVal formName As String, ByVal buttonName As String)
        ' Only the key and its flag are stored, so each panel must load the key from the row
        ' itself.
        Exec("Update Startup Set IsKEYok = 'TRUE', LicenseKey = @p0", Key)
        Dim before As String = StartupRow()
        MyProject.Forms.Start.Show()
        ' Gets the My.Forms default instance named by the test case.
        Dim panel As Form = CType(CallByName(MyProject.Forms, formName, CallType.Get), Form)
        panel.Show()
        Assert.AreEqual(Key, Find(Of TextBox)(panel, "TB_ProdKey").Text)

        Dim calls As Integer = LicenceServer.Refused()
        Click(Find(Of Button)(panel, buttonName))
        ExpectMessage(KeyRefused)
        Assert.Greater(LicenceServer.Refused(), calls)
        Assert.IsTrue(panel.Visible)
        ' After the refusal the button is enabled again for another try.
        Assert.IsTrue(Find(Of Button)(panel, buttonName).Enabled)
        Assert.AreEqual(before, StartupRow())
    End Sub
End Class
