<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportResults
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
        Me.rdoXMLFile = New System.Windows.Forms.RadioButton()
        Me.rdoDelimitedFile = New System.Windows.Forms.RadioButton()
        Me.rdoFixedLengthFile = New System.Windows.Forms.RadioButton()
        Me.rdoDatabaseTables = New System.Windows.Forms.RadioButton()
        Me.lblFileSpec = New System.Windows.Forms.Label()
        Me.txtFileSpec = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.chkOneFile = New System.Windows.Forms.CheckBox()
        Me.chkIncludeColumnHeader = New System.Windows.Forms.CheckBox()
        Me.lblFieldDelimiter = New System.Windows.Forms.Label()
        Me.txtFieldDelimiter = New System.Windows.Forms.TextBox()
        Me.lblReplaceDelimiter = New System.Windows.Forms.Label()
        Me.txtReplaceDelimiter = New System.Windows.Forms.TextBox()
        Me.lblRecordDelimiter = New System.Windows.Forms.Label()
        Me.txtRecordDelimiter = New System.Windows.Forms.TextBox()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.cmbDatabase = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rdoXMLFile
        '
        Me.rdoXMLFile.Checked = True
        Me.rdoXMLFile.Location = New System.Drawing.Point(12, 12)
        Me.rdoXMLFile.Name = "rdoXMLFile"
        Me.rdoXMLFile.Size = New System.Drawing.Size(200, 20)
        Me.rdoXMLFile.Text = "&XML data and schema files"
        '
        'rdoDelimitedFile
        '
        Me.rdoDelimitedFile.Location = New System.Drawing.Point(12, 34)
        Me.rdoDelimitedFile.Name = "rdoDelimitedFile"
        Me.rdoDelimitedFile.Size = New System.Drawing.Size(200, 20)
        Me.rdoDelimitedFile.Text = "D&elimited text file"
        '
        'rdoFixedLengthFile
        '
        Me.rdoFixedLengthFile.Location = New System.Drawing.Point(12, 56)
        Me.rdoFixedLengthFile.Name = "rdoFixedLengthFile"
        Me.rdoFixedLengthFile.Size = New System.Drawing.Size(200, 20)
        Me.rdoFixedLengthFile.Text = "&Fixed-length text file"
        '
        'rdoDatabaseTables
        '
        Me.rdoDatabaseTables.Location = New System.Drawing.Point(12, 78)
        Me.rdoDatabaseTables.Name = "rdoDatabaseTables"
        Me.rdoDatabaseTables.Size = New System.Drawing.Size(200, 20)
        Me.rdoDatabaseTables.Text = "&Tables in a database"
        '
        'lblFileSpec
        '
        Me.lblFileSpec.Location = New System.Drawing.Point(12, 110)
        Me.lblFileSpec.Name = "lblFileSpec"
        Me.lblFileSpec.Size = New System.Drawing.Size(100, 20)
        Me.lblFileSpec.Text = "File:"
        '
        'txtFileSpec
        '
        Me.txtFileSpec.Location = New System.Drawing.Point(120, 108)
        Me.txtFileSpec.Name = "txtFileSpec"
        Me.txtFileSpec.Size = New System.Drawing.Size(250, 20)
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(376, 106)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(30, 23)
        Me.btnBrowse.Text = "..."
        '
        'chkOneFile
        '
        Me.chkOneFile.Location = New System.Drawing.Point(120, 134)
        Me.chkOneFile.Name = "chkOneFile"
        Me.chkOneFile.Size = New System.Drawing.Size(280, 20)
        Me.chkOneFile.Text = "Both summaries in &one text file"
        '
        'chkIncludeColumnHeader
        '
        Me.chkIncludeColumnHeader.Checked = True
        Me.chkIncludeColumnHeader.Location = New System.Drawing.Point(120, 156)
        Me.chkIncludeColumnHeader.Name = "chkIncludeColumnHeader"
        Me.chkIncludeColumnHeader.Size = New System.Drawing.Size(280, 20)
        Me.chkIncludeColumnHeader.Text = "Include column &headers"
        '
        'lblFieldDelimiter
        '
        Me.lblFieldDelimiter.Location = New System.Drawing.Point(12, 184)
        Me.lblFieldDelimiter.Name = "lblFieldDelimiter"
        Me.lblFieldDelimiter.Size = New System.Drawing.Size(100, 20)
        Me.lblFieldDelimiter.Text = "Field delimiter:"
        '
        'txtFieldDelimiter
        '
        Me.txtFieldDelimiter.Location = New System.Drawing.Point(120, 182)
        Me.txtFieldDelimiter.Name = "txtFieldDelimiter"
        Me.txtFieldDelimiter.Size = New System.Drawing.Size(40, 20)
        Me.txtFieldDelimiter.Text = ","
        '
        'lblReplaceDelimiter
        '
        Me.lblReplaceDelimiter.Location = New System.Drawing.Point(170, 184)
        Me.lblReplaceDelimiter.Name = "lblReplaceDelimiter"
        Me.lblReplaceDelimiter.Size = New System.Drawing.Size(190, 20)
        Me.lblReplaceDelimiter.Text = "Delimiters inside values become:"
        '
        'txtReplaceDelimiter
        '
        Me.txtReplaceDelimiter.Location = New System.Drawing.Point(366, 182)
        Me.txtReplaceDelimiter.Name = "txtReplaceDelimiter"
        Me.txtReplaceDelimiter.Size = New System.Drawing.Size(40, 20)
        Me.txtReplaceDelimiter.Text = " "
        '
        'lblRecordDelimiter
        '
        Me.lblRecordDelimiter.Location = New System.Drawing.Point(12, 212)
        Me.lblRecordDelimiter.Name = "lblRecordDelimiter"
        Me.lblRecordDelimiter.Size = New System.Drawing.Size(348, 20)
        Me.lblRecordDelimiter.Text = "Record delimiter (empty for a line break):"
        '
        'txtRecordDelimiter
        '
        Me.txtRecordDelimiter.Location = New System.Drawing.Point(366, 210)
        Me.txtRecordDelimiter.Name = "txtRecordDelimiter"
        Me.txtRecordDelimiter.Size = New System.Drawing.Size(40, 20)
        '
        'lblDatabase
        '
        Me.lblDatabase.Location = New System.Drawing.Point(12, 240)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(100, 20)
        Me.lblDatabase.Text = "Database:"
        '
        'cmbDatabase
        '
        Me.cmbDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDatabase.Location = New System.Drawing.Point(120, 238)
        Me.cmbDatabase.Name = "cmbDatabase"
        Me.cmbDatabase.Size = New System.Drawing.Size(286, 21)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(226, 272)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(87, 23)
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(319, 272)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 23)
        Me.btnCancel.Text = "Cancel"
        '
        'frmExportResults
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(420, 308)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdoXMLFile, Me.rdoDelimitedFile, Me.rdoFixedLengthFile, Me.rdoDatabaseTables, Me.lblFileSpec, Me.txtFileSpec, Me.btnBrowse, Me.chkOneFile, Me.chkIncludeColumnHeader, Me.lblFieldDelimiter, Me.txtFieldDelimiter, Me.lblReplaceDelimiter, Me.txtReplaceDelimiter, Me.lblRecordDelimiter, Me.txtRecordDelimiter, Me.lblDatabase, Me.cmbDatabase, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportResults"
        Me.ShowInTaskbar = False
        Me.Text = "Save Summaries As"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rdoXMLFile As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDelimitedFile As System.Windows.Forms.RadioButton
    Friend WithEvents rdoFixedLengthFile As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDatabaseTables As System.Windows.Forms.RadioButton
    Friend WithEvents lblFileSpec As System.Windows.Forms.Label
    Friend WithEvents txtFileSpec As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents chkOneFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeColumnHeader As System.Windows.Forms.CheckBox
    Friend WithEvents lblFieldDelimiter As System.Windows.Forms.Label
    Friend WithEvents txtFieldDelimiter As System.Windows.Forms.TextBox
    Friend WithEvents lblReplaceDelimiter As System.Windows.Forms.Label
    Friend WithEvents txtReplaceDelimiter As System.Windows.Forms.TextBox
    Friend WithEvents lblRecordDelimiter As System.Windows.Forms.Label
    Friend WithEvents txtRecordDelimiter As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents cmbDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
