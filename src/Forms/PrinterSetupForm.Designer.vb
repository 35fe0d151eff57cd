Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrinterSetupForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblPrinter As Label
    Friend WithEvents cmbPrinters As ComboBox
    Friend WithEvents lblType As Label
    Friend WithEvents cmbType As ComboBox
    Friend WithEvents lblIp As Label
    Friend WithEvents txtIp As TextBox
    Friend WithEvents numPort As NumericUpDown
    Friend WithEvents lblWidth As Label
    Friend WithEvents numWidth As NumericUpDown
    Friend WithEvents lblHeight As Label
    Friend WithEvents numHeight As NumericUpDown
    Friend WithEvents btnTest As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button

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
        Me.lblPrinter = New System.Windows.Forms.Label()
        Me.cmbPrinters = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.lblIp = New System.Windows.Forms.Label()
        Me.txtIp = New System.Windows.Forms.TextBox()
        Me.numPort = New System.Windows.Forms.NumericUpDown()
        Me.lblWidth = New System.Windows.Forms.Label()
        Me.numWidth = New System.Windows.Forms.NumericUpDown()
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.numHeight = New System.Windows.Forms.NumericUpDown()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.numPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPrinter
        '
        Me.lblPrinter.AutoSize = True
        Me.lblPrinter.Location = New System.Drawing.Point(15, 19)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.Size = New System.Drawing.Size(54, 15)
        Me.lblPrinter.TabIndex = 0
        Me.lblPrinter.Text = "打印机:"
        '
        'cmbPrinters
        '
        Me.cmbPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinters.FormattingEnabled = True
        Me.cmbPrinters.Location = New System.Drawing.Point(120, 15)
        Me.cmbPrinters.Name = "cmbPrinters"
        Me.cmbPrinters.Size = New System.Drawing.Size(250, 23)
        Me.cmbPrinters.TabIndex = 1
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(15, 54)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(69, 15)
        Me.lblType.TabIndex = 2
        Me.lblType.Text = "打印方式:"
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Items.AddRange(New Object() {"Windows 驱动打印", "ZPL TCP/IP 直连"})
        Me.cmbType.Location = New System.Drawing.Point(120, 50)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(250, 23)
        Me.cmbType.TabIndex = 3
        '
        'lblIp
        '
        Me.lblIp.AutoSize = True
        Me.lblIp.Location = New System.Drawing.Point(15, 89)
        Me.lblIp.Name = "lblIp"
        Me.lblIp.Size = New System.Drawing.Size(66, 15)
        Me.lblIp.TabIndex = 4
        Me.lblIp.Text = "打印机IP:"
        '
        'txtIp
        '
        Me.txtIp.Location = New System.Drawing.Point(120, 85)
        Me.txtIp.Name = "txtIp"
        Me.txtIp.Size = New System.Drawing.Size(160, 25)
        Me.txtIp.TabIndex = 5
        Me.txtIp.Text = "192.168.1.200"
        '
        'numPort
        '
        Me.numPort.Location = New System.Drawing.Point(285, 85)
        Me.numPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.numPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numPort.Name = "numPort"
        Me.numPort.Size = New System.Drawing.Size(85, 25)
        Me.numPort.TabIndex = 6
        Me.numPort.Value = New Decimal(New Integer() {9100, 0, 0, 0})
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(15, 124)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(94, 15)
        Me.lblWidth.TabIndex = 7
        Me.lblWidth.Text = "标签宽度(mm):"
        '
        'numWidth
        '
        Me.numWidth.Location = New System.Drawing.Point(120, 120)
        Me.numWidth.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numWidth.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numWidth.Name = "numWidth"
        Me.numWidth.Size = New System.Drawing.Size(100, 25)
        Me.numWidth.TabIndex = 8
        Me.numWidth.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(15, 154)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(94, 15)
        Me.lblHeight.TabIndex = 9
        Me.lblHeight.Text = "标签高度(mm):"
        '
        'numHeight
        '
        Me.numHeight.Location = New System.Drawing.Point(120, 150)
        Me.numHeight.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numHeight.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numHeight.Name = "numHeight"
        Me.numHeight.Size = New System.Drawing.Size(100, 25)
        Me.numHeight.TabIndex = 10
        Me.numHeight.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(120, 190)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(100, 30)
        Me.btnTest.TabIndex = 11
        Me.btnTest.Text = "测试打印"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(160, 235)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 30)
        Me.btnOk.TabIndex = 12
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(250, 235)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PrinterSetupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(400, 280)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.numHeight)
        Me.Controls.Add(Me.lblHeight)
        Me.Controls.Add(Me.numWidth)
        Me.Controls.Add(Me.lblWidth)
        Me.Controls.Add(Me.numPort)
        Me.Controls.Add(Me.txtIp)
        Me.Controls.Add(Me.lblIp)
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.cmbPrinters)
        Me.Controls.Add(Me.lblPrinter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrinterSetupForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "打印机设置"
        CType(Me.numPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
End Namespace
