<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicChk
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.dgTemp = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lkbClear = New System.Windows.Forms.LinkLabel()
        Me.lkbchkAll = New System.Windows.Forms.LinkLabel()
        Me.btnValid = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblAuthOK = New System.Windows.Forms.Label()
        Me.dgItems = New System.Windows.Forms.DataGridView()
        Me.colTick = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.hdrFName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.hdrGuardID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.hdrSL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.hdrSDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.hdrChecked = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.hdrNDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStat = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colStID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblEncKey = New System.Windows.Forms.Label()
        Me.lblAuth = New System.Windows.Forms.Label()
        Me.lblApiKey = New System.Windows.Forms.Label()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.cmbState = New System.Windows.Forms.ComboBox()
        Me.lblLoad = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        CType(Me.dgTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblLoad)
        Me.Panel1.Controls.Add(Me.cmbState)
        Me.Panel1.Controls.Add(Me.dgTemp)
        Me.Panel1.Controls.Add(Me.lkbClear)
        Me.Panel1.Controls.Add(Me.lkbchkAll)
        Me.Panel1.Controls.Add(Me.btnValid)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.lblAuthOK)
        Me.Panel1.Controls.Add(Me.dgItems)
        Me.Panel1.Controls.Add(Me.lblEncKey)
        Me.Panel1.Controls.Add(Me.lblAuth)
        Me.Panel1.Controls.Add(Me.lblApiKey)
        Me.Panel1.Controls.Add(Me.chkAll)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1084, 561)
        Me.Panel1.TabIndex = 720
        '
        'dgTemp
        '
        Me.dgTemp.AllowUserToAddRows = False
        Me.dgTemp.AllowUserToDeleteRows = False
        Me.dgTemp.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgTemp.BackgroundColor = System.Drawing.Color.White
        Me.dgTemp.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.PeachPuff
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgTemp.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgTemp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgTemp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn9, Me.colNum, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn11})
        Me.dgTemp.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.dgTemp.EnableHeadersVisualStyles = False
        Me.dgTemp.GridColor = System.Drawing.Color.Peru
        Me.dgTemp.Location = New System.Drawing.Point(23, 525)
        Me.dgTemp.Margin = New System.Windows.Forms.Padding(4)
        Me.dgTemp.MultiSelect = False
        Me.dgTemp.Name = "dgTemp"
        Me.dgTemp.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.PeachPuff
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgTemp.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgTemp.RowHeadersVisible = False
        Me.dgTemp.RowHeadersWidth = 30
        Me.dgTemp.ShowCellErrors = False
        Me.dgTemp.ShowCellToolTips = False
        Me.dgTemp.ShowEditingIcon = False
        Me.dgTemp.ShowRowErrors = False
        Me.dgTemp.Size = New System.Drawing.Size(602, 30)
        Me.dgTemp.TabIndex = 760
        Me.dgTemp.TabStop = False
        Me.dgTemp.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.FillWeight = 120.0!
        Me.DataGridViewTextBoxColumn9.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colNum
        '
        Me.colNum.FillWeight = 60.0!
        Me.colNum.HeaderText = "Number"
        Me.colNum.Name = "colNum"
        Me.colNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.FillWeight = 50.0!
        Me.DataGridViewTextBoxColumn12.HeaderText = "Expiry"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.FillWeight = 60.0!
        Me.DataGridViewTextBoxColumn11.HeaderText = "Status"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lkbClear
        '
        Me.lkbClear.AutoSize = True
        Me.lkbClear.BackColor = System.Drawing.Color.Transparent
        Me.lkbClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lkbClear.LinkColor = System.Drawing.Color.Navy
        Me.lkbClear.Location = New System.Drawing.Point(87, 39)
        Me.lkbClear.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lkbClear.Name = "lkbClear"
        Me.lkbClear.Size = New System.Drawing.Size(61, 15)
        Me.lkbClear.TabIndex = 3
        Me.lkbClear.TabStop = True
        Me.lkbClear.Text = "Clear All"
        '
        'lkbchkAll
        '
        Me.lkbchkAll.AutoSize = True
        Me.lkbchkAll.BackColor = System.Drawing.Color.Transparent
        Me.lkbchkAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lkbchkAll.LinkColor = System.Drawing.Color.Navy
        Me.lkbchkAll.Location = New System.Drawing.Point(9, 39)
        Me.lkbchkAll.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lkbchkAll.Name = "lkbchkAll"
        Me.lkbchkAll.Size = New System.Drawing.Size(66, 15)
        Me.lkbchkAll.TabIndex = 2
        Me.lkbchkAll.TabStop = True
        Me.lkbchkAll.Text = "Check All"
        '
        'btnValid
        '
        Me.btnValid.BackColor = System.Drawing.SystemColors.Control
        Me.btnValid.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnValid.Location = New System.Drawing.Point(822, 525)
        Me.btnValid.Margin = New System.Windows.Forms.Padding(4)
        Me.btnValid.Name = "btnValid"
        Me.btnValid.Size = New System.Drawing.Size(80, 30)
        Me.btnValid.TabIndex = 5
        Me.btnValid.Text = "&Check"
        Me.btnValid.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(998, 525)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(910, 525)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 30)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "&Update"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'lblAuthOK
        '
        Me.lblAuthOK.AutoSize = True
        Me.lblAuthOK.BackColor = System.Drawing.Color.Transparent
        Me.lblAuthOK.Location = New System.Drawing.Point(924, 12)
        Me.lblAuthOK.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAuthOK.Name = "lblAuthOK"
        Me.lblAuthOK.Size = New System.Drawing.Size(18, 17)
        Me.lblAuthOK.TabIndex = 571
        Me.lblAuthOK.Text = "N"
        Me.lblAuthOK.Visible = False
        '
        'dgItems
        '
        Me.dgItems.AllowUserToAddRows = False
        Me.dgItems.AllowUserToDeleteRows = False
        Me.dgItems.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgItems.BackgroundColor = System.Drawing.Color.White
        Me.dgItems.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.PaleTurquoise
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgItems.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgItems.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTick, Me.hdrFName, Me.hdrGuardID, Me.hdrSL, Me.hdrSDate, Me.hdrChecked, Me.hdrNDate, Me.colStatus, Me.colStat, Me.colStID})
        Me.dgItems.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.dgItems.EnableHeadersVisualStyles = False
        Me.dgItems.GridColor = System.Drawing.Color.CadetBlue
        Me.dgItems.Location = New System.Drawing.Point(2, 58)
        Me.dgItems.Margin = New System.Windows.Forms.Padding(4)
        Me.dgItems.MultiSelect = False
        Me.dgItems.Name = "dgItems"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.PeachPuff
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgItems.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgItems.RowHeadersVisible = False
        Me.dgItems.RowHeadersWidth = 30
        Me.dgItems.ShowCellErrors = False
        Me.dgItems.ShowCellToolTips = False
        Me.dgItems.ShowEditingIcon = False
        Me.dgItems.ShowRowErrors = False
        Me.dgItems.Size = New System.Drawing.Size(1078, 463)
        Me.dgItems.TabIndex = 4
        '
        'colTick
        '
        Me.colTick.FillWeight = 13.0!
        Me.colTick.HeaderText = ""
        Me.colTick.Name = "colTick"
        Me.colTick.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'hdrFName
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.NullValue = Nothing
        Me.hdrFName.DefaultCellStyle = DataGridViewCellStyle5
        Me.hdrFName.FillWeight = 150.0!
        Me.hdrFName.HeaderText = "Full Name"
        Me.hdrFName.Name = "hdrFName"
        Me.hdrFName.ReadOnly = True
        Me.hdrFName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.hdrFName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'hdrGuardID
        '
        Me.hdrGuardID.HeaderText = "GuardID"
        Me.hdrGuardID.Name = "hdrGuardID"
        Me.hdrGuardID.ReadOnly = True
        Me.hdrGuardID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.hdrGuardID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.hdrGuardID.Visible = False
        '
        'hdrSL
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.hdrSL.DefaultCellStyle = DataGridViewCellStyle6
        Me.hdrSL.FillWeight = 60.0!
        Me.hdrSL.HeaderText = "Security Licence"
        Me.hdrSL.Name = "hdrSL"
        Me.hdrSL.ReadOnly = True
        Me.hdrSL.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.hdrSL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'hdrSDate
        '
        Me.hdrSDate.FillWeight = 50.0!
        Me.hdrSDate.HeaderText = "Expiry Date"
        Me.hdrSDate.Name = "hdrSDate"
        Me.hdrSDate.ReadOnly = True
        Me.hdrSDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'hdrChecked
        '
        Me.hdrChecked.FillWeight = 30.0!
        Me.hdrChecked.HeaderText = "Checked"
        Me.hdrChecked.Name = "hdrChecked"
        Me.hdrChecked.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'hdrNDate
        '
        DataGridViewCellStyle7.Format = "d"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.hdrNDate.DefaultCellStyle = DataGridViewCellStyle7
        Me.hdrNDate.FillWeight = 50.0!
        Me.hdrNDate.HeaderText = "Date (ddmmyyyy)"
        Me.hdrNDate.Name = "hdrNDate"
        Me.hdrNDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colStatus
        '
        Me.colStatus.FillWeight = 60.0!
        Me.colStatus.HeaderText = "Status"
        Me.colStatus.Name = "colStatus"
        Me.colStatus.ReadOnly = True
        Me.colStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colStat
        '
        Me.colStat.FillWeight = 13.0!
        Me.colStat.HeaderText = ""
        Me.colStat.Name = "colStat"
        Me.colStat.ReadOnly = True
        '
        'colStID
        '
        Me.colStID.HeaderText = "StID"
        Me.colStID.Name = "colStID"
        Me.colStID.ReadOnly = True
        Me.colStID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colStID.Visible = False
        '
        'lblEncKey
        '
        Me.lblEncKey.AutoSize = True
        Me.lblEncKey.BackColor = System.Drawing.Color.Transparent
        Me.lblEncKey.Location = New System.Drawing.Point(705, 28)
        Me.lblEncKey.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEncKey.Name = "lblEncKey"
        Me.lblEncKey.Size = New System.Drawing.Size(60, 17)
        Me.lblEncKey.TabIndex = 566
        Me.lblEncKey.Text = "Enc Key"
        Me.lblEncKey.Visible = False
        '
        'lblAuth
        '
        Me.lblAuth.AutoSize = True
        Me.lblAuth.BackColor = System.Drawing.Color.Transparent
        Me.lblAuth.Location = New System.Drawing.Point(705, 5)
        Me.lblAuth.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAuth.Name = "lblAuth"
        Me.lblAuth.Size = New System.Drawing.Size(65, 17)
        Me.lblAuth.TabIndex = 564
        Me.lblAuth.Text = "Auth Key"
        Me.lblAuth.Visible = False
        '
        'lblApiKey
        '
        Me.lblApiKey.AutoSize = True
        Me.lblApiKey.BackColor = System.Drawing.Color.Transparent
        Me.lblApiKey.Location = New System.Drawing.Point(598, 5)
        Me.lblApiKey.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblApiKey.Name = "lblApiKey"
        Me.lblApiKey.Size = New System.Drawing.Size(56, 17)
        Me.lblApiKey.TabIndex = 563
        Me.lblApiKey.Text = "Api Key"
        Me.lblApiKey.Visible = False
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.BackColor = System.Drawing.Color.Transparent
        Me.chkAll.Location = New System.Drawing.Point(201, 12)
        Me.chkAll.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(179, 21)
        Me.chkAll.TabIndex = 1
        Me.chkAll.Text = "Include all active guards"
        Me.chkAll.UseVisualStyleBackColor = False
        '
        'cmbState
        '
        Me.cmbState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbState.FormattingEnabled = True
        Me.cmbState.Items.AddRange(New Object() {"All Guards", "NSW Guards"})
        Me.cmbState.Location = New System.Drawing.Point(12, 9)
        Me.cmbState.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbState.Name = "cmbState"
        Me.cmbState.Size = New System.Drawing.Size(159, 24)
        Me.cmbState.TabIndex = 7
        '
        'lblLoad
        '
        Me.lblLoad.AutoSize = True
        Me.lblLoad.BackColor = System.Drawing.Color.Transparent
        Me.lblLoad.Location = New System.Drawing.Point(414, 16)
        Me.lblLoad.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLoad.Name = "lblLoad"
        Me.lblLoad.Size = New System.Drawing.Size(18, 17)
        Me.lblLoad.TabIndex = 761
        Me.lblLoad.Text = "N"
        Me.lblLoad.Visible = False
        '
        'frmLicChk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(1084, 561)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicChk"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Guards Security Licence Check"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.dgTemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dgTemp As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lkbClear As System.Windows.Forms.LinkLabel
    Friend WithEvents lkbchkAll As System.Windows.Forms.LinkLabel
    Friend WithEvents btnValid As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblAuthOK As System.Windows.Forms.Label
    Friend WithEvents dgItems As System.Windows.Forms.DataGridView
    Friend WithEvents lblEncKey As System.Windows.Forms.Label
    Friend WithEvents lblAuth As System.Windows.Forms.Label
    Friend WithEvents lblApiKey As System.Windows.Forms.Label
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents colTick As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents hdrFName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents hdrGuardID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents hdrSL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents hdrSDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents hdrChecked As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents hdrNDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStat As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colStID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmbState As System.Windows.Forms.ComboBox
    Friend WithEvents lblLoad As System.Windows.Forms.Label
End Class
