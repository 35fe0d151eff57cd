Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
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
        Me.tabControl = New System.Windows.Forms.TabControl()
        Me.pgDb = New System.Windows.Forms.TabPage()
        Me.lblDbNote = New System.Windows.Forms.Label()
        Me.lblConnStatus = New System.Windows.Forms.Label()
        Me.btnTestConn = New System.Windows.Forms.Button()
        Me.txtConnString = New System.Windows.Forms.TextBox()
        Me.lblConn = New System.Windows.Forms.Label()
        Me.pgRtsp = New System.Windows.Forms.TabPage()
        Me.lblRtspTplNote = New System.Windows.Forms.Label()
        Me.txtRtspTemplate = New System.Windows.Forms.TextBox()
        Me.lblRtspTpl = New System.Windows.Forms.Label()
        Me.txtRtspPass = New System.Windows.Forms.TextBox()
        Me.lblRtspPass = New System.Windows.Forms.Label()
        Me.txtRtspUser = New System.Windows.Forms.TextBox()
        Me.lblRtspUser = New System.Windows.Forms.Label()
        Me.pgApp = New System.Windows.Forms.TabPage()
        Me.chkAutoSwitch = New System.Windows.Forms.CheckBox()
        Me.txtOperator = New System.Windows.Forms.TextBox()
        Me.lblOperator = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tabControl.SuspendLayout()
        Me.pgDb.SuspendLayout()
        Me.pgRtsp.SuspendLayout()
        Me.pgApp.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControl
        '
        Me.tabControl.Controls.Add(Me.pgDb)
        Me.tabControl.Controls.Add(Me.pgRtsp)
        Me.tabControl.Controls.Add(Me.pgApp)
        Me.tabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl.Location = New System.Drawing.Point(0, 0)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(584, 401)
        Me.tabControl.TabIndex = 0
        '
        'pgDb
        '
        Me.pgDb.Controls.Add(Me.lblDbNote)
        Me.pgDb.Controls.Add(Me.lblConnStatus)
        Me.pgDb.Controls.Add(Me.btnTestConn)
        Me.pgDb.Controls.Add(Me.txtConnString)
        Me.pgDb.Controls.Add(Me.lblConn)
        Me.pgDb.Location = New System.Drawing.Point(4, 24)
        Me.pgDb.Name = "pgDb"
        Me.pgDb.Padding = New System.Windows.Forms.Padding(3)
        Me.pgDb.Size = New System.Drawing.Size(576, 373)
        Me.pgDb.TabIndex = 0
        Me.pgDb.Text = "数据库"
        Me.pgDb.UseVisualStyleBackColor = True
        '
        'lblDbNote
        '
        Me.lblDbNote.Font = New System.Drawing.Font("Consolas", 9.0!)
        Me.lblDbNote.ForeColor = System.Drawing.Color.Gray
        Me.lblDbNote.Location = New System.Drawing.Point(15, 82)
        Me.lblDbNote.Name = "lblDbNote"
        Me.lblDbNote.Size = New System.Drawing.Size(550, 280)
        Me.lblDbNote.TabIndex = 4
        '
        'lblConnStatus
        '
        Me.lblConnStatus.ForeColor = System.Drawing.Color.Gray
        Me.lblConnStatus.Location = New System.Drawing.Point(230, 47)
        Me.lblConnStatus.Name = "lblConnStatus"
        Me.lblConnStatus.Size = New System.Drawing.Size(300, 20)
        Me.lblConnStatus.TabIndex = 3
        '
        'btnTestConn
        '
        Me.btnTestConn.Location = New System.Drawing.Point(120, 47)
        Me.btnTestConn.Name = "btnTestConn"
        Me.btnTestConn.Size = New System.Drawing.Size(100, 25)
        Me.btnTestConn.TabIndex = 2
        Me.btnTestConn.Text = "测试连接"
        Me.btnTestConn.UseVisualStyleBackColor = True
        '
        'txtConnString
        '
        Me.txtConnString.Location = New System.Drawing.Point(120, 15)
        Me.txtConnString.Name = "txtConnString"
        Me.txtConnString.Size = New System.Drawing.Size(440, 25)
        Me.txtConnString.TabIndex = 1
        '
        'lblConn
        '
        Me.lblConn.AutoSize = True
        Me.lblConn.Location = New System.Drawing.Point(15, 19)
        Me.lblConn.Name = "lblConn"
        Me.lblConn.Size = New System.Drawing.Size(80, 15)
        Me.lblConn.TabIndex = 0
        Me.lblConn.Text = "连接字符串:"
        '
        'pgRtsp
        '
        Me.pgRtsp.Controls.Add(Me.lblRtspTplNote)
        Me.pgRtsp.Controls.Add(Me.txtRtspTemplate)
        Me.pgRtsp.Controls.Add(Me.lblRtspTpl)
        Me.pgRtsp.Controls.Add(Me.txtRtspPass)
        Me.pgRtsp.Controls.Add(Me.lblRtspPass)
        Me.pgRtsp.Controls.Add(Me.txtRtspUser)
        Me.pgRtsp.Controls.Add(Me.lblRtspUser)
        Me.pgRtsp.Location = New System.Drawing.Point(4, 24)
        Me.pgRtsp.Name = "pgRtsp"
        Me.pgRtsp.Padding = New System.Windows.Forms.Padding(3)
        Me.pgRtsp.Size = New System.Drawing.Size(576, 373)
        Me.pgRtsp.TabIndex = 1
        Me.pgRtsp.Text = "RTSP视频"
        Me.pgRtsp.UseVisualStyleBackColor = True
        '
        'lblRtspTplNote
        '
        Me.lblRtspTplNote.Font = New System.Drawing.Font("Consolas", 9.0!)
        Me.lblRtspTplNote.ForeColor = System.Drawing.Color.Gray
        Me.lblRtspTplNote.Location = New System.Drawing.Point(120, 88)
        Me.lblRtspTplNote.Name = "lblRtspTplNote"
        Me.lblRtspTplNote.Size = New System.Drawing.Size(350, 40)
        Me.lblRtspTplNote.TabIndex = 6
        '
        'txtRtspTemplate
        '
        Me.txtRtspTemplate.Location = New System.Drawing.Point(120, 63)
        Me.txtRtspTemplate.Name = "txtRtspTemplate"
        Me.txtRtspTemplate.Size = New System.Drawing.Size(350, 25)
        Me.txtRtspTemplate.TabIndex = 5
        '
        'lblRtspTpl
        '
        Me.lblRtspTpl.AutoSize = True
        Me.lblRtspTpl.Location = New System.Drawing.Point(15, 67)
        Me.lblRtspTpl.Name = "lblRtspTpl"
        Me.lblRtspTpl.Size = New System.Drawing.Size(69, 15)
        Me.lblRtspTpl.TabIndex = 4
        Me.lblRtspTpl.Text = "URL模板:"
        '
        'txtRtspPass
        '
        Me.txtRtspPass.Location = New System.Drawing.Point(120, 32)
        Me.txtRtspPass.Name = "txtRtspPass"
        Me.txtRtspPass.Size = New System.Drawing.Size(350, 25)
        Me.txtRtspPass.TabIndex = 3
        Me.txtRtspPass.UseSystemPasswordChar = True
        '
        'lblRtspPass
        '
        Me.lblRtspPass.AutoSize = True
        Me.lblRtspPass.Location = New System.Drawing.Point(15, 36)
        Me.lblRtspPass.Name = "lblRtspPass"
        Me.lblRtspPass.Size = New System.Drawing.Size(42, 15)
        Me.lblRtspPass.TabIndex = 2
        Me.lblRtspPass.Text = "密码:"
        '
        'txtRtspUser
        '
        Me.txtRtspUser.Location = New System.Drawing.Point(120, 1)
        Me.txtRtspUser.Name = "txtRtspUser"
        Me.txtRtspUser.Size = New System.Drawing.Size(350, 25)
        Me.txtRtspUser.TabIndex = 1
        '
        'lblRtspUser
        '
        Me.lblRtspUser.AutoSize = True
        Me.lblRtspUser.Location = New System.Drawing.Point(15, 5)
        Me.lblRtspUser.Name = "lblRtspUser"
        Me.lblRtspUser.Size = New System.Drawing.Size(54, 15)
        Me.lblRtspUser.TabIndex = 0
        Me.lblRtspUser.Text = "用户名:"
        '
        'pgApp
        '
        Me.pgApp.Controls.Add(Me.chkAutoSwitch)
        Me.pgApp.Controls.Add(Me.txtOperator)
        Me.pgApp.Controls.Add(Me.lblOperator)
        Me.pgApp.Location = New System.Drawing.Point(4, 24)
        Me.pgApp.Name = "pgApp"
        Me.pgApp.Padding = New System.Windows.Forms.Padding(3)
        Me.pgApp.Size = New System.Drawing.Size(576, 373)
        Me.pgApp.TabIndex = 2
        Me.pgApp.Text = "应用设置"
        Me.pgApp.UseVisualStyleBackColor = True
        '
        'chkAutoSwitch
        '
        Me.chkAutoSwitch.AutoSize = True
        Me.chkAutoSwitch.Checked = True
        Me.chkAutoSwitch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoSwitch.Location = New System.Drawing.Point(15, 47)
        Me.chkAutoSwitch.Name = "chkAutoSwitch"
        Me.chkAutoSwitch.Size = New System.Drawing.Size(184, 19)
        Me.chkAutoSwitch.TabIndex = 2
        Me.chkAutoSwitch.Text = "确认后自动切换到下一台设备"
        Me.chkAutoSwitch.UseVisualStyleBackColor = True
        '
        'txtOperator
        '
        Me.txtOperator.Location = New System.Drawing.Point(120, 15)
        Me.txtOperator.Name = "txtOperator"
        Me.txtOperator.Size = New System.Drawing.Size(350, 25)
        Me.txtOperator.TabIndex = 1
        '
        'lblOperator
        '
        Me.lblOperator.AutoSize = True
        Me.lblOperator.Location = New System.Drawing.Point(15, 19)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(54, 15)
        Me.lblOperator.TabIndex = 0
        Me.lblOperator.Text = "操作员:"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(400, 405)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 30)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(490, 405)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'SettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(584, 445)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.tabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "设置"
        Me.tabControl.ResumeLayout(False)
        Me.pgDb.ResumeLayout(False)
        Me.pgDb.PerformLayout()
        Me.pgRtsp.ResumeLayout(False)
        Me.pgRtsp.PerformLayout()
        Me.pgApp.ResumeLayout(False)
        Me.pgApp.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tabControl As TabControl
    Friend WithEvents pgDb As TabPage
    Friend WithEvents lblDbNote As Label
    Friend WithEvents lblConnStatus As Label
    Friend WithEvents btnTestConn As Button
    Friend WithEvents txtConnString As TextBox
    Friend WithEvents lblConn As Label
    Friend WithEvents pgRtsp As TabPage
    Friend WithEvents lblRtspTplNote As Label
    Friend WithEvents txtRtspTemplate As TextBox
    Friend WithEvents lblRtspTpl As Label
    Friend WithEvents txtRtspPass As TextBox
    Friend WithEvents lblRtspPass As Label
    Friend WithEvents txtRtspUser As TextBox
    Friend WithEvents lblRtspUser As Label
    Friend WithEvents pgApp As TabPage
    Friend WithEvents chkAutoSwitch As CheckBox
    Friend WithEvents txtOperator As TextBox
    Friend WithEvents lblOperator As Label
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
End Class
End Namespace
