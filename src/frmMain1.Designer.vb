<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain1
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tvDimension = New System.Windows.Forms.TreeView
        Me.tvItem1 = New System.Windows.Forms.TreeView
        Me.litTitle2 = New System.Windows.Forms.Label
        Me.litTitle1 = New System.Windows.Forms.Label
        Me.chkNewSheet = New System.Windows.Forms.CheckBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.cboDateEnd = New System.Windows.Forms.ComboBox
        Me.cboDateBeg = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboDateKind = New System.Windows.Forms.ComboBox
        Me.cboPeriod = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstSelected = New System.Windows.Forms.ListBox
        Me.EventLog1 = New System.Diagnostics.EventLog
        Me.btnRemove = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnPreview = New System.Windows.Forms.Button
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvDimension
        '
        Me.tvDimension.CheckBoxes = True
        Me.tvDimension.Location = New System.Drawing.Point(288, 76)
        Me.tvDimension.Name = "tvDimension"
        Me.tvDimension.Size = New System.Drawing.Size(265, 436)
        Me.tvDimension.TabIndex = 17
        '
        'tvItem1
        '
        Me.tvItem1.Location = New System.Drawing.Point(17, 76)
        Me.tvItem1.Name = "tvItem1"
        Me.tvItem1.Size = New System.Drawing.Size(265, 436)
        Me.tvItem1.TabIndex = 16
        '
        'litTitle2
        '
        Me.litTitle2.AutoSize = True
        Me.litTitle2.Location = New System.Drawing.Point(285, 49)
        Me.litTitle2.Name = "litTitle2"
        Me.litTitle2.Size = New System.Drawing.Size(72, 16)
        Me.litTitle2.TabIndex = 22
        Me.litTitle2.Text = "複分類："
        '
        'litTitle1
        '
        Me.litTitle1.AutoSize = True
        Me.litTitle1.Location = New System.Drawing.Point(14, 49)
        Me.litTitle1.Name = "litTitle1"
        Me.litTitle1.Size = New System.Drawing.Size(88, 16)
        Me.litTitle1.TabIndex = 21
        Me.litTitle1.Text = "統計項目："
        '
        'chkNewSheet
        '
        Me.chkNewSheet.AutoSize = True
        Me.chkNewSheet.Location = New System.Drawing.Point(684, 528)
        Me.chkNewSheet.Name = "chkNewSheet"
        Me.chkNewSheet.Size = New System.Drawing.Size(91, 20)
        Me.chkNewSheet.TabIndex = 20
        Me.chkNewSheet.Text = "新工作表"
        Me.chkNewSheet.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(496, 524)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(114, 26)
        Me.btnClear.TabIndex = 18
        Me.btnClear.Text = "清除所有設定"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(771, 524)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(101, 26)
        Me.btnExport.TabIndex = 19
        Me.btnExport.Text = "匯出至Excel"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'cboDateEnd
        '
        Me.cboDateEnd.FormattingEnabled = True
        Me.cboDateEnd.Location = New System.Drawing.Point(534, 9)
        Me.cboDateEnd.Name = "cboDateEnd"
        Me.cboDateEnd.Size = New System.Drawing.Size(113, 24)
        Me.cboDateEnd.TabIndex = 13
        '
        'cboDateBeg
        '
        Me.cboDateBeg.FormattingEnabled = True
        Me.cboDateBeg.Location = New System.Drawing.Point(401, 9)
        Me.cboDateBeg.Name = "cboDateBeg"
        Me.cboDateBeg.Size = New System.Drawing.Size(113, 24)
        Me.cboDateBeg.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(229, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "查詢日期："
        '
        'cboDateKind
        '
        Me.cboDateKind.FormattingEnabled = True
        Me.cboDateKind.Location = New System.Drawing.Point(312, 10)
        Me.cboDateKind.Name = "cboDateKind"
        Me.cboDateKind.Size = New System.Drawing.Size(83, 24)
        Me.cboDateKind.TabIndex = 11
        '
        'cboPeriod
        '
        Me.cboPeriod.FormattingEnabled = True
        Me.cboPeriod.Location = New System.Drawing.Point(65, 9)
        Me.cboPeriod.Name = "cboPeriod"
        Me.cboPeriod.Size = New System.Drawing.Size(113, 24)
        Me.cboPeriod.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(516, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 16)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "~"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "週期："
        '
        'lstSelected
        '
        Me.lstSelected.FormattingEnabled = True
        Me.lstSelected.HorizontalScrollbar = True
        Me.lstSelected.ItemHeight = 16
        Me.lstSelected.Location = New System.Drawing.Point(559, 76)
        Me.lstSelected.Name = "lstSelected"
        Me.lstSelected.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSelected.Size = New System.Drawing.Size(265, 436)
        Me.lstSelected.TabIndex = 24
        '
        'EventLog1
        '
        Me.EventLog1.SynchronizingObject = Me
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(742, 44)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(82, 26)
        Me.btnRemove.TabIndex = 25
        Me.btnRemove.Text = "刪除項目"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.btnDown)
        Me.Panel1.Controls.Add(Me.btnUp)
        Me.Panel1.Location = New System.Drawing.Point(816, 421)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(56, 91)
        Me.Panel1.TabIndex = 26
        '
        'btnDown
        '
        Me.btnDown.AutoSize = True
        Me.btnDown.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.btnDown.Location = New System.Drawing.Point(13, 46)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(35, 32)
        Me.btnDown.TabIndex = 0
        Me.btnDown.Text = "↓"
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.AutoSize = True
        Me.btnUp.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.btnUp.Location = New System.Drawing.Point(13, 8)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(35, 32)
        Me.btnUp.TabIndex = 0
        Me.btnUp.Text = "↑"
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(555, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "已選項目："
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(614, 524)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(55, 26)
        Me.btnPreview.TabIndex = 25
        Me.btnPreview.Text = "預覽"
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'frmMain1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 562)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.lstSelected)
        Me.Controls.Add(Me.tvDimension)
        Me.Controls.Add(Me.tvItem1)
        Me.Controls.Add(Me.litTitle2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.litTitle1)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.cboDateEnd)
        Me.Controls.Add(Me.cboDateBeg)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboDateKind)
        Me.Controls.Add(Me.cboPeriod)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkNewSheet)
        Me.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMain1"
        Me.Text = "資料查詢"
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvDimension As System.Windows.Forms.TreeView
    Friend WithEvents tvItem1 As System.Windows.Forms.TreeView
    Friend WithEvents litTitle2 As System.Windows.Forms.Label
    Friend WithEvents litTitle1 As System.Windows.Forms.Label
    Friend WithEvents chkNewSheet As System.Windows.Forms.CheckBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents cboDateEnd As System.Windows.Forms.ComboBox
    Friend WithEvents cboDateBeg As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboDateKind As System.Windows.Forms.ComboBox
    Friend WithEvents cboPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstSelected As System.Windows.Forms.ListBox
    Friend WithEvents EventLog1 As System.Diagnostics.EventLog
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnPreview As System.Windows.Forms.Button
End Class
