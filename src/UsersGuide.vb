''' <summary>
''' Shows a paged help viewer. The dropdown picks a topic; topic indexes 0 to 5 have content. Two
''' link labels step forward and back through the pages of the first three topics, and each page
''' sets a picture, a block of paragraphs in TextBox1 and a caption on GroupBox1. The only
''' navigation state is the zero-based page number kept as text in LBL_CurPage: the topic handler
''' resets it to 0, and the Next and Previous handlers parse it, move it by one and write it back
''' only after a page has been drawn. Each handler first enables and shows both links, then the page
''' it draws disables or hides them at the topic's edges. Closing the form records that the first
''' run is over and ends the application when no other form is left open.
''' </summary>
Public Class UsersGuide

#Region "QUICKBOOKS APP SPECIFIC SUBS AND FUNCTIONS"

    ''' <summary>
    ''' Runs on every close of this form, whatever the reason, so the first-run flag is cleared even
    ''' if the user closes the guide without paging through it. Save persists the change so the next
    ''' launch reads IsFirstRun as False; the assignment only compiles because the setting is
    ''' user-scoped, as application-scoped settings are read-only at run time.
    ''' </summary>
    Private Sub UsersGuide_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.IsFirstRun = False
        My.Settings.Save()

        ' While FormClosing runs, this form is still counted in Application.OpenForms, so a count
        ' of 1 means it is the last form open. The CloseReason test skips the call when the close
        ' was itself started by Application.Exit, so Exit is not requested a second time while the
        ' application is already shutting down.
        If Application.OpenForms.Count <= 1 AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then
            'If no remaining open forms, close the application
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Setting SelectedIndex to 0 raises SelectedIndexChanged whenever the index actually changes,
    ''' and that handler draws the first page of the first topic. Nothing on this form draws a page
    ''' in any other way at load.
    ''' </summary>
    Private Sub UsersGuide_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        DDL_CurTopic.SelectedIndex = 0
        ' The dropdown is selected first and PictureBox1 second, so when both calls take effect
        ' the later one decides which control ends up with focus.
        DDL_CurTopic.Select()
        PictureBox1.Select()
    End Sub

    ''' <summary>
    ''' Draws page 0 of the newly chosen topic. Indexes 0, 1 and 2 open paged walkthroughs with 10,
    ''' 3 and 2 pages, the later pages being drawn by the link handlers. Indexes 3, 4 and 5 are
    ''' single pages with both links hidden. Any other index, including -1 when nothing is selected,
    ''' hides the links and leaves before the text box is filled.
    ''' </summary>
    Private Sub DDL_CurTopic_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDL_CurTopic.SelectedIndexChanged
        ' Any exception raised while drawing ends the handler through the empty Catch, and the
        ' controls already updated before it stay as they are.
        Try
            TextBox1.Clear()
            ' Resetting the counter ties the Next and Previous handlers to the new topic. They
            ' read this label as the page within whichever topic is now selected, so a value left
            ' over from the last topic would make Next jump into the middle of this one.
            LBL_CurPage.Text = "0"
            ' Each page is built from paragraphs. The leading AppendLine("") leaves the first line
            ' empty, and every later AppendLine adds its own line break after the vbCrLf already
            ' in the text, which puts a blank line between paragraphs.
            Dim sb As New System.Text.StringBuilder
            ' Layout and link state are reset to defaults before the Select Case. Each page then
            ' sets only what differs from them: Zoom for the wide images, a disabled link on a
            ' topic's first or last page, or hidden links for single-page topics.
            PictureBox1.BackgroundImageLayout = ImageLayout.Center
            LNK_Next.Enabled = True
            LNK_Previous.Enabled = True
            LNK_Next.Visible = True
            LNK_Previous.Visible = True

            ' The index is compared as text, so each Case label is the string form of an index. A
            ' new topic needs a matching string Case here and in both link handlers.
            Select Case DDL_CurTopic.SelectedIndex.ToString
                Case "0"
                    PictureBox1.BackgroundImage = My.Resources.HelpImg00
                    sb.AppendLine("")
                    sb.AppendLine("Welcome to TranxTracker!" + vbCrLf)
                    sb.AppendLine("In this step-by-step tutorial, we'll walk you through connecting to QuickBooks and building your first custom report." + vbCrLf)
                    sb.AppendLine("Before we get started, please open a Company File in QuickBooks.  Once your Company File is open, acknowledge any dialog boxes or reminders QuickBooks may have displayed." + vbCrLf)
                    sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                    ' Each caption's page count is written by hand. It must agree with the number
                    ' of pages the Next handler lists for the topic, which is 10 for this one.
                    GroupBox1.Text = "Getting Started - Page 1 of 10"
                    ' Page 0 is the first page of every paged topic, so Previous is disabled. Next
                    ' stays enabled because this topic has more pages in the Next handler.
                    LNK_Previous.Enabled = False
                Case "1"
                    PictureBox1.BackgroundImage = My.Resources.HelpImg10
                    sb.AppendLine("")
                    sb.AppendLine("There is no limit to the number of reports you can build using TranxTracker, and each report you build is automatically added to your report lineup for future use." + vbCrLf)
                    sb.AppendLine("New reports can be added at will by clicking Add New in the My Reports list." + vbCrLf)
                    sb.AppendLine("Click the Start button to run the selected report against the currently open Company File." + vbCrLf)
                    sb.AppendLine("Click the Edit button to modify or discard the selected report." + vbCrLf)
                    sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                    ' Caption says 3 pages, matching pages 0 to 2 of this topic across the three
                    ' handlers.
                    GroupBox1.Text = "Report Construction - Page 1 of 3"
                    LNK_Previous.Enabled = False
                Case "2"
                    PictureBox1.BackgroundImage = My.Resources.HelpImg20
                    ' Zoom scales this image to fit the picture box instead of centring it at its
                    ' own size. Because the layout was reset to Center above, only pages that set
                    ' Zoom themselves get it.
                    PictureBox1.BackgroundImageLayout = ImageLayout.Zoom
                    sb.AppendLine("")
                    sb.AppendLine("TranxTracker's interactive report surface is comprised of a primary report and a series of secondary reports." + vbCrLf)
                    sb.AppendLine("The primary report plots each enabled series as a separate trendline.  Each series is broken down by monthly totals called datapoints." + vbCrLf)
                    sb.AppendLine("Move your mouse over a datapoint for summary detail or click any datapoint to redraw secondary reports with relevant detail.  Click a series name in the legend to redraw the selected series as a column chart; this will make selection easier when datapoints are grouped close together." + vbCrLf)
                    sb.AppendLine("The secondary report displays a breakdown by day, entity and account for a selected series and timeframe." + vbCrLf)
                    sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                    ' Caption says 2 pages, matching this topic's page 0 here and page 1 in the
                    ' Next handler.
                    GroupBox1.Text = "Report Surface - Page 1 of 2"
                    LNK_Previous.Enabled = False
                Case "3"
                    PictureBox1.BackgroundImage = My.Resources.HelpImg30
                    sb.AppendLine("")
                    sb.AppendLine("Here are five common causes of connection failure along with recommended troubleshooting steps:" + vbCrLf)
                    sb.AppendLine("1. TranxTracker is designed to communicate with a variety of QuickBooks versions (see image to the right) but does not currently support online, Mac or Reckon-branded versions (AU/OZ)." + vbCrLf)
                    sb.AppendLine("2. TranxTracker requires an up-to-date QuickBooks connectivity framework (QBFC 10.0 or later).  Use Add/Remove Programs to determine whether or not QBFC10 is installed on your machine.  If not installed, you can download Intuit's 8mb installer from the following URL:" + vbCrLf)
                    sb.AppendLine("http://www.contoso-software.example/downloads/framework10.zip" + vbCrLf)
                    sb.AppendLine("3. Before processing a connection request from TranxTracker, confirm that a Company File is open in QuickBooks and acknowledge all dialog boxes or reminders QuickBooks may have displayed." + vbCrLf)
                    sb.AppendLine("4. If your QuickBooks user account does not have sufficient privileges to OK a connection request, retry your connection request using a QuickBooks Admin account." + vbCrLf)
                    sb.AppendLine("5. Check your Company File's integrated application settings to confirm that communication is permitted.  To access integrated application settings in QuickBooks, open the Edit/Preferences menu, click Integrated Applications then select the Company Preferences tab." + vbCrLf)
                    sb.AppendLine("Should you continue to experience connection failure after checking the above items, email your error message to support@contoso-software.example. We'll be glad to assist you.")
                    GroupBox1.Text = "Connection Troubleshooting"
                    ' Single-page topics hide both links rather than disabling them, so the user
                    ' cannot page away from this text. The counter was still reset to 0 above, and
                    ' it stays at 0 until another topic is chosen.
                    LNK_Next.Visible = False
                    LNK_Previous.Visible = False
                Case "4"
                    PictureBox1.BackgroundImage = My.Resources.HelpImg40
                    sb.AppendLine("")
                    sb.AppendLine("Unlicensed installations of TranxTracker can be used indefinitely but will render partial report detail until licensed.  User's licenses for TranxTracker are available for purchase at www.contoso-software.example and are delivered electronically in the form of a license key." + vbCrLf)
                    sb.AppendLine("To unlock full report detail, simply enter your license key when TranxTracker is started." + vbCrLf)
                    sb.AppendLine("A user's license is not limited to a specific machine, but can only be active on one machine at a time.  Deactivating a license frees it for use elsewhere (either new or existing installations)." + vbCrLf)
                    sb.AppendLine("Additionally, a license key can be used with future versions of TranxTracker." + vbCrLf)
                    sb.AppendLine("Use the File/Registration menu to check for update availability or to transfer your license key between machines.")
                    GroupBox1.Text = "License Information"
                    LNK_Next.Visible = False
                    LNK_Previous.Visible = False
                Case "5"
                    PictureBox1.BackgroundImage = My.Resources.HelpImg50
                    sb.AppendLine("")
                    sb.AppendLine("Feel free to contact us anytime at support@contoso-software.example.  We value your feedback and won't send you a bill for tech support." + vbCrLf)
                    sb.AppendLine("Thanks again for choosing Contoso Software for your QuickBooks integration needs." + vbCrLf)
                    sb.AppendLine("Visit us online anytime at www.contoso-software.example for additional information about TranxTracker and other Contoso products.")
                    GroupBox1.Text = "Support and Feedback"
                    LNK_Next.Visible = False
                    LNK_Previous.Visible = False
                ' Exit Sub here skips the assignment to TextBox1, so the box stays empty.
                ' GroupBox1 and PictureBox1 keep the caption and image of the previously shown
                ' page.
                Case Else
                    LNK_Next.Visible = False
                    LNK_Previous.Visible = False
                    Exit Sub
            End Select

            ' The text box is filled once, after the whole page is built, so a Case that exits
            ' early leaves it empty instead of half-written.
            TextBox1.Text = sb.ToString
            sb = Nothing

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Advances one page within the selected topic. The current page is parsed from LBL_CurPage and
    ''' the target page x is one higher. For example, on topic 0 with the label at "3", x is 4: the
    ''' handler shows HelpImg04 with the caption "Page 5 of 10" and writes "4" back to the label.
    ''' Because pages count from 0, every caption here shows x + 1.
    ''' </summary>
    Private Sub LNK_Next_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LNK_Next.LinkClicked
        Try
            ' CInt runs before any control is touched, so if the label text cannot be converted
            ' the Catch ends the handler with nothing on screen changed.
            Dim i As Integer = CInt(LBL_CurPage.Text)
            Dim x As Integer = 0
            x = i + 1
            Dim sb As New System.Text.StringBuilder
            TextBox1.Clear()
            ' Same reset as the topic handler. Moving forward from page 0 re-enables Previous
            ' without the page having to say so.
            PictureBox1.BackgroundImageLayout = ImageLayout.Center
            LNK_Next.Enabled = True
            LNK_Previous.Enabled = True
            LNK_Next.Visible = True
            LNK_Previous.Visible = True

            ' The outer Select picks the topic and the inner one picks the target page. Each inner
            ' block lists only the pages Next can reach, from 1 up to the topic's last page,
            ' because page 0 is drawn by the topic handler and by Previous.
            Select Case DDL_CurTopic.SelectedIndex.ToString
                Case "0"
                    Select Case x.ToString
                        Case "1"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg01
                            sb.AppendLine("")
                            sb.AppendLine("Each time you run a report, TranxTracker will query QuickBooks for records relevant to the report at hand." + vbCrLf)
                            sb.AppendLine("In order to communicate with QuickBooks, TranxTracker (like any other integrated application) requires an approved connection with your QuickBooks Company File." + vbCrLf)
                            sb.AppendLine("To setup a connection, please access Connection Settings from the File menu." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 2 of 10"
                        Case "2"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg02
                            sb.AppendLine("")
                            sb.AppendLine("From the Connection Settings window, please select the QuickBooks version you're using then enter a connection name (any name will do). " + vbCrLf)
                            sb.AppendLine("Next, click the Test Connection button.  TranxTracker will ping the currently open Company File; in response, QuickBooks will open and display a permissions window. " + vbCrLf)
                            sb.AppendLine("If clicking Test Connection resulted in an error, please select the 'Connection Troubleshooting' help topic above.  Otherwise, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 3 of 10"
                        Case "3"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg03
                            ' Page 3 is the one Getting Started page shown zoomed; every other
                            ' page in this topic keeps the Center layout set above.
                            PictureBox1.BackgroundImageLayout = ImageLayout.Zoom
                            sb.AppendLine("")
                            sb.AppendLine("QuickBooks uses a permissions window to ask you whether or not (and to what degree) it is permitted to communicate with a given integrated application." + vbCrLf)
                            sb.AppendLine("Check the second radio button if you wish to be prompted with this permissions window each time TranxTracker runs a report.  Otherwise, check the third radio button (recommended)." + vbCrLf)
                            sb.AppendLine("Leave the final checkbox unchecked, click Continue then acknowledge any subsequent messages." + vbCrLf)
                            sb.AppendLine("When finished, return to TranxTracker and click the Save Settings button." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 4 of 10"
                        Case "4"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg04
                            sb.AppendLine("")
                            sb.AppendLine("Now that we've setup a connection, we're ready to build a new report." + vbCrLf)
                            sb.AppendLine("Click 'Add New' using the My Reports list located in the upper righthand corner of TranxTracker's main window." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 5 of 10"
                        Case "5"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg05
                            sb.AppendLine("")
                            sb.AppendLine("TranxTracker supports thousands of plausible reporting scenarios and automatically stores all assembled reports for your future use." + vbCrLf)
                            sb.AppendLine("In this example, we'll assemble a simple report comparing estimate and invoice totals for a given year." + vbCrLf)
                            sb.AppendLine("First, enter a name for your report using the Report Title field located at the top right of the report construction window.  The report name you choose will be listed in your report lineup and will appear at the top of your report once rendered." + vbCrLf)
                            sb.AppendLine("TranxTracker's filter system enables you to analyze the performance of individual entities, accounts, classes or products/services.  We'll discuss the filter system in detail under the help topic 'Report Construction'." + vbCrLf)
                            sb.AppendLine("In this example, we won't use filters as we're interested strictly in transaction totals." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 6 of 10"
                        Case "6"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg06
                            sb.AppendLine("")
                            sb.AppendLine("TranxTracker groups report results by 'series' for comparative analysis.  For instance, you can compare activities from different customers within a single report by assigning a series to represent each customer." + vbCrLf)
                            sb.AppendLine("In this example, we'll use one series to represent invoice totals and another to represent estimate totals for the same period." + vbCrLf)
                            sb.AppendLine("Under the 'Series 1' tab, enter a name for your series then select a tranaction type and year." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 7 of 10"
                        Case "7"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg07
                            sb.AppendLine("")
                            sb.AppendLine("Now, tab over to 'Series 2' and enter a name for your second series." + vbCrLf)
                            sb.AppendLine("Select a transaction type and period, then check the 'Enabled' checkbox." + vbCrLf)
                            sb.AppendLine("Once satisfied with your selections, click the Save button located at the bottom right of the report construction window (not shown)." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 8 of 10"
                        Case "8"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg08
                            sb.AppendLine("")
                            sb.AppendLine("Now that you've assembled a new report, you're ready to run it against your QuickBooks Company File." + vbCrLf)
                            sb.AppendLine("Locate and select your report using the My Reports list.  Once selected, click Start to run your report." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 9 of 10"
                        Case "9"
                            ' The closing page reuses HelpImg00, the image from page 0.
                            PictureBox1.BackgroundImage = My.Resources.HelpImg00
                            sb.AppendLine("")
                            sb.AppendLine("That's it!" + vbCrLf)
                            sb.AppendLine("TranxTracker will render your report results in an interactive, graphical report surface." + vbCrLf)
                            sb.AppendLine("For a closer look at TranxTracker's report controls and methods, check out the 'Report Surface' help topic above (recommended)." + vbCrLf)
                            sb.AppendLine("You can return to the User's Guide at any time by opening the Help Menu." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 10 of 10"
                            ' Page 9 is topic 0's last page, so Next is disabled here. Disabled
                            ' link labels raise no LinkClicked, so user clicks never push x past 9
                            ' for this topic.
                            LNK_Next.Enabled = False
                        Case Else
                            Exit Sub
                    End Select
                ' Topic 1 has three pages, 0 to 2. Its page 0 (HelpImg10) is drawn by the topic
                ' handler and by Previous, so Next handles only pages 1 and 2.
                Case "1"
                    Select Case x.ToString
                        Case "1"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg12
                            sb.AppendLine("")
                            sb.AppendLine("TranxTracker reports are created, modified or discarded using the report construction window." + vbCrLf)
                            sb.AppendLine("Reports can be run against any type of QuickBooks transaction and can include multiple series for comparative analysis." + vbCrLf)
                            sb.AppendLine("To build a single-series report, assign a transaction type and period of interest under the 'Series 1' tab." + vbCrLf)
                            sb.AppendLine("To build a comparative report, use the additional tabs to analyze up to five different series simultaneously.  Multi-series reports support thousands of possible scenarios and are useful in spotting and analyzing correlative trends." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Report Construction - Page 2 of 3"
                        Case "2"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg13
                            sb.AppendLine("")
                            sb.AppendLine("Filters can be used to restrict any series in your report to an individual account, class, entity, item or any combination thereof." + vbCrLf)
                            sb.AppendLine("Filters provide for a useful way to analyze trends occurring within the same transaction type and period, such as 'top three reports' which plot the performance of different customers, products/services, etc." + vbCrLf)
                            sb.AppendLine("To apply a filter to a given series, first click 'Sync Filters' (not shown).  This will update your filter lists with up-to-date detail from your Company File.  Once your filter lists have been updated, you can change filter settings from 'All' to a more specific selection." + vbCrLf)
                            sb.AppendLine("Filters behave recursively, meaning an entity filter set to a given customer will return all records related to that customer as well as records from any jobs listed under that customer." + vbCrLf)
                            GroupBox1.Text = "Report Construction - Page 3 of 3"
                            ' Page 2 is topic 1's last page, so Next is disabled here.
                            LNK_Next.Enabled = False
                        Case Else
                            Exit Sub
                    End Select
                ' Topic 2 has only two pages, so Next handles page 1 alone and disables itself
                ' there.
                Case "2"
                    Select Case x.ToString
                        Case "1"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg23
                            ' This page is shown zoomed, like page 0 of the same topic.
                            PictureBox1.BackgroundImageLayout = ImageLayout.Zoom
                            sb.AppendLine("")
                            sb.AppendLine("TranxTracker's secondary reports display additional detail relevant to selections made in the primary report." + vbCrLf)
                            sb.AppendLine("The 'By Day' report plots daily activity for the selected series and timeframe." + vbCrLf)
                            sb.AppendLine("The 'By Entity' report uses a pie chart to rank entities active in the selected series and timeframe.  An entity may be a customer, vendor, or employee depending upon transaction type(s) used in your report." + vbCrLf)
                            sb.AppendLine("The 'By Account' report is identical to the entity report but breaks activities down by QuickBooks account." + vbCrLf)
                            sb.AppendLine("The 'Data Source' tab allows you to review, search and export the QuickBooks records used to generate your primary report." + vbCrLf)
                            sb.AppendLine("The graphs used in the secondary report are interactive; clicking a column or pie segment will display additional detail.")
                            GroupBox1.Text = "Report Surface - Page 2 of 2"
                            LNK_Next.Enabled = False
                        Case Else
                            Exit Sub
                    End Select
                ' Topics 3 to 5 hide both links when selected, so clicks cannot reach this branch
                ' for them. It covers indexes with no paged content, hides the links again and
                ' leaves the counter alone.
                Case Else
                    LNK_Next.Visible = False
                    LNK_Previous.Visible = False
                    Exit Sub
            End Select

            ' The counter is written only here, after a page has matched. Any Exit Sub above keeps
            ' the old page number, so a later click still starts from the last page actually
            ' shown.
            LBL_CurPage.Text = x.ToString
            ' The text is filled after the counter is written, so the label and the displayed page
            ' change together on the success path.
            TextBox1.Text = sb.ToString
            sb = Nothing

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Steps back one page: x is the label's page minus one. For example, on topic 1 with the label
    ''' at "2", x is 1: the handler redraws HelpImg12 with "Page 2 of 3" and writes "1" to the
    ''' label. The inner blocks cover page 0 up to one less than each topic's last page, since
    ''' moving back can never land on a last page.
    ''' </summary>
    Private Sub LNK_Previous_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LNK_Previous.LinkClicked
        Try
            ' As in the Next handler, the conversion happens before any control changes, so
            ' unreadable label text leaves the page untouched.
            Dim i As Integer = CInt(LBL_CurPage.Text)
            Dim x As Integer = 0
            x = i - 1
            Dim sb As New System.Text.StringBuilder
            TextBox1.Clear()
            ' Both links are re-enabled here, so stepping back from a last page turns Next on
            ' again.
            PictureBox1.BackgroundImageLayout = ImageLayout.Center
            LNK_Next.Enabled = True
            LNK_Previous.Enabled = True
            LNK_Next.Visible = True
            LNK_Previous.Visible = True

            ' The topics and the string-matched page Cases mirror the Next handler. Page text is
            ' written out separately in each handler, so a wording change has to be made in every
            ' place that page is drawn.
            Select Case DDL_CurTopic.SelectedIndex.ToString
                Case "0"
                    Select Case x.ToString
                        Case "0"
                            ' Page 0 repeats what the topic handler draws for topic 0, including
                            ' disabling Previous, so returning to the start looks the same as
                            ' choosing the topic again.
                            PictureBox1.BackgroundImage = My.Resources.HelpImg00
                            sb.AppendLine("")
                            sb.AppendLine("Welcome to TranxTracker!" + vbCrLf)
                            sb.AppendLine("In this step-by-step tutorial, we'll walk you through connecting to QuickBooks and building your first custom report." + vbCrLf)
                            sb.AppendLine("Before we get started, please open a Company File in QuickBooks.  Once your Company File is open, acknowledge any dialog boxes or reminders QuickBooks may have displayed." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 1 of 10"
                            LNK_Previous.Enabled = False
                        Case "1"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg01
                            sb.AppendLine("")
                            sb.AppendLine("Each time you run a report, TranxTracker will query QuickBooks for records relevant to the report at hand." + vbCrLf)
                            sb.AppendLine("In order to communicate with QuickBooks, TranxTracker (like any other integrated application) requires an approved connection with your QuickBooks Company File." + vbCrLf)
                            sb.AppendLine("To setup a connection, please access Connection Settings from the File menu." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 2 of 10"
                        Case "2"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg02
                            sb.AppendLine("")
                            sb.AppendLine("From the Connection Settings window, please select the QuickBooks version you're using then enter a connection name (any name will do). " + vbCrLf)
                            sb.AppendLine("Next, click the Test Connection button.  TranxTracker will ping the currently open Company File; in response, QuickBooks will open and display a permissions window. " + vbCrLf)
                            sb.AppendLine("If clicking Test Connection resulted in an error, please select the 'Connection Troubleshooting' help topic above.  Otherwise, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 3 of 10"
                        Case "3"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg03
                            ' Zoom is set again because the layout was reset to Center above; this
                            ' is the same zoomed page 3 the Next handler shows.
                            PictureBox1.BackgroundImageLayout = ImageLayout.Zoom
                            sb.AppendLine("")
                            sb.AppendLine("QuickBooks uses a permissions window to ask you whether or not (and to what degree) it is permitted to communicate with a given integrated application." + vbCrLf)
                            sb.AppendLine("Check the second radio button if you wish to be prompted with this permissions window each time TranxTracker runs a report.  Otherwise, check the third radio button (recommended)." + vbCrLf)
                            sb.AppendLine("Leave the final checkbox unchecked, click Continue then acknowledge any subsequent messages." + vbCrLf)
                            sb.AppendLine("When finished, return to TranxTracker and click the Save Settings button." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 4 of 10"
                        Case "4"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg04
                            sb.AppendLine("")
                            sb.AppendLine("Now that we've setup a connection, we're ready to build a new report." + vbCrLf)
                            sb.AppendLine("Click 'Add New' using the My Reports list located in the upper righthand corner of TranxTracker's main window." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 5 of 10"
                        Case "5"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg05
                            sb.AppendLine("")
                            sb.AppendLine("TranxTracker supports thousands of plausible reporting scenarios and automatically stores all assembled reports for your future use." + vbCrLf)
                            sb.AppendLine("In this example, we'll assemble a simple report comparing estimate and invoice totals for a given year." + vbCrLf)
                            sb.AppendLine("First, enter a name for your report using the Report Title field located at the top right of the report construction window.  The report name you choose will be listed in your report lineup and will appear at the top of your report once rendered." + vbCrLf)
                            sb.AppendLine("TranxTracker's filter system enables you to analyze the performance of individual entities, accounts, classes or products/services.  We'll discuss the filter system in detail under the help topic 'Report Construction'." + vbCrLf)
                            sb.AppendLine("In this example, we won't use filters as we're interested strictly in transaction totals." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 6 of 10"
                        Case "6"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg06
                            sb.AppendLine("")
                            sb.AppendLine("TranxTracker groups report results by 'series' for comparative analysis.  For instance, you can compare activities from different customers within a single report by assigning a series to represent each customer." + vbCrLf)
                            sb.AppendLine("In this example, we'll use one series to represent invoice totals and another to represent estimate totals for the same period." + vbCrLf)
                            sb.AppendLine("Under the 'Series 1' tab, enter a name for your series then select a tranaction type and year." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 7 of 10"
                        Case "7"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg07
                            sb.AppendLine("")
                            sb.AppendLine("Now, tab over to 'Series 2' and enter a name for your second series." + vbCrLf)
                            sb.AppendLine("Select a transaction type and period, then check the 'Enabled' checkbox." + vbCrLf)
                            sb.AppendLine("Once satisfied with your selections, click the Save button located at the bottom right of the report construction window (not shown)." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 8 of 10"
                        Case "8"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg08
                            sb.AppendLine("")
                            sb.AppendLine("Now that you've assembled a new report, you're ready to select and run it using your report lineup." + vbCrLf)
                            sb.AppendLine("First, confirm that your Company File is still open in QuickBooks then select your report using the My Reports list.  Once selected, click Start to run your report." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Getting Started - Page 9 of 10"
                        ' x at 9 or above, or below 0, matches nothing here. The handler then
                        ' exits before the counter is written, so the label keeps its value.
                        Case Else
                            Exit Sub
                    End Select
                ' Topic 1: Previous reaches pages 0 and 1. Page 0 disables Previous because
                ' nothing comes before it.
                Case "1"
                    Select Case x.ToString
                        Case "0"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg10
                            sb.AppendLine("")
                            sb.AppendLine("There is no limit to the number of reports you can build using TranxTracker, and each report you build is automatically added to your report lineup for future use." + vbCrLf)
                            sb.AppendLine("New reports can be added at will by clicking Add New in the My Reports list." + vbCrLf)
                            sb.AppendLine("Click the Start button to run the selected report against the currently open Company File." + vbCrLf)
                            sb.AppendLine("Click the Edit button to modify or discard the selected report." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Report Construction - Page 1 of 3"
                            ' Disabled Previous raises no further clicks on page 0, so x does not
                            ' reach -1 from user clicks.
                            LNK_Previous.Enabled = False
                        Case "1"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg12
                            sb.AppendLine("")
                            sb.AppendLine("TranxTracker reports are created, modified or discarded using the report construction window." + vbCrLf)
                            sb.AppendLine("Reports can be run against any type of QuickBooks transaction and can include multiple series for comparative analysis." + vbCrLf)
                            sb.AppendLine("To build a single-series report, assign a transaction type and period of interest under the 'Series 1' tab." + vbCrLf)
                            sb.AppendLine("To build a comparative report, use the additional tabs to analyze up to five different series simultaneously.  Multi-series reports support thousands of possible scenarios and are useful in spotting and analyzing correlative trends." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Report Construction - Page 2 of 3"
                        Case Else
                            Exit Sub
                    End Select
                ' Topic 2: only page 0 can be reached backwards. It restores Zoom and disables
                ' Previous, as the topic handler does for the same page.
                Case "2"
                    Select Case x.ToString
                        Case "0"
                            PictureBox1.BackgroundImage = My.Resources.HelpImg20
                            PictureBox1.BackgroundImageLayout = ImageLayout.Zoom
                            sb.AppendLine("")
                            sb.AppendLine("TranxTracker's interactive report surface is comprised of a primary report and a series of secondary reports." + vbCrLf)
                            sb.AppendLine("The primary report plots each enabled series as a separate trendline.  Each series is broken down by monthly totals called datapoints." + vbCrLf)
                            sb.AppendLine("Move your mouse over a datapoint for summary detail or click any datapoint to redraw secondary reports with relevant detail.  Click a series name in the legend to redraw the selected series as a column chart; this will make selection easier when datapoints are grouped close together." + vbCrLf)
                            sb.AppendLine("The secondary report displays a breakdown by day, entity and account for a selected series and timeframe." + vbCrLf)
                            sb.AppendLine("When ready, please click Next Page below." + vbCrLf)
                            GroupBox1.Text = "Report Surface - Page 1 of 2"
                            LNK_Previous.Enabled = False
                        Case Else
                            Exit Sub
                    End Select
                ' Reached only for indexes without paged content. The links are hidden and the
                ' counter is not changed.
                Case Else
                    LNK_Next.Visible = False
                    LNK_Previous.Visible = False
                    Exit Sub
            End Select

            ' As in the Next handler, the label changes only after a page has matched. For
            ' example, an x of -1 would reach Case Else and leave the counter unchanged.
            LBL_CurPage.Text = x.ToString
            ' The page text is copied into the text box by ToString before sb is released on the
            ' next line.
            TextBox1.Text = sb.ToString
            sb = Nothing

        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
