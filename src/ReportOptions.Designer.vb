<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportOptions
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TB_Title = New System.Windows.Forms.TextBox()
        Me.TAB_Series = New System.Windows.Forms.TabControl()
        Me.BTN_Save = New System.Windows.Forms.Button()
        Me.BTN_Sync = New System.Windows.Forms.Button()
        Me.BTN_Discard = New System.Windows.Forms.Button()
        Me.PBAR1 = New System.Windows.Forms.ProgressBar()
        Me.LBL_Status = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.Text = "Report Title:"
        '
        'TB_Title
        '
        Me.TB_Title.Location = New System.Drawing.Point(90, 12)
        Me.TB_Title.Name = "TB_Title"
        Me.TB_Title.Size = New System.Drawing.Size(322, 20)
        Me.TB_Title.TabIndex = 0
        '
        'TAB_Series
        '
        Me.TAB_Series.Location = New System.Drawing.Point(12, 42)
        Me.TAB_Series.Name = "TAB_Series"
        Me.TAB_Series.SelectedIndex = 0
        Me.TAB_Series.Size = New System.Drawing.Size(400, 270)
        Me.TAB_Series.TabIndex = 1
        '
        'BTN_Save
        '
        Me.BTN_Save.Location = New System.Drawing.Point(303, 322)
        Me.BTN_Save.Name = "BTN_Save"
        Me.BTN_Save.Size = New System.Drawing.Size(109, 23)
        Me.BTN_Save.TabIndex = 2
        Me.BTN_Save.Text = "Save"
        Me.BTN_Save.UseVisualStyleBackColor = True
        '
        'BTN_Sync
        '
        Me.BTN_Sync.Location = New System.Drawing.Point(12, 322)
        Me.BTN_Sync.Name = "BTN_Sync"
        Me.BTN_Sync.Size = New System.Drawing.Size(109, 23)
        Me.BTN_Sync.TabIndex = 3
        Me.BTN_Sync.Text = "Sync Filters"
        Me.BTN_Sync.UseVisualStyleBackColor = True
        '
        'BTN_Discard
        '
        Me.BTN_Discard.Location = New System.Drawing.Point(188, 322)
        Me.BTN_Discard.Name = "BTN_Discard"
        Me.BTN_Discard.Size = New System.Drawing.Size(109, 23)
        Me.BTN_Discard.TabIndex = 4
        Me.BTN_Discard.Text = "Discard Report"
        Me.BTN_Discard.UseVisualStyleBackColor = True
        '
        'PBAR1
        '
        Me.PBAR1.Location = New System.Drawing.Point(12, 355)
        Me.PBAR1.Name = "PBAR1"
        Me.PBAR1.Size = New System.Drawing.Size(400, 10)
        '
        'LBL_Status
        '
        Me.LBL_Status.AutoSize = True
        Me.LBL_Status.Location = New System.Drawing.Point(12, 369)
        Me.LBL_Status.Name = "LBL_Status"
        Me.LBL_Status.Size = New System.Drawing.Size(73, 13)
        Me.LBL_Status.Text = "Status: Ready"
        '
        'ReportOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(424, 391)
        Me.Controls.Add(Me.LBL_Status)
        Me.Controls.Add(Me.PBAR1)
        Me.Controls.Add(Me.BTN_Save)
        Me.Controls.Add(Me.BTN_Sync)
        Me.Controls.Add(Me.BTN_Discard)
        Me.Controls.Add(Me.TAB_Series)
        Me.Controls.Add(Me.TB_Title)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.Name = "ReportOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TranxTracker - Report Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TB_Title As System.Windows.Forms.TextBox
    Friend WithEvents TAB_Series As System.Windows.Forms.TabControl
    Friend WithEvents BTN_Save As System.Windows.Forms.Button
    Friend WithEvents BTN_Sync As System.Windows.Forms.Button
    Friend WithEvents BTN_Discard As System.Windows.Forms.Button
    Friend WithEvents PBAR1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LBL_Status As System.Windows.Forms.Label
End Class
