<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearchDefinition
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rdoSearchText = New System.Windows.Forms.RadioButton()
        Me.rdoSearchNumbers = New System.Windows.Forms.RadioButton()
        Me.rdoSearchDates = New System.Windows.Forms.RadioButton()
        Me.txtSearchText = New System.Windows.Forms.TextBox()
        Me.lblNumberRange = New System.Windows.Forms.Label()
        Me.numNumberFrom = New System.Windows.Forms.NumericUpDown()
        Me.numNumberTo = New System.Windows.Forms.NumericUpDown()
        Me.lblDateRange = New System.Windows.Forms.Label()
        Me.pickerDateFrom = New System.Windows.Forms.DateTimePicker()
        Me.pickerDateTo = New System.Windows.Forms.DateTimePicker()
        Me.chkDateFilter = New System.Windows.Forms.CheckBox()
        Me.lblDatabases = New System.Windows.Forms.Label()
        Me.lstDatabases = New System.Windows.Forms.CheckedListBox()
        Me.chkSchedule = New System.Windows.Forms.CheckBox()
        Me.pickerScheduleDate = New System.Windows.Forms.DateTimePicker()
        Me.pickerScheduleTime = New System.Windows.Forms.DateTimePicker()
        Me.chkMaxSearch = New System.Windows.Forms.CheckBox()
        Me.numMaxSearchQuantity = New System.Windows.Forms.NumericUpDown()
        Me.cmbMaxSearchUnit = New System.Windows.Forms.ComboBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.numNumberFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numNumberTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMaxSearchQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rdoSearchText
        '
        Me.rdoSearchText.Checked = True
        Me.rdoSearchText.Location = New System.Drawing.Point(12, 12)
        Me.rdoSearchText.Name = "rdoSearchText"
        Me.rdoSearchText.Size = New System.Drawing.Size(100, 20)
        Me.rdoSearchText.Text = "&Text"
        '
        'txtSearchText
        '
        Me.txtSearchText.Location = New System.Drawing.Point(120, 12)
        Me.txtSearchText.Name = "txtSearchText"
        Me.txtSearchText.Size = New System.Drawing.Size(300, 20)
        '
        'rdoSearchNumbers
        '
        Me.rdoSearchNumbers.Location = New System.Drawing.Point(12, 40)
        Me.rdoSearchNumbers.Name = "rdoSearchNumbers"
        Me.rdoSearchNumbers.Size = New System.Drawing.Size(100, 20)
        Me.rdoSearchNumbers.Text = "&Numbers"
        '
        'numNumberFrom
        '
        Me.numNumberFrom.DecimalPlaces = 4
        Me.numNumberFrom.Location = New System.Drawing.Point(120, 40)
        Me.numNumberFrom.Maximum = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.numNumberFrom.Minimum = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.numNumberFrom.Name = "numNumberFrom"
        Me.numNumberFrom.Size = New System.Drawing.Size(130, 20)
        '
        'lblNumberRange
        '
        Me.lblNumberRange.Location = New System.Drawing.Point(255, 42)
        Me.lblNumberRange.Name = "lblNumberRange"
        Me.lblNumberRange.Size = New System.Drawing.Size(30, 20)
        Me.lblNumberRange.Text = "to"
        '
        'numNumberTo
        '
        Me.numNumberTo.DecimalPlaces = 4
        Me.numNumberTo.Location = New System.Drawing.Point(290, 40)
        Me.numNumberTo.Maximum = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.numNumberTo.Minimum = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.numNumberTo.Name = "numNumberTo"
        Me.numNumberTo.Size = New System.Drawing.Size(130, 20)
        '
        'rdoSearchDates
        '
        Me.rdoSearchDates.Location = New System.Drawing.Point(12, 68)
        Me.rdoSearchDates.Name = "rdoSearchDates"
        Me.rdoSearchDates.Size = New System.Drawing.Size(100, 20)
        Me.rdoSearchDates.Text = "&Dates"
        '
        'pickerDateFrom
        '
        Me.pickerDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickerDateFrom.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.pickerDateFrom.Location = New System.Drawing.Point(120, 68)
        Me.pickerDateFrom.Name = "pickerDateFrom"
        Me.pickerDateFrom.Size = New System.Drawing.Size(130, 20)
        '
        'lblDateRange
        '
        Me.lblDateRange.Location = New System.Drawing.Point(255, 70)
        Me.lblDateRange.Name = "lblDateRange"
        Me.lblDateRange.Size = New System.Drawing.Size(30, 20)
        Me.lblDateRange.Text = "to"
        '
        'pickerDateTo
        '
        Me.pickerDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickerDateTo.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.pickerDateTo.Location = New System.Drawing.Point(290, 68)
        Me.pickerDateTo.Name = "pickerDateTo"
        Me.pickerDateTo.Size = New System.Drawing.Size(130, 20)
        '
        'chkDateFilter
        '
        Me.chkDateFilter.Location = New System.Drawing.Point(120, 94)
        Me.chkDateFilter.Name = "chkDateFilter"
        Me.chkDateFilter.Size = New System.Drawing.Size(300, 20)
        Me.chkDateFilter.Text = "Text or number search: only rows dated in this range"
        '
        'lblDatabases
        '
        Me.lblDatabases.Location = New System.Drawing.Point(12, 122)
        Me.lblDatabases.Name = "lblDatabases"
        Me.lblDatabases.Size = New System.Drawing.Size(100, 20)
        Me.lblDatabases.Text = "Databases:"
        '
        'lstDatabases
        '
        Me.lstDatabases.CheckOnClick = True
        Me.lstDatabases.Location = New System.Drawing.Point(120, 122)
        Me.lstDatabases.Name = "lstDatabases"
        Me.lstDatabases.Size = New System.Drawing.Size(300, 94)
        '
        'chkSchedule
        '
        Me.chkSchedule.Location = New System.Drawing.Point(12, 226)
        Me.chkSchedule.Name = "chkSchedule"
        Me.chkSchedule.Size = New System.Drawing.Size(100, 20)
        Me.chkSchedule.Text = "&Schedule at"
        '
        'pickerScheduleDate
        '
        Me.pickerScheduleDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.pickerScheduleDate.Location = New System.Drawing.Point(120, 226)
        Me.pickerScheduleDate.Name = "pickerScheduleDate"
        Me.pickerScheduleDate.Size = New System.Drawing.Size(130, 20)
        '
        'pickerScheduleTime
        '
        Me.pickerScheduleTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.pickerScheduleTime.ShowUpDown = True
        Me.pickerScheduleTime.Location = New System.Drawing.Point(290, 226)
        Me.pickerScheduleTime.Name = "pickerScheduleTime"
        Me.pickerScheduleTime.Size = New System.Drawing.Size(130, 20)
        '
        'chkMaxSearch
        '
        Me.chkMaxSearch.Location = New System.Drawing.Point(12, 254)
        Me.chkMaxSearch.Name = "chkMaxSearch"
        Me.chkMaxSearch.Size = New System.Drawing.Size(100, 20)
        Me.chkMaxSearch.Text = "Stop &after"
        '
        'numMaxSearchQuantity
        '
        Me.numMaxSearchQuantity.Location = New System.Drawing.Point(120, 254)
        Me.numMaxSearchQuantity.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numMaxSearchQuantity.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMaxSearchQuantity.Name = "numMaxSearchQuantity"
        Me.numMaxSearchQuantity.Size = New System.Drawing.Size(130, 20)
        Me.numMaxSearchQuantity.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'cmbMaxSearchUnit
        '
        Me.cmbMaxSearchUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMaxSearchUnit.Items.AddRange(New Object() {"seconds", "minutes", "hours"})
        Me.cmbMaxSearchUnit.Location = New System.Drawing.Point(290, 254)
        Me.cmbMaxSearchUnit.Name = "cmbMaxSearchUnit"
        Me.cmbMaxSearchUnit.Size = New System.Drawing.Size(130, 21)
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(240, 290)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(87, 23)
        Me.btnSearch.Text = "Sea&rch"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(333, 290)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(87, 23)
        Me.btnClose.Text = "&Close"
        '
        'frmSearchDefinition
        '
        Me.AcceptButton = Me.btnSearch
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(434, 325)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdoSearchText, Me.txtSearchText, Me.rdoSearchNumbers, Me.numNumberFrom, Me.lblNumberRange, Me.numNumberTo, Me.rdoSearchDates, Me.pickerDateFrom, Me.lblDateRange, Me.pickerDateTo, Me.chkDateFilter, Me.lblDatabases, Me.lstDatabases, Me.chkSchedule, Me.pickerScheduleDate, Me.pickerScheduleTime, Me.chkMaxSearch, Me.numMaxSearchQuantity, Me.cmbMaxSearchUnit, Me.btnSearch, Me.btnClose})
        Me.Name = "frmSearchDefinition"
        Me.Text = "Search Definition"
        CType(Me.numNumberFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numNumberTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMaxSearchQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rdoSearchText As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSearchNumbers As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSearchDates As System.Windows.Forms.RadioButton
    Friend WithEvents txtSearchText As System.Windows.Forms.TextBox
    Friend WithEvents lblNumberRange As System.Windows.Forms.Label
    Friend WithEvents numNumberFrom As System.Windows.Forms.NumericUpDown
    Friend WithEvents numNumberTo As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDateRange As System.Windows.Forms.Label
    Friend WithEvents pickerDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents pickerDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkDateFilter As System.Windows.Forms.CheckBox
    Friend WithEvents lblDatabases As System.Windows.Forms.Label
    Friend WithEvents lstDatabases As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkSchedule As System.Windows.Forms.CheckBox
    Friend WithEvents pickerScheduleDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents pickerScheduleTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkMaxSearch As System.Windows.Forms.CheckBox
    Friend WithEvents numMaxSearchQuantity As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbMaxSearchUnit As System.Windows.Forms.ComboBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
