Imports TranxTracker_v2._01.My

Public Class UsersGuideTests
    Inherits ProgramTest

    <Test>
    Public Sub TheGuidePagesThroughATopicAndHidesPagingOnASinglePage()
        Dim guide As UsersGuide = MyProject.Forms.UsersGuide
        guide.Show()
        ' The first topic has ten pages, and the group box caption ends with the page counter.
        StringAssert.EndsWith("Page 1 of 10", guide.GroupBox1.Text)
        Assert.IsFalse(guide.LNK_Previous.Enabled)
        ' Nine Next clicks go from page 1 to page 10, where Next becomes disabled.
        For i As Integer = 1 To 9
            ClickLink(guide.LNK_Next)
        Next
        StringAssert.EndsWith("Page 10 of 10", guide.GroupBox1.Text)
        Assert.IsFalse(guide.LNK_Next.Enabled)
        For i As Integer = 1 To 9
            ClickLink(guide.LNK_Previous)
        Next
        StringAssert.EndsWith("Page 1 of 10", guide.GroupBox1.Text)

        ' The topic at index 3 has a single page, so its paging links are hidden rather than just
        ' disabled.
        guide.DDL_CurTopic.SelectedIndex = 3
        Assert.IsFalse(guide.LNK_Next.Visible)
        Assert.IsFalse(guide.LNK_Previous.Visible)
    End Sub
End Class
