<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.picMainLogo = New System.Windows.Forms.PictureBox
        Me.tabSetup = New System.Windows.Forms.TabControl
        Me.tabGetInfo = New System.Windows.Forms.TabPage
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSetupCancel = New System.Windows.Forms.Button
        Me.btnSetupNext = New System.Windows.Forms.Button
        Me.rbOnline = New System.Windows.Forms.RadioButton
        Me.rbCache = New System.Windows.Forms.RadioButton
        Me.lblMode = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.txtProfile = New System.Windows.Forms.TextBox
        Me.lblEmail = New System.Windows.Forms.Label
        Me.lblProfile = New System.Windows.Forms.Label
        Me.tabCongrates = New System.Windows.Forms.TabPage
        Me.btnFinish = New System.Windows.Forms.Button
        Me.lblCongrateMsg = New System.Windows.Forms.Label
        CType(Me.picMainLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSetup.SuspendLayout()
        Me.tabGetInfo.SuspendLayout()
        Me.tabCongrates.SuspendLayout()
        Me.SuspendLayout()
        '
        'picMainLogo
        '
        Me.picMainLogo.Image = CType(resources.GetObject("picMainLogo.Image"), System.Drawing.Image)
        Me.picMainLogo.InitialImage = Nothing
        Me.picMainLogo.Location = New System.Drawing.Point(144, 5)
        Me.picMainLogo.Name = "picMainLogo"
        Me.picMainLogo.Size = New System.Drawing.Size(185, 64)
        Me.picMainLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMainLogo.TabIndex = 6
        Me.picMainLogo.TabStop = False
        '
        'tabSetup
        '
        Me.tabSetup.Controls.Add(Me.tabGetInfo)
        Me.tabSetup.Controls.Add(Me.tabCongrates)
        Me.tabSetup.Location = New System.Drawing.Point(28, 74)
        Me.tabSetup.Name = "tabSetup"
        Me.tabSetup.SelectedIndex = 0
        Me.tabSetup.Size = New System.Drawing.Size(436, 271)
        Me.tabSetup.TabIndex = 9
        '
        'tabGetInfo
        '
        Me.tabGetInfo.Controls.Add(Me.Label2)
        Me.tabGetInfo.Controls.Add(Me.Label1)
        Me.tabGetInfo.Controls.Add(Me.btnSetupCancel)
        Me.tabGetInfo.Controls.Add(Me.btnSetupNext)
        Me.tabGetInfo.Controls.Add(Me.rbOnline)
        Me.tabGetInfo.Controls.Add(Me.rbCache)
        Me.tabGetInfo.Controls.Add(Me.lblMode)
        Me.tabGetInfo.Controls.Add(Me.txtEmail)
        Me.tabGetInfo.Controls.Add(Me.txtProfile)
        Me.tabGetInfo.Controls.Add(Me.lblEmail)
        Me.tabGetInfo.Controls.Add(Me.lblProfile)
        Me.tabGetInfo.Location = New System.Drawing.Point(4, 22)
        Me.tabGetInfo.Name = "tabGetInfo"
        Me.tabGetInfo.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGetInfo.Size = New System.Drawing.Size(428, 245)
        Me.tabGetInfo.TabIndex = 1
        Me.tabGetInfo.Text = "Setup Information"
        Me.tabGetInfo.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(39, 138)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(358, 48)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "When you click on Start Setup button, Outlook will start and you'll see  Outlook " & _
            "login window.  Please enter your credentials and choose your profile if asked."
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(39, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(358, 32)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Please make sure that Outlook is installed on this system and closed befor running" & _
            " this program."
        '
        'btnSetupCancel
        '
        Me.btnSetupCancel.Location = New System.Drawing.Point(308, 208)
        Me.btnSetupCancel.Name = "btnSetupCancel"
        Me.btnSetupCancel.Size = New System.Drawing.Size(89, 25)
        Me.btnSetupCancel.TabIndex = 18
        Me.btnSetupCancel.Text = "Cancel"
        Me.btnSetupCancel.UseVisualStyleBackColor = True
        '
        'btnSetupNext
        '
        Me.btnSetupNext.Location = New System.Drawing.Point(213, 208)
        Me.btnSetupNext.Name = "btnSetupNext"
        Me.btnSetupNext.Size = New System.Drawing.Size(89, 25)
        Me.btnSetupNext.TabIndex = 17
        Me.btnSetupNext.Text = "Start Setup"
        Me.btnSetupNext.UseVisualStyleBackColor = True
        '
        'rbOnline
        '
        Me.rbOnline.AutoSize = True
        Me.rbOnline.Location = New System.Drawing.Point(244, 110)
        Me.rbOnline.Name = "rbOnline"
        Me.rbOnline.Size = New System.Drawing.Size(55, 17)
        Me.rbOnline.TabIndex = 16
        Me.rbOnline.TabStop = True
        Me.rbOnline.Text = "Online"
        Me.rbOnline.UseVisualStyleBackColor = True
        '
        'rbCache
        '
        Me.rbCache.AutoSize = True
        Me.rbCache.Checked = True
        Me.rbCache.Location = New System.Drawing.Point(177, 110)
        Me.rbCache.Name = "rbCache"
        Me.rbCache.Size = New System.Drawing.Size(62, 17)
        Me.rbCache.TabIndex = 15
        Me.rbCache.TabStop = True
        Me.rbCache.Text = "Cached"
        Me.rbCache.UseVisualStyleBackColor = True
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(57, 112)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(88, 13)
        Me.lblMode.TabIndex = 14
        Me.lblMode.Text = "Exchange Mode:"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(177, 81)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(194, 20)
        Me.txtEmail.TabIndex = 13
        '
        'txtProfile
        '
        Me.txtProfile.Location = New System.Drawing.Point(177, 52)
        Me.txtProfile.Name = "txtProfile"
        Me.txtProfile.Size = New System.Drawing.Size(194, 20)
        Me.txtProfile.TabIndex = 12
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(57, 84)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(111, 13)
        Me.lblEmail.TabIndex = 11
        Me.lblEmail.Text = "Your Exchange Email:"
        '
        'lblProfile
        '
        Me.lblProfile.AutoSize = True
        Me.lblProfile.Location = New System.Drawing.Point(57, 55)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(70, 13)
        Me.lblProfile.TabIndex = 10
        Me.lblProfile.Text = "Profile Name:"
        '
        'tabCongrates
        '
        Me.tabCongrates.Controls.Add(Me.btnFinish)
        Me.tabCongrates.Controls.Add(Me.lblCongrateMsg)
        Me.tabCongrates.Location = New System.Drawing.Point(4, 22)
        Me.tabCongrates.Name = "tabCongrates"
        Me.tabCongrates.Size = New System.Drawing.Size(428, 245)
        Me.tabCongrates.TabIndex = 3
        Me.tabCongrates.Text = "Setup Finished"
        Me.tabCongrates.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.Location = New System.Drawing.Point(308, 208)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(89, 25)
        Me.btnFinish.TabIndex = 18
        Me.btnFinish.Text = "Finish"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'lblCongrateMsg
        '
        Me.lblCongrateMsg.Location = New System.Drawing.Point(18, 19)
        Me.lblCongrateMsg.Name = "lblCongrateMsg"
        Me.lblCongrateMsg.Size = New System.Drawing.Size(395, 41)
        Me.lblCongrateMsg.TabIndex = 0
        Me.lblCongrateMsg.Text = "Congratulations. Your Hosted Exchange Account is successfully configured in outlo" & _
            "ok. "
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 368)
        Me.Controls.Add(Me.tabSetup)
        Me.Controls.Add(Me.picMainLogo)
        Me.Name = "Form1"
        Me.Text = "Profile Configiration for Hosted Exchange."
        CType(Me.picMainLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSetup.ResumeLayout(False)
        Me.tabGetInfo.ResumeLayout(False)
        Me.tabGetInfo.PerformLayout()
        Me.tabCongrates.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picMainLogo As System.Windows.Forms.PictureBox
    Friend WithEvents tabSetup As System.Windows.Forms.TabControl
    Friend WithEvents tabGetInfo As System.Windows.Forms.TabPage
    Friend WithEvents btnSetupCancel As System.Windows.Forms.Button
    Friend WithEvents btnSetupNext As System.Windows.Forms.Button
    Friend WithEvents rbOnline As System.Windows.Forms.RadioButton
    Friend WithEvents rbCache As System.Windows.Forms.RadioButton
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtProfile As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents tabCongrates As System.Windows.Forms.TabPage
    Friend WithEvents lblCongrateMsg As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnFinish As System.Windows.Forms.Button

End Class
