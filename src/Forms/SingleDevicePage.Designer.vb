Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SingleDevicePage
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.leftPanel = New System.Windows.Forms.Panel()
        Me.deviceList = New System.Windows.Forms.ListBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.rightPanel = New System.Windows.Forms.Panel()
        Me.videoPanel = New System.Windows.Forms.Panel()
        Me.infoPanel = New System.Windows.Forms.Panel()
        Me.lblIp = New System.Windows.Forms.Label()
        Me.lblMac = New System.Windows.Forms.Label()
        Me.lblModel = New System.Windows.Forms.Label()
        Me.lblSn = New System.Windows.Forms.Label()
        Me.txtSn = New System.Windows.Forms.TextBox()
        Me.btnScanSn = New System.Windows.Forms.Button()
        Me.btnConfirm = New System.Windows.Forms.Button()
        Me.lblPrinter = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.mainLayout.SuspendLayout()
        Me.leftPanel.SuspendLayout()
        Me.rightPanel.SuspendLayout()
        Me.infoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainLayout
        '
        Me.mainLayout.ColumnCount = 2
        Me.mainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.mainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.mainLayout.Controls.Add(Me.leftPanel, 0, 0)
        Me.mainLayout.Controls.Add(Me.rightPanel, 1, 0)
        Me.mainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainLayout.Location = New System.Drawing.Point(0, 0)
        Me.mainLayout.Name = "mainLayout"
        Me.mainLayout.RowCount = 1
        Me.mainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mainLayout.Size = New System.Drawing.Size(834, 505)
        Me.mainLayout.TabIndex = 0
        '
        'leftPanel
        '
        Me.leftPanel.Controls.Add(Me.deviceList)
        Me.leftPanel.Controls.Add(Me.btnSearch)
        Me.leftPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.leftPanel.Location = New System.Drawing.Point(3, 3)
        Me.leftPanel.Name = "leftPanel"
        Me.leftPanel.Size = New System.Drawing.Size(285, 499)
        Me.leftPanel.TabIndex = 0
        '
        'deviceList
        '
        Me.deviceList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.deviceList.Font = New System.Drawing.Font("Consolas", 10.0!)
        Me.deviceList.FormattingEnabled = True
        Me.deviceList.ItemHeight = 16
        Me.deviceList.Location = New System.Drawing.Point(0, 40)
        Me.deviceList.Name = "deviceList"
        Me.deviceList.Size = New System.Drawing.Size(285, 459)
        Me.deviceList.TabIndex = 1
        '
        'btnSearch
        '
        Me.btnSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft YaHei", 12.0!)
        Me.btnSearch.Location = New System.Drawing.Point(0, 0)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(285, 40)
        Me.btnSearch.TabIndex = 0
        Me.btnSearch.Text = "🔍 搜索设备"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'rightPanel
        '
        Me.rightPanel.Controls.Add(Me.videoPanel)
        Me.rightPanel.Controls.Add(Me.infoPanel)
        Me.rightPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rightPanel.Location = New System.Drawing.Point(294, 3)
        Me.rightPanel.Name = "rightPanel"
        Me.rightPanel.Size = New System.Drawing.Size(537, 499)
        Me.rightPanel.TabIndex = 1
        '
        'videoPanel
        '
        Me.videoPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.videoPanel.Location = New System.Drawing.Point(0, 200)
        Me.videoPanel.Name = "videoPanel"
        Me.videoPanel.Size = New System.Drawing.Size(537, 299)
        Me.videoPanel.TabIndex = 1
        '
        'infoPanel
        '
        Me.infoPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.infoPanel.Controls.Add(Me.lblIp)
        Me.infoPanel.Controls.Add(Me.lblMac)
        Me.infoPanel.Controls.Add(Me.lblModel)
        Me.infoPanel.Controls.Add(Me.lblSn)
        Me.infoPanel.Controls.Add(Me.txtSn)
        Me.infoPanel.Controls.Add(Me.btnScanSn)
        Me.infoPanel.Controls.Add(Me.btnConfirm)
        Me.infoPanel.Controls.Add(Me.lblPrinter)
        Me.infoPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.infoPanel.Location = New System.Drawing.Point(0, 0)
        Me.infoPanel.Name = "infoPanel"
        Me.infoPanel.Size = New System.Drawing.Size(537, 200)
        Me.infoPanel.TabIndex = 0
        '
        'lblIp
        '
        Me.lblIp.AutoSize = True
        Me.lblIp.Font = New System.Drawing.Font("Microsoft YaHei", 10.0!)
        Me.lblIp.Location = New System.Drawing.Point(10, 10)
        Me.lblIp.Name = "lblIp"
        Me.lblIp.Size = New System.Drawing.Size(29, 20)
        Me.lblIp.TabIndex = 0
        '
        'lblMac
        '
        Me.lblMac.AutoSize = True
        Me.lblMac.Font = New System.Drawing.Font("Microsoft YaHei", 10.0!)
        Me.lblMac.Location = New System.Drawing.Point(10, 35)
        Me.lblMac.Name = "lblMac"
        Me.lblMac.Size = New System.Drawing.Size(0, 20)
        Me.lblMac.TabIndex = 1
        '
        'lblModel
        '
        Me.lblModel.AutoSize = True
        Me.lblModel.Font = New System.Drawing.Font("Microsoft YaHei", 10.0!)
        Me.lblModel.Location = New System.Drawing.Point(10, 60)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(0, 20)
        Me.lblModel.TabIndex = 2
        '
        'lblSn
        '
        Me.lblSn.AutoSize = True
        Me.lblSn.Font = New System.Drawing.Font("Microsoft YaHei", 10.0!)
        Me.lblSn.Location = New System.Drawing.Point(10, 85)
        Me.lblSn.Name = "lblSn"
        Me.lblSn.Size = New System.Drawing.Size(34, 20)
        Me.lblSn.TabIndex = 3
        Me.lblSn.Text = "SN:"
        '
        'txtSn
        '
        Me.txtSn.Location = New System.Drawing.Point(50, 82)
        Me.txtSn.Name = "txtSn"
        Me.txtSn.Size = New System.Drawing.Size(180, 25)
        Me.txtSn.TabIndex = 4
        '
        'btnScanSn
        '
        Me.btnScanSn.Location = New System.Drawing.Point(235, 80)
        Me.btnScanSn.Name = "btnScanSn"
        Me.btnScanSn.Size = New System.Drawing.Size(50, 29)
        Me.btnScanSn.TabIndex = 5
        Me.btnScanSn.Text = "扫码"
        Me.btnScanSn.UseVisualStyleBackColor = True
        '
        'btnConfirm
        '
        Me.btnConfirm.BackColor = System.Drawing.Color.DodgerBlue
        Me.btnConfirm.Enabled = False
        Me.btnConfirm.Font = New System.Drawing.Font("Microsoft YaHei", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnConfirm.ForeColor = System.Drawing.Color.White
        Me.btnConfirm.Location = New System.Drawing.Point(10, 120)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(280, 40)
        Me.btnConfirm.TabIndex = 6
        Me.btnConfirm.Text = "确认设备 (确认即打印)"
        Me.btnConfirm.UseVisualStyleBackColor = False
        '
        'lblPrinter
        '
        Me.lblPrinter.AutoSize = True
        Me.lblPrinter.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!)
        Me.lblPrinter.ForeColor = System.Drawing.Color.Gray
        Me.lblPrinter.Location = New System.Drawing.Point(10, 170)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.Size = New System.Drawing.Size(0, 17)
        Me.lblPrinter.TabIndex = 7
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft YaHei", 9.0!)
        Me.lblStatus.ForeColor = System.Drawing.Color.Gray
        Me.lblStatus.Location = New System.Drawing.Point(0, 505)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(834, 25)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "就绪"
        '
        'SingleDevicePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.mainLayout)
        Me.Controls.Add(Me.lblStatus)
        Me.Name = "SingleDevicePage"
        Me.Size = New System.Drawing.Size(834, 530)
        Me.mainLayout.ResumeLayout(False)
        Me.leftPanel.ResumeLayout(False)
        Me.rightPanel.ResumeLayout(False)
        Me.infoPanel.ResumeLayout(False)
        Me.infoPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents mainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents leftPanel As System.Windows.Forms.Panel
    Friend WithEvents deviceList As System.Windows.Forms.ListBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents rightPanel As System.Windows.Forms.Panel
    Friend WithEvents videoPanel As System.Windows.Forms.Panel
    Friend WithEvents infoPanel As System.Windows.Forms.Panel
    Friend WithEvents lblIp As System.Windows.Forms.Label
    Friend WithEvents lblMac As System.Windows.Forms.Label
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents lblSn As System.Windows.Forms.Label
    Friend WithEvents txtSn As System.Windows.Forms.TextBox
    Friend WithEvents btnScanSn As System.Windows.Forms.Button
    Friend WithEvents btnConfirm As System.Windows.Forms.Button
    Friend WithEvents lblPrinter As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label

End Class
End Namespace
