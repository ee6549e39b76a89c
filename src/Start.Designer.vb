<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Start
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MNU_Main = New System.Windows.Forms.MenuStrip()
        Me.MNU_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.MNU_ConSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.MNU_Registration = New System.Windows.Forms.ToolStripMenuItem()
        Me.MNU_Validate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MNU_Deactivate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MNU_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.MNU_UsersGuide = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DDL_Report = New System.Windows.Forms.ComboBox()
        Me.BTN_Edit = New System.Windows.Forms.Button()
        Me.LBL_Start = New System.Windows.Forms.Label()
        Me.LBL_Stop = New System.Windows.Forms.Label()
        Me.PBAR_1 = New System.Windows.Forms.ProgressBar()
        Me.LBL_Status = New System.Windows.Forms.Label()
        Me.DGV_Report = New System.Windows.Forms.DataGridView()
        Me.COL_Series = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Month = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Total = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MNU_Main.SuspendLayout()
        CType(Me.DGV_Report, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MNU_Main
        '
        Me.MNU_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MNU_File, Me.MNU_Help})
        Me.MNU_Main.Location = New System.Drawing.Point(0, 0)
        Me.MNU_Main.Name = "MNU_Main"
        Me.MNU_Main.Size = New System.Drawing.Size(584, 24)
        Me.MNU_Main.TabIndex = 0
        '
        'MNU_File
        '
        Me.MNU_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MNU_ConSettings, Me.MNU_Registration})
        Me.MNU_File.Name = "MNU_File"
        Me.MNU_File.Text = "File"
        '
        'MNU_ConSettings
        '
        Me.MNU_ConSettings.Name = "MNU_ConSettings"
        Me.MNU_ConSettings.Text = "Connection Settings"
        '
        'MNU_Registration
        '
        Me.MNU_Registration.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MNU_Validate, Me.MNU_Deactivate})
        Me.MNU_Registration.Name = "MNU_Registration"
        Me.MNU_Registration.Text = "Registration"
        '
        'MNU_Validate
        '
        Me.MNU_Validate.Name = "MNU_Validate"
        Me.MNU_Validate.Text = "Validate / Check for Updates"
        '
        'MNU_Deactivate
        '
        Me.MNU_Deactivate.Name = "MNU_Deactivate"
        Me.MNU_Deactivate.Text = "Deactivate / Transfer License"
        '
        'MNU_Help
        '
        Me.MNU_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MNU_UsersGuide})
        Me.MNU_Help.Name = "MNU_Help"
        Me.MNU_Help.Text = "Help"
        '
        'MNU_UsersGuide
        '
        Me.MNU_UsersGuide.Name = "MNU_UsersGuide"
        Me.MNU_UsersGuide.Text = "User's Guide"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.Text = "Report:"
        '
        'DDL_Report
        '
        Me.DDL_Report.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DDL_Report.Location = New System.Drawing.Point(60, 35)
        Me.DDL_Report.Name = "DDL_Report"
        Me.DDL_Report.Size = New System.Drawing.Size(260, 21)
        Me.DDL_Report.TabIndex = 1
        '
        'BTN_Edit
        '
        Me.BTN_Edit.Location = New System.Drawing.Point(326, 34)
        Me.BTN_Edit.Name = "BTN_Edit"
        Me.BTN_Edit.Size = New System.Drawing.Size(60, 23)
        Me.BTN_Edit.TabIndex = 2
        Me.BTN_Edit.Text = "Edit"
        Me.BTN_Edit.UseVisualStyleBackColor = True
        '
        'LBL_Start
        '
        Me.LBL_Start.AutoSize = True
        Me.LBL_Start.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LBL_Start.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LBL_Start.Location = New System.Drawing.Point(400, 38)
        Me.LBL_Start.Name = "LBL_Start"
        Me.LBL_Start.Size = New System.Drawing.Size(40, 16)
        Me.LBL_Start.Text = "Start"
        '
        'LBL_Stop
        '
        Me.LBL_Stop.AutoSize = True
        Me.LBL_Stop.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LBL_Stop.Enabled = False
        Me.LBL_Stop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LBL_Stop.Location = New System.Drawing.Point(456, 38)
        Me.LBL_Stop.Name = "LBL_Stop"
        Me.LBL_Stop.Size = New System.Drawing.Size(37, 16)
        Me.LBL_Stop.Text = "Stop"
        '
        'PBAR_1
        '
        Me.PBAR_1.Location = New System.Drawing.Point(12, 66)
        Me.PBAR_1.Name = "PBAR_1"
        Me.PBAR_1.Size = New System.Drawing.Size(560, 12)
        Me.PBAR_1.Visible = False
        '
        'LBL_Status
        '
        Me.LBL_Status.AutoSize = True
        Me.LBL_Status.Location = New System.Drawing.Point(12, 84)
        Me.LBL_Status.Name = "LBL_Status"
        Me.LBL_Status.Size = New System.Drawing.Size(73, 13)
        Me.LBL_Status.Text = "Status: Ready"
        '
        'DGV_Report
        '
        Me.DGV_Report.AllowUserToAddRows = False
        Me.DGV_Report.AllowUserToDeleteRows = False
        Me.DGV_Report.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_Series, Me.COL_Month, Me.COL_Total})
        Me.DGV_Report.Location = New System.Drawing.Point(12, 104)
        Me.DGV_Report.Name = "DGV_Report"
        Me.DGV_Report.ReadOnly = True
        Me.DGV_Report.Size = New System.Drawing.Size(560, 300)
        Me.DGV_Report.TabIndex = 3
        '
        'COL_Series
        '
        Me.COL_Series.HeaderText = "Series"
        Me.COL_Series.Name = "COL_Series"
        Me.COL_Series.Width = 250
        '
        'COL_Month
        '
        Me.COL_Month.HeaderText = "Month"
        Me.COL_Month.Name = "COL_Month"
        '
        'COL_Total
        '
        Me.COL_Total.HeaderText = "Total"
        Me.COL_Total.Name = "COL_Total"
        Me.COL_Total.Width = 150
        '
        'Start
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(584, 416)
        Me.Controls.Add(Me.DGV_Report)
        Me.Controls.Add(Me.LBL_Status)
        Me.Controls.Add(Me.PBAR_1)
        Me.Controls.Add(Me.LBL_Stop)
        Me.Controls.Add(Me.LBL_Start)
        Me.Controls.Add(Me.BTN_Edit)
        Me.Controls.Add(Me.DDL_Report)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MNU_Main)
        Me.MainMenuStrip = Me.MNU_Main
        Me.Name = "Start"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TranxTracker - QuickBooks Desktop Edition"
        Me.MNU_Main.ResumeLayout(False)
        Me.MNU_Main.PerformLayout()
        CType(Me.DGV_Report, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MNU_Main As System.Windows.Forms.MenuStrip
    Friend WithEvents MNU_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MNU_ConSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MNU_Registration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MNU_Validate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MNU_Deactivate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MNU_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MNU_UsersGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DDL_Report As System.Windows.Forms.ComboBox
    Friend WithEvents BTN_Edit As System.Windows.Forms.Button
    Friend WithEvents LBL_Start As System.Windows.Forms.Label
    Friend WithEvents LBL_Stop As System.Windows.Forms.Label
    Friend WithEvents PBAR_1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LBL_Status As System.Windows.Forms.Label
    Friend WithEvents DGV_Report As System.Windows.Forms.DataGridView
    Friend WithEvents COL_Series As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Month As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Total As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
