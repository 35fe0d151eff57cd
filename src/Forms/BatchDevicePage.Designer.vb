Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BatchDevicePage
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        topPanel = New Panel()
        btnSearch = New Button()
        btnSelectAll = New Button()
        btnBatchPrint = New Button()
        checkedList = New CheckedListBox()
        gridPanel = New Panel()
        gridLayout = New TableLayoutPanel()
        lblStatus = New Label()
        topPanel.SuspendLayout()
        gridPanel.SuspendLayout()
        SuspendLayout()
        ' 
        ' topPanel
        ' 
        topPanel.Controls.Add(btnSearch)
        topPanel.Controls.Add(btnSelectAll)
        topPanel.Controls.Add(btnBatchPrint)
        topPanel.Dock = DockStyle.Top
        topPanel.Location = New Point(0, 0)
        topPanel.Name = "topPanel"
        topPanel.Size = New Size(834, 45)
        topPanel.TabIndex = 0
        ' 
        ' btnSearch
        ' 
        btnSearch.Location = New Point(10, 8)
        btnSearch.Name = "btnSearch"
        btnSearch.Size = New Size(120, 30)
        btnSearch.TabIndex = 0
        btnSearch.Text = "🔍 搜索设备"
        btnSearch.UseVisualStyleBackColor = True
        ' 
        ' btnSelectAll
        ' 
        btnSelectAll.Location = New Point(140, 8)
        btnSelectAll.Name = "btnSelectAll"
        btnSelectAll.Size = New Size(80, 30)
        btnSelectAll.TabIndex = 1
        btnSelectAll.Text = "☐ 全选"
        btnSelectAll.UseVisualStyleBackColor = True
        ' 
        ' btnBatchPrint
        ' 
        btnBatchPrint.BackColor = Color.Orange
        btnBatchPrint.Enabled = False
        btnBatchPrint.Location = New Point(230, 8)
        btnBatchPrint.Name = "btnBatchPrint"
        btnBatchPrint.Size = New Size(140, 30)
        btnBatchPrint.TabIndex = 2
        btnBatchPrint.Text = "🖨 批量打印选中"
        btnBatchPrint.UseVisualStyleBackColor = False
        ' 
        ' checkedList
        ' 
        checkedList.CheckOnClick = True
        checkedList.Dock = DockStyle.Left
        checkedList.Font = New Font("Consolas", 10F)
        checkedList.FormattingEnabled = True
        checkedList.ItemHeight = 16
        checkedList.Location = New Point(0, 45)
        checkedList.Name = "checkedList"
        checkedList.Size = New Size(350, 485)
        checkedList.TabIndex = 1
        ' 
        ' gridPanel
        ' 
        gridPanel.Controls.Add(gridLayout)
        gridPanel.Dock = DockStyle.Fill
        gridPanel.Location = New Point(350, 45)
        gridPanel.Name = "gridPanel"
        gridPanel.Size = New Size(484, 485)
        gridPanel.TabIndex = 2
        ' 
        ' gridLayout
        ' 
        gridLayout.CellBorderStyle = TableLayoutPanelCellBorderStyle.Inset
        gridLayout.ColumnCount = 2
        gridLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        gridLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        gridLayout.Dock = DockStyle.Fill
        gridLayout.Location = New Point(0, 0)
        gridLayout.Name = "gridLayout"
        gridLayout.RowCount = 2
        gridLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        gridLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        gridLayout.Size = New Size(484, 485)
        gridLayout.TabIndex = 0
        ' 
        ' lblStatus
        ' 
        lblStatus.Dock = DockStyle.Bottom
        lblStatus.Font = New Font("Microsoft YaHei", 9F)
        lblStatus.ForeColor = Color.Gray
        lblStatus.Location = New Point(0, 530)
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(834, 25)
        lblStatus.TabIndex = 3
        lblStatus.Text = "就绪"
        ' 
        ' BatchDevicePage
        ' 
        AutoScaleDimensions = New SizeF(6F, 12F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(gridPanel)
        Controls.Add(checkedList)
        Controls.Add(topPanel)
        Controls.Add(lblStatus)
        Name = "BatchDevicePage"
        Size = New Size(834, 555)
        topPanel.ResumeLayout(False)
        gridPanel.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents topPanel As Panel
    Friend WithEvents btnSearch As Button
    Friend WithEvents btnSelectAll As Button
    Friend WithEvents btnBatchPrint As Button
    Friend WithEvents checkedList As CheckedListBox
    Friend WithEvents gridPanel As Panel
    Friend WithEvents gridLayout As TableLayoutPanel
    Friend WithEvents lblStatus As Label

End Class
End Namespace
