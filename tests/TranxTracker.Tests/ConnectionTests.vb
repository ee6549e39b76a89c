Imports TranxTracker_v2._01.My

Public Class ConnectionTests
    Inherits ProgramTest

    <Test>
    Public Sub TestConnectionNeedsANameAndAVersion()
        Dim settings As ConSettings = MyProject.Forms.ConSettings
        settings.Show()
        settings.TB_ConnName.Text = ""
        Click(settings.BTN_TestConn)
        ' An empty name is refused before the version is looked at, so the name is filled only
        ' afterwards to reach the second check.
        ExpectMessage("specify a connection name")
        settings.TB_ConnName.Text = "TranxTracker tests"
        settings.DDL_Implementation.SelectedIndex = -1
        Click(settings.BTN_TestConn)
        ExpectMessage("specify the version of QuickBooks")
        ' Neither refused test may mark the connection as working.
        Assert.IsFalse(MySettings.Default.QBConOK)
    End Sub

    <Test>
    Public Sub TestConnectionWithTheCompanyFileOpenSavesTheSettings()
        Dim settings As ConSettings = MyProject.Forms.ConSettings
        settings.Show()
        StringAssert.StartsWith("TranxTracker ", settings.TB_ConnName.Text)
        settings.TB_ConnName.Text = "TranxTracker tests"
        ' Item 6 of the version list is expected to save release CA, with implementation and
        ' version index both 6.
        settings.DDL_Implementation.SelectedIndex = 6
        Click(settings.BTN_TestConn)
        ExpectMessage("Connection OK!")
        Assert.IsTrue(MySettings.Default.QBConOK)
        Assert.AreEqual("TranxTracker tests", MySettings.Default.QBAppName)
        Assert.AreEqual("CA", MySettings.Default.QBRelease)
        Assert.AreEqual(6, MySettings.Default.QBImplementation)
        Assert.AreEqual(6, MySettings.Default.QBVersionIndex)
        Assert.IsTrue(settings.BTN_Save.Enabled)
    End Sub

    <Test>
    Public Sub TestConnectionWithNoCompanyFileSavesTheFailure()
        ' Set to True first, so the assertion proves that a failed test writes False rather than
        ' leaving the value alone.
        MySettings.Default.QBConOK = True
        OpenCompany(Nothing)
        Dim settings As ConSettings = MyProject.Forms.ConSettings
        settings.Show()
        settings.DDL_Implementation.SelectedIndex = 5
        Click(settings.BTN_TestConn)
        ExpectMessage("prevented TranxTracker from connecting")
        Assert.IsFalse(MySettings.Default.QBConOK)
        Assert.IsFalse(settings.BTN_Save.Enabled)
    End Sub
End Class
