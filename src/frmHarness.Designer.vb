Partial Class frmHarness
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents txtStartDate As System.Windows.Forms.TextBox
    Friend WithEvents txtDoc As System.Windows.Forms.TextBox
    Friend WithEvents cmdQuery As System.Windows.Forms.Button
    Friend WithEvents lstArray As System.Windows.Forms.ListBox
    Friend WithEvents cmdExecute As System.Windows.Forms.Button
    Friend WithEvents fraLocal As System.Windows.Forms.GroupBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtQueryTime As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fraWebService As System.Windows.Forms.GroupBox
    Friend WithEvents updDataCols As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtWSTime As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboInterval As System.Windows.Forms.ComboBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents cmdResponse As System.Windows.Forms.Button
    Friend WithEvents optStates As System.Windows.Forms.RadioButton
    Friend WithEvents optCategories As System.Windows.Forms.RadioButton
    Friend WithEvents fraRows As System.Windows.Forms.GroupBox
    Friend WithEvents lblInterval As System.Windows.Forms.Label
    Friend WithEvents chkRowTotals As System.Windows.Forms.CheckBox
    Friend WithEvents chkColTotals As System.Windows.Forms.CheckBox
    Friend WithEvents lblDataCols As System.Windows.Forms.Label
    Friend WithEvents fraFormat As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRequest As System.Windows.Forms.Button
    Friend WithEvents chkNullToZero As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.cboInterval = New System.Windows.Forms.ComboBox
        Me.fraRows = New System.Windows.Forms.GroupBox
        Me.optCategories = New System.Windows.Forms.RadioButton
        Me.optStates = New System.Windows.Forms.RadioButton
        Me.txtStartDate = New System.Windows.Forms.TextBox
        Me.updDataCols = New System.Windows.Forms.NumericUpDown
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblStartDate = New System.Windows.Forms.Label
        Me.lblDataCols = New System.Windows.Forms.Label
        Me.lblInterval = New System.Windows.Forms.Label
        Me.chkRowTotals = New System.Windows.Forms.CheckBox
        Me.chkColTotals = New System.Windows.Forms.CheckBox
        Me.chkNullToZero = New System.Windows.Forms.CheckBox
        Me.fraFormat = New System.Windows.Forms.GroupBox
        Me.txtDoc = New System.Windows.Forms.TextBox
        Me.cmdRequest = New System.Windows.Forms.Button
        Me.cmdResponse = New System.Windows.Forms.Button
        Me.cmdQuery = New System.Windows.Forms.Button
        Me.lstArray = New System.Windows.Forms.ListBox
        Me.cmdExecute = New System.Windows.Forms.Button
        Me.fraLocal = New System.Windows.Forms.GroupBox
        Me.txtQueryTime = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.fraWebService = New System.Windows.Forms.GroupBox
        Me.txtWSTime = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.fraRows.SuspendLayout()
        CType(Me.updDataCols, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraLocal.SuspendLayout()
        Me.fraWebService.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(80, 24)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(216, 20)
        Me.txtTitle.TabIndex = 0
        Me.txtTitle.Text = "2001 Quarterly Orders by State"
        '
        'cboInterval
        '
        Me.cboInterval.Location = New System.Drawing.Point(216, 56)
        Me.cboInterval.Name = "cboInterval"
        Me.cboInterval.Size = New System.Drawing.Size(80, 22)
        Me.cboInterval.TabIndex = 1
        Me.cboInterval.Text = "Interval"
        '
        'fraRows
        '
        Me.fraRows.Controls.AddRange(New System.Windows.Forms.Control() {Me.optCategories, Me.optStates})
        Me.fraRows.Location = New System.Drawing.Point(11, 115)
        Me.fraRows.Name = "fraRows"
        Me.fraRows.Size = New System.Drawing.Size(113, 64)
        Me.fraRows.TabIndex = 2
        Me.fraRows.TabStop = False
        Me.fraRows.Text = "Row Data"
        '
        'optCategories
        '
        Me.optCategories.Location = New System.Drawing.Point(8, 40)
        Me.optCategories.Name = "optCategories"
        Me.optCategories.Size = New System.Drawing.Size(96, 16)
        Me.optCategories.TabIndex = 1
        Me.optCategories.Text = "By Category"
        '
        'optStates
        '
        Me.optStates.Checked = True
        Me.optStates.Location = New System.Drawing.Point(8, 16)
        Me.optStates.Name = "optStates"
        Me.optStates.Size = New System.Drawing.Size(96, 16)
        Me.optStates.TabIndex = 0
        Me.optStates.TabStop = True
        Me.optStates.Text = "By State"
        '
        'txtStartDate
        '
        Me.txtStartDate.Location = New System.Drawing.Point(80, 56)
        Me.txtStartDate.Name = "txtStartDate"
        Me.txtStartDate.Size = New System.Drawing.Size(64, 20)
        Me.txtStartDate.TabIndex = 3
        Me.txtStartDate.Text = "1/1/2001"
        '
        'updDataCols
        '
        Me.updDataCols.Location = New System.Drawing.Point(80, 88)
        Me.updDataCols.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.updDataCols.Name = "updDataCols"
        Me.updDataCols.Size = New System.Drawing.Size(40, 20)
        Me.updDataCols.TabIndex = 4
        Me.updDataCols.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(13, 27)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(72, 24)
        Me.lblTitle.TabIndex = 5
        Me.lblTitle.Text = "Report Title:"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStartDate
        '
        Me.lblStartDate.Location = New System.Drawing.Point(-3, 59)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(88, 24)
        Me.lblStartDate.TabIndex = 6
        Me.lblStartDate.Text = "Starting Date:"
        Me.lblStartDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDataCols
        '
        Me.lblDataCols.Location = New System.Drawing.Point(-2, 88)
        Me.lblDataCols.Name = "lblDataCols"
        Me.lblDataCols.Size = New System.Drawing.Size(88, 24)
        Me.lblDataCols.TabIndex = 7
        Me.lblDataCols.Text = "Data Columns:"
        Me.lblDataCols.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblInterval
        '
        Me.lblInterval.Location = New System.Drawing.Point(160, 59)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Size = New System.Drawing.Size(56, 24)
        Me.lblInterval.TabIndex = 8
        Me.lblInterval.Text = "Interval:"
        Me.lblInterval.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkRowTotals
        '
        Me.chkRowTotals.Checked = True
        Me.chkRowTotals.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRowTotals.Location = New System.Drawing.Point(191, 107)
        Me.chkRowTotals.Name = "chkRowTotals"
        Me.chkRowTotals.Size = New System.Drawing.Size(96, 16)
        Me.chkRowTotals.TabIndex = 9
        Me.chkRowTotals.Text = "Row Totals"
        '
        'chkColTotals
        '
        Me.chkColTotals.Checked = True
        Me.chkColTotals.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkColTotals.Location = New System.Drawing.Point(191, 131)
        Me.chkColTotals.Name = "chkColTotals"
        Me.chkColTotals.Size = New System.Drawing.Size(96, 16)
        Me.chkColTotals.TabIndex = 10
        Me.chkColTotals.Text = "Column Totals"
        '
        'chkNullToZero
        '
        Me.chkNullToZero.Checked = True
        Me.chkNullToZero.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNullToZero.Location = New System.Drawing.Point(191, 155)
        Me.chkNullToZero.Name = "chkNullToZero"
        Me.chkNullToZero.Size = New System.Drawing.Size(100, 16)
        Me.chkNullToZero.TabIndex = 11
        Me.chkNullToZero.Text = "Null Values = 0"
        '
        'fraFormat
        '
        Me.fraFormat.Location = New System.Drawing.Point(183, 91)
        Me.fraFormat.Name = "fraFormat"
        Me.fraFormat.Size = New System.Drawing.Size(116, 89)
        Me.fraFormat.TabIndex = 12
        Me.fraFormat.TabStop = False
        Me.fraFormat.Text = "Report Format"
        '
        'txtDoc
        '
        Me.txtDoc.Location = New System.Drawing.Point(320, 23)
        Me.txtDoc.Multiline = True
        Me.txtDoc.Name = "txtDoc"
        Me.txtDoc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDoc.Size = New System.Drawing.Size(360, 259)
        Me.txtDoc.TabIndex = 13
        Me.txtDoc.Text = "Request and Response Documents"
        '
        'cmdRequest
        '
        Me.cmdRequest.Location = New System.Drawing.Point(20, 200)
        Me.cmdRequest.Name = "cmdRequest"
        Me.cmdRequest.Size = New System.Drawing.Size(56, 24)
        Me.cmdRequest.TabIndex = 14
        Me.cmdRequest.Text = "&Request"
        '
        'cmdResponse
        '
        Me.cmdResponse.Location = New System.Drawing.Point(21, 251)
        Me.cmdResponse.Name = "cmdResponse"
        Me.cmdResponse.Size = New System.Drawing.Size(179, 24)
        Me.cmdResponse.TabIndex = 15
        Me.cmdResponse.Text = "&Consume XML Web Service"
        '
        'cmdQuery
        '
        Me.cmdQuery.Location = New System.Drawing.Point(86, 200)
        Me.cmdQuery.Name = "cmdQuery"
        Me.cmdQuery.Size = New System.Drawing.Size(46, 24)
        Me.cmdQuery.TabIndex = 16
        Me.cmdQuery.Text = "&Query"
        '
        'lstArray
        '
        Me.lstArray.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstArray.HorizontalScrollbar = True
        Me.lstArray.ItemHeight = 14
        Me.lstArray.Location = New System.Drawing.Point(12, 292)
        Me.lstArray.Name = "lstArray"
        Me.lstArray.Size = New System.Drawing.Size(668, 116)
        Me.lstArray.TabIndex = 17
        '
        'cmdExecute
        '
        Me.cmdExecute.Enabled = False
        Me.cmdExecute.Location = New System.Drawing.Point(144, 200)
        Me.cmdExecute.Name = "cmdExecute"
        Me.cmdExecute.Size = New System.Drawing.Size(56, 24)
        Me.cmdExecute.TabIndex = 18
        Me.cmdExecute.Text = "E&xecute"
        '
        'fraLocal
        '
        Me.fraLocal.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtQueryTime, Me.Label1})
        Me.fraLocal.Location = New System.Drawing.Point(12, 184)
        Me.fraLocal.Name = "fraLocal"
        Me.fraLocal.Size = New System.Drawing.Size(289, 47)
        Me.fraLocal.TabIndex = 19
        Me.fraLocal.TabStop = False
        Me.fraLocal.Text = "Display and Execute Summary Query"
        '
        'txtQueryTime
        '
        Me.txtQueryTime.Location = New System.Drawing.Point(198, 18)
        Me.txtQueryTime.Name = "txtQueryTime"
        Me.txtQueryTime.Size = New System.Drawing.Size(51, 20)
        Me.txtQueryTime.TabIndex = 0
        Me.txtQueryTime.Text = ""
        Me.txtQueryTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(252, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 14)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "secs"
        '
        'fraWebService
        '
        Me.fraWebService.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtWSTime, Me.Label2})
        Me.fraWebService.Location = New System.Drawing.Point(12, 235)
        Me.fraWebService.Name = "fraWebService"
        Me.fraWebService.Size = New System.Drawing.Size(289, 47)
        Me.fraWebService.TabIndex = 21
        Me.fraWebService.TabStop = False
        Me.fraWebService.Text = "Use Client Proxy to Execute Service"
        '
        'txtWSTime
        '
        Me.txtWSTime.Location = New System.Drawing.Point(198, 18)
        Me.txtWSTime.Name = "txtWSTime"
        Me.txtWSTime.Size = New System.Drawing.Size(51, 20)
        Me.txtWSTime.TabIndex = 0
        Me.txtWSTime.Text = ""
        Me.txtWSTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(252, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 14)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "secs"
        '
        'frmHarness
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(692, 421)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdExecute, Me.lstArray, Me.cmdQuery, Me.cmdResponse, Me.cmdRequest, Me.txtDoc, Me.chkNullToZero, Me.chkColTotals, Me.chkRowTotals, Me.lblInterval, Me.updDataCols, Me.lblDataCols, Me.txtStartDate, Me.fraRows, Me.cboInterval, Me.txtTitle, Me.fraFormat, Me.lblStartDate, Me.lblTitle, Me.fraLocal, Me.fraWebService})
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHarness"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MiraLix Consumer Electronics Orders Crosstab Report Test Harness"
        Me.fraRows.ResumeLayout(False)
        CType(Me.updDataCols, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraLocal.ResumeLayout(False)
        Me.fraWebService.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
