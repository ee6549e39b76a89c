<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConSettings))
        Me.BTN_TestConn = New System.Windows.Forms.Button
        Me.DDL_Implementation = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.LNK_ConName = New System.Windows.Forms.LinkLabel
        Me.TB_ConnName = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.BTN_Save = New System.Windows.Forms.Button
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'BTN_TestConn
        '
        Me.BTN_TestConn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BTN_TestConn.Location = New System.Drawing.Point(168, 135)
        Me.BTN_TestConn.Name = "BTN_TestConn"
        Me.BTN_TestConn.Size = New System.Drawing.Size(121, 23)
        Me.BTN_TestConn.TabIndex = 145
        Me.BTN_TestConn.Text = "Test Connection"
        Me.BTN_TestConn.UseVisualStyleBackColor = True
        '
        'DDL_Implementation
        '
        Me.DDL_Implementation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DDL_Implementation.FormattingEnabled = True
        Me.DDL_Implementation.Items.AddRange(New Object() {"Pro/Premier/Enterprise 2003", "Pro/Premier/Enterprise 2004", "Pro/Premier/Enterprise 2005", "Pro/Premier/Enterprise 2006", "Pro/Premier/Enterprise 2007", "Pro/Premier/Enterprise 2008 +", "Canada Editions 2008 +", "United Kingdom Edtions 2008 +"})
        Me.DDL_Implementation.Location = New System.Drawing.Point(115, 30)
        Me.DDL_Implementation.Name = "DDL_Implementation"
        Me.DDL_Implementation.Size = New System.Drawing.Size(240, 21)
        Me.DDL_Implementation.TabIndex = 75
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 74
        Me.Label1.Text = "QuickBooks Version"
        '
        'LNK_ConName
        '
        Me.LNK_ConName.AutoSize = True
        Me.LNK_ConName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LNK_ConName.LinkColor = System.Drawing.Color.SteelBlue
        Me.LNK_ConName.Location = New System.Drawing.Point(286, 60)
        Me.LNK_ConName.Name = "LNK_ConName"
        Me.LNK_ConName.Size = New System.Drawing.Size(69, 13)
        Me.LNK_ConName.TabIndex = 73
        Me.LNK_ConName.TabStop = True
        Me.LNK_ConName.Text = "What's This?"
        '
        'TB_ConnName
        '
        Me.TB_ConnName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_ConnName.Location = New System.Drawing.Point(115, 57)
        Me.TB_ConnName.Name = "TB_ConnName"
        Me.TB_ConnName.Size = New System.Drawing.Size(165, 20)
        Me.TB_ConnName.TabIndex = 67
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.DDL_Implementation)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.LNK_ConName)
        Me.GroupBox4.Controls.Add(Me.TB_ConnName)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.GroupBox4.Location = New System.Drawing.Point(25, 19)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(391, 110)
        Me.GroupBox4.TabIndex = 144
        Me.GroupBox4.TabStop = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(17, 60)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(92, 13)
        Me.Label19.TabIndex = 66
        Me.Label19.Text = "Connection Name"
        '
        'BTN_Save
        '
        Me.BTN_Save.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BTN_Save.Location = New System.Drawing.Point(295, 135)
        Me.BTN_Save.Name = "BTN_Save"
        Me.BTN_Save.Size = New System.Drawing.Size(121, 23)
        Me.BTN_Save.TabIndex = 146
        Me.BTN_Save.Text = "Save Settings"
        Me.BTN_Save.UseVisualStyleBackColor = True
        '
        'ConSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(437, 176)
        Me.Controls.Add(Me.BTN_TestConn)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.BTN_Save)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(445, 210)
        Me.MinimumSize = New System.Drawing.Size(445, 210)
        Me.Name = "ConSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QuickBooks Connection Settings"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BTN_TestConn As System.Windows.Forms.Button
    Friend WithEvents DDL_Implementation As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LNK_ConName As System.Windows.Forms.LinkLabel
    Friend WithEvents TB_ConnName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents BTN_Save As System.Windows.Forms.Button
End Class
