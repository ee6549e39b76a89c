<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Reg_License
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Reg_License))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LBL_Status = New System.Windows.Forms.Label()
        Me.TB_ProdKey = New System.Windows.Forms.TextBox()
        Me.BTN_Evaluate = New System.Windows.Forms.Button()
        Me.BTN_Activate = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.LBL_Status)
        Me.GroupBox1.Controls.Add(Me.TB_ProdKey)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 254)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(435, 88)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(342, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Please enter (or paste) your License Key then click the Activate button."
        '
        'LBL_Status
        '
        Me.LBL_Status.AutoSize = True
        Me.LBL_Status.ForeColor = System.Drawing.Color.Red
        Me.LBL_Status.Location = New System.Drawing.Point(15, 63)
        Me.LBL_Status.Name = "LBL_Status"
        Me.LBL_Status.Size = New System.Drawing.Size(16, 13)
        Me.LBL_Status.TabIndex = 11
        Me.LBL_Status.Text = "..."
        '
        'TB_ProdKey
        '
        Me.TB_ProdKey.Location = New System.Drawing.Point(18, 40)
        Me.TB_ProdKey.Name = "TB_ProdKey"
        Me.TB_ProdKey.Size = New System.Drawing.Size(401, 20)
        Me.TB_ProdKey.TabIndex = 3
        '
        'BTN_Evaluate
        '
        Me.BTN_Evaluate.Location = New System.Drawing.Point(163, 359)
        Me.BTN_Evaluate.Name = "BTN_Evaluate"
        Me.BTN_Evaluate.Size = New System.Drawing.Size(141, 23)
        Me.BTN_Evaluate.TabIndex = 27
        Me.BTN_Evaluate.Text = "Continue Evaluation"
        Me.BTN_Evaluate.UseVisualStyleBackColor = True
        '
        'BTN_Activate
        '
        Me.BTN_Activate.Location = New System.Drawing.Point(310, 359)
        Me.BTN_Activate.Name = "BTN_Activate"
        Me.BTN_Activate.Size = New System.Drawing.Size(141, 23)
        Me.BTN_Activate.TabIndex = 24
        Me.BTN_Activate.Text = "Activate"
        Me.BTN_Activate.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackgroundImage = Global.TranxTracker_v2._01.My.Resources.Resources.ddLogo2_w2
        Me.GroupBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(433, 230)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Welcome to TranxTracker"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(27, 123)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(363, 30)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "License Keys are available online at www.ledgerworks.example and are " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "delivered immediately foll" & _
            "owing payment processing."
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(27, 63)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(370, 45)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = resources.GetString("Label7.Text")
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(298, 169)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(123, 45)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "The Ledgerworks Team" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Anytown, USA" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "December 1st 2011"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(27, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(384, 15)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Thank you for downloading TranxTracker by Ledgerworks Software."
        '
        'Reg_License
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(467, 394)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BTN_Evaluate)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.BTN_Activate)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(475, 428)
        Me.MinimumSize = New System.Drawing.Size(475, 428)
        Me.Name = "Reg_License"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TranxTracker - QuickBooks Desktop Edition"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LBL_Status As System.Windows.Forms.Label
    Friend WithEvents TB_ProdKey As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents BTN_Evaluate As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BTN_Activate As System.Windows.Forms.Button
End Class
