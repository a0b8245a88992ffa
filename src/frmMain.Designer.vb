<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.lblSearches = New System.Windows.Forms.Label()
        Me.grdSearches = New System.Windows.Forms.DataGridView()
        Me.btnNewSearch = New System.Windows.Forms.Button()
        Me.btnOpenSearch = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.grdSearches, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSearches
        '
        Me.lblSearches.AutoSize = True
        Me.lblSearches.Location = New System.Drawing.Point(12, 9)
        Me.lblSearches.Name = "lblSearches"
        Me.lblSearches.Text = "Saved Searches"
        '
        'grdSearches
        '
        Me.grdSearches.AllowUserToAddRows = False
        Me.grdSearches.AllowUserToDeleteRows = False
        Me.grdSearches.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdSearches.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdSearches.Location = New System.Drawing.Point(12, 28)
        Me.grdSearches.MultiSelect = False
        Me.grdSearches.Name = "grdSearches"
        Me.grdSearches.ReadOnly = True
        Me.grdSearches.RowHeadersVisible = False
        Me.grdSearches.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdSearches.Size = New System.Drawing.Size(500, 300)
        Me.grdSearches.TabIndex = 0
        '
        'btnNewSearch
        '
        Me.btnNewSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewSearch.Location = New System.Drawing.Point(522, 28)
        Me.btnNewSearch.Name = "btnNewSearch"
        Me.btnNewSearch.Size = New System.Drawing.Size(110, 23)
        Me.btnNewSearch.TabIndex = 1
        Me.btnNewSearch.Text = "&New Search..."
        '
        'btnOpenSearch
        '
        Me.btnOpenSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenSearch.Location = New System.Drawing.Point(522, 57)
        Me.btnOpenSearch.Name = "btnOpenSearch"
        Me.btnOpenSearch.Size = New System.Drawing.Size(110, 23)
        Me.btnOpenSearch.TabIndex = 2
        Me.btnOpenSearch.Text = "&Open Search"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(522, 86)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(110, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "E&xit"
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(644, 340)
        Me.Controls.Add(Me.lblSearches)
        Me.Controls.Add(Me.grdSearches)
        Me.Controls.Add(Me.btnNewSearch)
        Me.Controls.Add(Me.btnOpenSearch)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "frmMain"
        Me.Text = "SQL Locator"
        CType(Me.grdSearches, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSearches As System.Windows.Forms.Label
    Friend WithEvents grdSearches As System.Windows.Forms.DataGridView
    Friend WithEvents btnNewSearch As System.Windows.Forms.Button
    Friend WithEvents btnOpenSearch As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
