Imports TranxTracker_v2._01.My

Public Class StartupTests
    Inherits ProgramTest

    <Test>
    Public Sub FirstStartBindsThisMachineAndLaterStartsSkipTheAgreement()
        Dim eula As Reg_EULA = MyProject.Forms.Reg_EULA
        eula.Show()
        Assert.IsTrue(eula.Visible)
        ' The Continue button starts disabled, and checking the acknowledgement box is what
        ' enables it.
        Assert.IsFalse(eula.BTN_Continue.Enabled)
        eula.CB_Acknowledge.Checked = True
        Assert.IsTrue(eula.BTN_Continue.Enabled)

        Click(eula.BTN_Continue)
        Pump(Function() eula.IsDisposed)
        Assert.IsTrue(IsOpen(Of Reg_License)())
        ' After Continue, the 'OpenMode' row of Startup no longer has 'Undefined' as its HostCPU
        ' and stores IsEULAok as the text "True".
        Assert.AreNotEqual("Undefined", Scalar("SELECT HostCPU From Startup Where ConfigName = 'OpenMode'"))
        Assert.AreEqual("True", Scalar("SELECT IsEULAok From Startup Where ConfigName = 'OpenMode'"))
        Assert.IsTrue(MySettings.Default.IsFirstRun)

        ' Setting a My.Forms default instance to Nothing disposes it, so the check below only
        ' passes if the second start opens a new license window.
        MyProject.Forms.Reg_License = Nothing
        Dim again As Reg_EULA = MyProject.Forms.Reg_EULA
        again.Show()
        ' This time the box is never checked, so the recorded acceptance alone must carry the
        ' agreement form on to the license window.
        Pump(Function() again.IsDisposed)
        Assert.IsTrue(IsOpen(Of Reg_License)())
    End Sub

    <Test>
    Public Sub AnInstallBoundToAnotherCpuIsRefused()
        ' This update has no Where clause, so every Startup row gets a foreign CPU along with an
        ' accepted agreement.
        Exec("Update Startup Set HostCPU = 'ANOTHER-CPU', IsEULAok = 'True'")
        Dim eula As Reg_EULA = MyProject.Forms.Reg_EULA
        eula.Show()
        Pump(Function() eula.IsDisposed)
        Assert.IsTrue(Shown("registered to another CPU"))
        Assert.IsFalse(IsOpen(Of Reg_License)())
    End Sub

    ''' <summary>
    ''' As a user starts it: the application framework opens the agreement, and Cancel on the last
    ''' window ends the program instead of closing it again and again.
    ''' </summary>
    <Test>
    Public Sub TheProgramOpensOnTheAgreementAndEndsWhenItCloses()
        Anchor.Dispose()
        Dim seen As Boolean = False
        ' Run blocks until the program ends, so a 100 ms timer polls from inside its message loop
        ' until the agreement is visible.
        Dim canceller As New Timer With {.Interval = 100}
        AddHandler canceller.Tick, Sub()
                                       Dim eula As Reg_EULA = Application.OpenForms.OfType(Of Reg_EULA).FirstOrDefault()
                                       If eula IsNot Nothing AndAlso eula.Visible Then
                                           seen = True
                                           ' The timer stops before the click so that Cancel is
                                           ' pressed exactly once.
                                           canceller.Stop()
                                           Click(eula.BTN_Cancel)
                                       End If
                                   End Sub
        canceller.Start()
        ' Returning from Run at all shows that one Cancel ended the program.
        MyProject.Application.Run(New String() {})
        Assert.IsTrue(seen)
        Assert.AreEqual(0, Application.OpenForms.OfType(Of Reg_EULA).Count())
    End Sub
End Class
