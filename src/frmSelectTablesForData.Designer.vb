<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectTablesForData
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
        Me.lblTables = New System.Windows.Forms.Label()
        Me.lstTables = New System.Windows.Forms.CheckedListBox()
        Me.btnShowData = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.tabData = New System.Windows.Forms.TabControl()
        Me.SuspendLayout()
        '
        'lblTables
        '
        Me.lblTables.AutoSize = True
        Me.lblTables.Location = New System.Drawing.Point(12, 9)
        Me.lblTables.Name = "lblTables"
        Me.lblTables.Text = "Tables/Views where the search was found"
        '
        'lstTables
        '
        Me.lstTables.CheckOnClick = True
        Me.lstTables.Location = New System.Drawing.Point(12, 28)
        Me.lstTables.Name = "lstTables"
        Me.lstTables.Size = New System.Drawing.Size(560, 94)
        Me.lstTables.TabIndex = 0
        '
        'btnShowData
        '
        Me.btnShowData.Location = New System.Drawing.Point(582, 28)
        Me.btnShowData.Name = "btnShowData"
        Me.btnShowData.Size = New System.Drawing.Size(110, 23)
        Me.btnShowData.TabIndex = 1
        Me.btnShowData.Text = "&Show Data"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(582, 57)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(110, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "&Close"
        '
        'tabData
        '
        Me.tabData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabData.Location = New System.Drawing.Point(12, 132)
        Me.tabData.Name = "tabData"
        Me.tabData.Size = New System.Drawing.Size(680, 300)
        Me.tabData.TabIndex = 3
        '
        'frmSelectTablesForData
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(704, 444)
        Me.Controls.Add(Me.lblTables)
        Me.Controls.Add(Me.lstTables)
        Me.Controls.Add(Me.btnShowData)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.tabData)
        Me.Name = "frmSelectTablesForData"
        Me.ShowInTaskbar = False
        Me.Text = "Get Data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTables As System.Windows.Forms.Label
    Friend WithEvents lstTables As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnShowData As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tabData As System.Windows.Forms.TabControl
End Class
