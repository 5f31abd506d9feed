<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateGUPpolicy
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateGUPpolicy))
        Me.cmdSavePolicy = New System.Windows.Forms.Button
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.txtCSVPath = New System.Windows.Forms.TextBox
        Me.lblDesc = New System.Windows.Forms.Label
        Me.cmdQuit = New System.Windows.Forms.Button
        Me.chkUseTemplate = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdBrowseTemplate = New System.Windows.Forms.Button
        Me.txtTemplate = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.chkExplicit = New System.Windows.Forms.RadioButton
        Me.chkMultiple = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkByIP = New System.Windows.Forms.RadioButton
        Me.chkBySubnet = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.chkByIPaddrs = New System.Windows.Forms.RadioButton
        Me.chkByHostname = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdSavePolicy
        '
        Me.cmdSavePolicy.Location = New System.Drawing.Point(396, 360)
        Me.cmdSavePolicy.Name = "cmdSavePolicy"
        Me.cmdSavePolicy.Size = New System.Drawing.Size(89, 23)
        Me.cmdSavePolicy.TabIndex = 12
        Me.cmdSavePolicy.Text = "Create Policy"
        Me.cmdSavePolicy.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(98, 12)
        Me.txtName.MaxLength = 64
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(216, 20)
        Me.txtName.TabIndex = 1
        Me.txtName.Text = "LiveUpdate GUP Policy"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(66, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Policy Name"
        '
        'txtCSVPath
        '
        Me.txtCSVPath.Enabled = False
        Me.txtCSVPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCSVPath.Location = New System.Drawing.Point(15, 234)
        Me.txtCSVPath.Name = "txtCSVPath"
        Me.txtCSVPath.ReadOnly = True
        Me.txtCSVPath.Size = New System.Drawing.Size(360, 23)
        Me.txtCSVPath.TabIndex = 7
        '
        'lblDesc
        '
        Me.lblDesc.AutoSize = True
        Me.lblDesc.Location = New System.Drawing.Point(12, 209)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(207, 13)
        Me.lblDesc.TabIndex = 6
        Me.lblDesc.Text = "Browse to the location of the input text file."
        '
        'cmdQuit
        '
        Me.cmdQuit.Location = New System.Drawing.Point(289, 360)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Size = New System.Drawing.Size(86, 23)
        Me.cmdQuit.TabIndex = 11
        Me.cmdQuit.Text = "Quit"
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'chkUseTemplate
        '
        Me.chkUseTemplate.AutoSize = True
        Me.chkUseTemplate.Location = New System.Drawing.Point(33, 272)
        Me.chkUseTemplate.Name = "chkUseTemplate"
        Me.chkUseTemplate.Size = New System.Drawing.Size(252, 17)
        Me.chkUseTemplate.TabIndex = 9
        Me.chkUseTemplate.Text = "Use an existing LiveUpdate policy as a template"
        Me.chkUseTemplate.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdBrowseTemplate)
        Me.GroupBox1.Controls.Add(Me.txtTemplate)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 272)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(470, 59)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'cmdBrowseTemplate
        '
        Me.cmdBrowseTemplate.Enabled = False
        Me.cmdBrowseTemplate.Location = New System.Drawing.Point(366, 23)
        Me.cmdBrowseTemplate.Name = "cmdBrowseTemplate"
        Me.cmdBrowseTemplate.Size = New System.Drawing.Size(89, 23)
        Me.cmdBrowseTemplate.TabIndex = 1
        Me.cmdBrowseTemplate.Text = "Browse"
        Me.cmdBrowseTemplate.UseVisualStyleBackColor = True
        '
        'txtTemplate
        '
        Me.txtTemplate.Enabled = False
        Me.txtTemplate.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTemplate.Location = New System.Drawing.Point(18, 23)
        Me.txtTemplate.Name = "txtTemplate"
        Me.txtTemplate.ReadOnly = True
        Me.txtTemplate.Size = New System.Drawing.Size(325, 23)
        Me.txtTemplate.TabIndex = 0
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(396, 234)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(89, 23)
        Me.cmdBrowse.TabIndex = 8
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'chkExplicit
        '
        Me.chkExplicit.AutoSize = True
        Me.chkExplicit.Checked = True
        Me.chkExplicit.Location = New System.Drawing.Point(15, 51)
        Me.chkExplicit.Name = "chkExplicit"
        Me.chkExplicit.Size = New System.Drawing.Size(111, 17)
        Me.chkExplicit.TabIndex = 2
        Me.chkExplicit.TabStop = True
        Me.chkExplicit.Text = "Add Explicit GUPs"
        Me.chkExplicit.UseVisualStyleBackColor = True
        '
        'chkMultiple
        '
        Me.chkMultiple.AutoSize = True
        Me.chkMultiple.Location = New System.Drawing.Point(15, 128)
        Me.chkMultiple.Name = "chkMultiple"
        Me.chkMultiple.Size = New System.Drawing.Size(114, 17)
        Me.chkMultiple.TabIndex = 4
        Me.chkMultiple.Text = "Add Multiple GUPs"
        Me.chkMultiple.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkByIP)
        Me.GroupBox2.Controls.Add(Me.chkBySubnet)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 51)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(363, 71)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'chkByIP
        '
        Me.chkByIP.AutoSize = True
        Me.chkByIP.Location = New System.Drawing.Point(21, 46)
        Me.chkByIP.Name = "chkByIP"
        Me.chkByIP.Size = New System.Drawing.Size(90, 17)
        Me.chkByIP.TabIndex = 1
        Me.chkByIP.Text = "By IP address"
        Me.chkByIP.UseVisualStyleBackColor = True
        '
        'chkBySubnet
        '
        Me.chkBySubnet.AutoSize = True
        Me.chkBySubnet.Checked = True
        Me.chkBySubnet.Location = New System.Drawing.Point(21, 23)
        Me.chkBySubnet.Name = "chkBySubnet"
        Me.chkBySubnet.Size = New System.Drawing.Size(72, 17)
        Me.chkBySubnet.TabIndex = 0
        Me.chkBySubnet.TabStop = True
        Me.chkBySubnet.Text = "By subnet"
        Me.chkBySubnet.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkByIPaddrs)
        Me.GroupBox3.Controls.Add(Me.chkByHostname)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 128)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(363, 71)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        '
        'chkByIPaddrs
        '
        Me.chkByIPaddrs.AutoSize = True
        Me.chkByIPaddrs.Enabled = False
        Me.chkByIPaddrs.Location = New System.Drawing.Point(21, 46)
        Me.chkByIPaddrs.Name = "chkByIPaddrs"
        Me.chkByIPaddrs.Size = New System.Drawing.Size(90, 17)
        Me.chkByIPaddrs.TabIndex = 1
        Me.chkByIPaddrs.Text = "By IP address"
        Me.chkByIPaddrs.UseVisualStyleBackColor = True
        '
        'chkByHostname
        '
        Me.chkByHostname.AutoSize = True
        Me.chkByHostname.Checked = True
        Me.chkByHostname.Enabled = False
        Me.chkByHostname.Location = New System.Drawing.Point(21, 23)
        Me.chkByHostname.Name = "chkByHostname"
        Me.chkByHostname.Size = New System.Drawing.Size(86, 17)
        Me.chkByHostname.TabIndex = 0
        Me.chkByHostname.TabStop = True
        Me.chkByHostname.Text = "By hostname"
        Me.chkByHostname.UseVisualStyleBackColor = True
        '
        'CreateGUPpolicy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(497, 396)
        Me.Controls.Add(Me.chkMultiple)
        Me.Controls.Add(Me.chkExplicit)
        Me.Controls.Add(Me.chkUseTemplate)
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.txtCSVPath)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmdSavePolicy)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CreateGUPpolicy"
        Me.Text = "Create a GUP Policy"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSavePolicy As System.Windows.Forms.Button
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtCSVPath As System.Windows.Forms.TextBox
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
    Friend WithEvents chkUseTemplate As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdBrowseTemplate As System.Windows.Forms.Button
    Friend WithEvents txtTemplate As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents chkExplicit As System.Windows.Forms.RadioButton
    Friend WithEvents chkMultiple As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkByIP As System.Windows.Forms.RadioButton
    Friend WithEvents chkBySubnet As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkByIPaddrs As System.Windows.Forms.RadioButton
    Friend WithEvents chkByHostname As System.Windows.Forms.RadioButton

End Class
