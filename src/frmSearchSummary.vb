Imports System.Data.SqlClient
Imports System.Threading
Imports System.ComponentModel
Imports System.Drawing
Imports System.Deployment.Application

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSearchSummary
    Inherits System.Windows.Forms.Form

    'Class-level variables
    Dim strDBObjectID(0) As String, strObjectType(0) As String
    ''' <summary>
    ''' Each array is declared with upper bound 0, and VB bounds are inclusive, so each starts with
    ''' one element.
    ''' </summary>
    Dim strDatabaseName(0) As String, strOwnerName(0) As String
    Dim strDBObjectType(0) As String, strObjectName(0) As String
    ''' <summary>
    ''' lngRowsCount is the only numeric array in this group; every other class-level array holds
    ''' strings.
    ''' </summary>
    Dim strRowsCount(0) As String, lngRowsCount(0) As Long
    Dim strFoundInd(0) As String, strSearchTextInd(0) As String
    Dim strSearchNumericRangeInd(0) As String, strSearchDateRangeInd(0) As String
    Dim strCheckExistDuration(0) As String, strGetRowCountsDuration(0) As String
    Dim strGetDataDuration(0) As String
    ''' <summary>
    ''' intReturnCode starts at -1 rather than the Integer default of 0, while intTableCount starts
    ''' at 0.
    ''' </summary>
    Dim intReturnCode As Integer = -1, intTableCount As Integer = 0
    ''' <summary>
    ''' With no initializer, these Long fields start at 0.
    ''' </summary>
    Dim lngStartTime As Long, lngEstimateEndTime As Long
    Dim boolIncludeViews As Boolean = False, boolIncludeTables As Boolean = False
    ''' <summary>
    ''' dateSchedule and dateMaxSearchTime have no initializer, so each holds Date's default value,
    ''' DateTime.MinValue, until it is assigned; boolScheduledRunStarted starts False.
    ''' </summary>
    Dim dateSchedule As Date, boolScheduledRunStarted As Boolean
    Dim dateMaxSearchTime As Date
    ''' <summary>
    ''' In VB.NET the As clause applies to every name in the list, so both variables here and in the
    ''' similar lines below are Boolean and start False.
    ''' </summary>
    Dim boolReadyToRunAsyncQuery0, boolReadyToRunAsyncQuery1 As Boolean
    Dim boolReadyToRunAsyncQuery2, boolReadyToRunAsyncQuery3 As Boolean
    Dim boolReadyToRunAsyncQuery4, boolReadyToRunAsyncQuery5 As Boolean
    ''' <summary>
    ''' Together with the six ready flags above, these give two Boolean flags for each suffix 0 to
    ''' 5, all starting False.
    ''' </summary>
    Dim boolCheckForAsyncResults0, boolCheckForAsyncResults1 As Boolean
    Dim boolCheckForAsyncResults2, boolCheckForAsyncResults3 As Boolean
    Dim boolCheckForAsyncResults4, boolCheckForAsyncResults5 As Boolean
    ''' <summary>
    ''' Declared with upper bound 0, so it also starts with one element.
    ''' </summary>
    Dim waitHandles(0) As System.Threading.WaitHandle
    ''' <summary>
    ''' The six IAsyncResult fields start as Nothing.
    ''' </summary>
    Dim AsyncResult0, AsyncResult1 As IAsyncResult
    Dim AsyncResult2, AsyncResult3 As IAsyncResult
    Dim AsyncResult4, AsyncResult5 As IAsyncResult
    ''' <summary>
    ''' Field initializers run before the constructor body, so the six connections and commands
    ''' already exist when InitializeComponent runs.
    ''' </summary>
    Dim connAsync0 As New SqlConnection
    Dim connAsync1 As New SqlConnection
    Dim connAsync2 As New SqlConnection
    Dim connAsync3 As New SqlConnection
    Dim connAsync4 As New SqlConnection
    Dim connAsync5 As New SqlConnection
    ''' <summary>
    ''' Each command is created with no connection and no command text, and ADO.NET throws if a
    ''' command is executed before its Connection and CommandText are set.
    ''' </summary>
    Dim cmdAsync0 As New SqlCommand
    Dim cmdAsync1 As New SqlCommand
    Dim cmdAsync2 As New SqlCommand
    Dim cmdAsync3 As New SqlCommand
    Dim cmdAsync4 As New SqlCommand
    Dim cmdAsync5 As New SqlCommand
    'To save get row counts results
    Dim intTableCountQuery0, intTableCountQuery1 As Integer
    ''' <summary>
    ''' These six Integer fields start at 0, and QueryString below starts as Nothing, not as an
    ''' empty string.
    ''' </summary>
    Dim intTableCountQuery2, intTableCountQuery3 As Integer
    Dim intTableCountQuery4, intTableCountQuery5 As Integer
    Dim QueryString As String

    ''' <summary>
    ''' The WithEvents control fields stay Nothing until InitializeComponent assigns them, so no
    ''' code may touch a control before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' Only the components container is released here. It holds the timers because they
            ' were created with Me.components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Form.Dispose also disposes the child controls in its Controls collection, so the
            ' grids, buttons and status strips are released here.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearchSummary))
        Me.btnStop = New System.Windows.Forms.Button()
        Me.grdFound = New System.Windows.Forms.DataGridView()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblAvailableFound = New System.Windows.Forms.Label()
        Me.lblNotFound = New System.Windows.Forms.Label()
        Me.grdNotFound = New System.Windows.Forms.DataGridView()
        Me.btnGetRowCounts = New System.Windows.Forms.Button()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnGetData = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblFoundCount = New System.Windows.Forms.Label()
        Me.lblNotFoundCount = New System.Windows.Forms.Label()
        Me.TimerExport = New System.Windows.Forms.Timer(Me.components)
        Me.TimerTrackExists = New System.Windows.Forms.Timer(Me.components)
        Me.TimerTrackCounts = New System.Windows.Forms.Timer(Me.components)
        Me.chkShowTotalRecords = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblQueryTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblXofY = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblEstimate = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.StatusStrip3 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus6 = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.grdFound, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdNotFound, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.StatusStrip3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Image = CType(resources.GetObject("btnStop.Image"), System.Drawing.Image)
        Me.btnStop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStop.Location = New System.Drawing.Point(3, 61)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(135, 23)
        Me.btnStop.TabIndex = 6
        Me.btnStop.Text = "Stop &Search"
        Me.btnStop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'grdFound
        '
        Me.grdFound.AllowUserToAddRows = False
        Me.grdFound.AllowUserToDeleteRows = False
        Me.grdFound.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdFound.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFound.Location = New System.Drawing.Point(3, 25)
        Me.grdFound.Name = "grdFound"
        Me.grdFound.ReadOnly = True
        Me.grdFound.RowHeadersVisible = False
        Me.grdFound.RowTemplate.ReadOnly = True
        Me.grdFound.Size = New System.Drawing.Size(570, 235)
        Me.grdFound.TabIndex = 1
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'lblAvailableFound
        '
        Me.lblAvailableFound.AutoSize = True
        Me.lblAvailableFound.Location = New System.Drawing.Point(23, 9)
        Me.lblAvailableFound.Name = "lblAvailableFound"
        Me.lblAvailableFound.Size = New System.Drawing.Size(213, 13)
        Me.lblAvailableFound.TabIndex = 7
        Me.lblAvailableFound.Text = "Tables/Views Searched and Found Results"
        '
        'lblNotFound
        '
        Me.lblNotFound.AutoSize = True
        Me.lblNotFound.Location = New System.Drawing.Point(23, 283)
        Me.lblNotFound.Name = "lblNotFound"
        Me.lblNotFound.Size = New System.Drawing.Size(259, 13)
        Me.lblNotFound.TabIndex = 8
        Me.lblNotFound.Text = "Tables/Views Searched and No Results Were Found"
        '
        'grdNotFound
        '
        Me.grdNotFound.AllowUserToAddRows = False
        Me.grdNotFound.AllowUserToDeleteRows = False
        Me.grdNotFound.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdNotFound.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdNotFound.Location = New System.Drawing.Point(0, 299)
        Me.grdNotFound.Name = "grdNotFound"
        Me.grdNotFound.ReadOnly = True
        Me.grdNotFound.RowHeadersVisible = False
        Me.grdNotFound.RowTemplate.ReadOnly = True
        Me.grdNotFound.Size = New System.Drawing.Size(573, 108)
        Me.grdNotFound.TabIndex = 2
        '
        'btnGetRowCounts
        '
        Me.btnGetRowCounts.Location = New System.Drawing.Point(3, 3)
        Me.btnGetRowCounts.Name = "btnGetRowCounts"
        Me.btnGetRowCounts.Size = New System.Drawing.Size(135, 23)
        Me.btnGetRowCounts.TabIndex = 4
        Me.btnGetRowCounts.Text = "Get &Row Counts"
        Me.btnGetRowCounts.UseVisualStyleBackColor = True
        '
        'Timer2
        '
        Me.Timer2.Interval = 1
        '
        'Timer3
        '
        Me.Timer3.Interval = 1
        '
        'Timer4
        '
        Me.Timer4.Interval = 1
        '
        'Timer6
        '
        Me.Timer6.Interval = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 152.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnGetRowCounts, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnStop, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnGetData, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnExport, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btnClose, 0, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(590, 25)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(144, 156)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'btnGetData
        '
        Me.btnGetData.Location = New System.Drawing.Point(3, 32)
        Me.btnGetData.Name = "btnGetData"
        Me.btnGetData.Size = New System.Drawing.Size(135, 23)
        Me.btnGetData.TabIndex = 5
        Me.btnGetData.Text = "Get &Data..."
        Me.btnGetData.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(3, 90)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(135, 23)
        Me.btnExport.TabIndex = 7
        Me.btnExport.Text = "&Save Summaries As..."
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(3, 119)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(135, 23)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblFoundCount
        '
        Me.lblFoundCount.AutoSize = True
        Me.lblFoundCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFoundCount.Location = New System.Drawing.Point(3, 9)
        Me.lblFoundCount.Name = "lblFoundCount"
        Me.lblFoundCount.Size = New System.Drawing.Size(14, 13)
        Me.lblFoundCount.TabIndex = 55
        Me.lblFoundCount.Text = "0"
        '
        'lblNotFoundCount
        '
        Me.lblNotFoundCount.AutoSize = True
        Me.lblNotFoundCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotFoundCount.Location = New System.Drawing.Point(3, 283)
        Me.lblNotFoundCount.Name = "lblNotFoundCount"
        Me.lblNotFoundCount.Size = New System.Drawing.Size(14, 13)
        Me.lblNotFoundCount.TabIndex = 56
        Me.lblNotFoundCount.Text = "0"
        '
        'TimerExport
        '
        Me.TimerExport.Interval = 1
        '
        'TimerTrackExists
        '
        Me.TimerTrackExists.Interval = 1
        '
        'TimerTrackCounts
        '
        Me.TimerTrackCounts.Interval = 1
        '
        'chkShowTotalRecords
        '
        Me.chkShowTotalRecords.AutoSize = True
        Me.chkShowTotalRecords.Location = New System.Drawing.Point(593, 265)
        Me.chkShowTotalRecords.Name = "chkShowTotalRecords"
        Me.chkShowTotalRecords.Size = New System.Drawing.Size(108, 17)
        Me.chkShowTotalRecords.TabIndex = 9
        Me.chkShowTotalRecords.Text = "Display total rows"
        Me.chkShowTotalRecords.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.SystemColors.Control
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 18)
        '
        'lblQueryTime
        '
        Me.lblQueryTime.Name = "lblQueryTime"
        Me.lblQueryTime.Size = New System.Drawing.Size(41, 19)
        Me.lblQueryTime.Text = "Timer:"
        '
        'lblXofY
        '
        Me.lblXofY.Name = "lblXofY"
        Me.lblXofY.Size = New System.Drawing.Size(183, 19)
        Me.lblXofY.Text = "Searching Through Tables/Views:"
        '
        'lblEstimate
        '
        Me.lblEstimate.Name = "lblEstimate"
        Me.lblEstimate.Size = New System.Drawing.Size(55, 19)
        Me.lblEstimate.Text = "Estimate:"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgressBar1, Me.lblQueryTime, Me.lblXofY, Me.lblEstimate})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 440)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(754, 24)
        Me.StatusStrip1.TabIndex = 24
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(52, 19)
        Me.lblStatus.Text = "lblStatus"
        '
        'lblStatus2
        '
        Me.lblStatus2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.Size = New System.Drawing.Size(62, 19)
        Me.lblStatus2.Text = "lblStatus2"
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.lblStatus2, Me.lblStatus3})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 416)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(754, 24)
        Me.StatusStrip2.TabIndex = 58
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'StatusStrip3
        '
        Me.StatusStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus4, Me.lblStatus5, Me.lblStatus6})
        Me.StatusStrip3.Location = New System.Drawing.Point(0, 392)
        Me.StatusStrip3.Name = "StatusStrip3"
        Me.StatusStrip3.Size = New System.Drawing.Size(754, 24)
        Me.StatusStrip3.TabIndex = 59
        Me.StatusStrip3.Text = "StatusStrip3"
        '
        'lblStatus4
        '
        Me.lblStatus4.Name = "lblStatus4"
        Me.lblStatus4.Size = New System.Drawing.Size(58, 19)
        Me.lblStatus4.Text = "lblStatus4"
        '
        'lblStatus5
        '
        Me.lblStatus5.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.lblStatus5.Name = "lblStatus5"
        Me.lblStatus5.Size = New System.Drawing.Size(62, 19)
        Me.lblStatus5.Text = "lblStatus5"
        '
        'lblStatus3
        '
        Me.lblStatus3.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.lblStatus3.Name = "lblStatus3"
        Me.lblStatus3.Size = New System.Drawing.Size(62, 19)
        Me.lblStatus3.Text = "lblStatus3"
        '
        'lblStatus6
        '
        Me.lblStatus6.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.lblStatus6.Name = "lblStatus6"
        Me.lblStatus6.Size = New System.Drawing.Size(62, 19)
        Me.lblStatus6.Text = "lblStatus6"
        '
        'frmSearchSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.StatusStrip3)
        Me.Controls.Add(Me.chkShowTotalRecords)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.lblNotFoundCount)
        Me.Controls.Add(Me.lblFoundCount)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grdNotFound)
        Me.Controls.Add(Me.lblNotFound)
        Me.Controls.Add(Me.lblAvailableFound)
        Me.Controls.Add(Me.grdFound)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSearchSummary"
        Me.ShowInTaskbar = False
        Me.Text = "Search Summaries for"
        CType(Me.grdFound, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdNotFound, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.StatusStrip3.ResumeLayout(False)
        Me.StatusStrip3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents lets methods with a Handles clause on this field receive its events. Both grids
    ''' are read-only, hide their row headers and block adding or deleting rows.
    ''' </summary>
    Friend WithEvents grdFound As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' btnStop starts disabled, so it cannot be clicked until code sets Enabled to True.
    ''' </summary>
    Friend WithEvents btnStop As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms timer starts with Enabled set to False and raises Tick on the UI thread, so
    ''' a 1 ms Interval only asks for ticks as often as the message loop and the system timer allow.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblAvailableFound As System.Windows.Forms.Label
    Friend WithEvents lblNotFound As System.Windows.Forms.Label
    Friend WithEvents grdNotFound As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' In TableLayoutPanel1 the buttons fill rows 0 to 4 in this order: Get Row Counts, Get Data,
    ''' Stop Search, Save Summaries, Close.
    ''' </summary>
    Friend WithEvents btnGetRowCounts As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    ''' <summary>
    ''' InitializeComponent never sets Timer5's Interval, so it keeps the default of 100 ms while
    ''' the other timers use 1 ms.
    ''' </summary>
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Because it is anchored to the bottom and right, the panel keeps its distance from the form's
    ''' lower-right corner when the form is resized.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' The two bold count labels start at "0" and sit at x 3, level with their headings at x 23 (y
    ''' 9 and y 283).
    ''' </summary>
    Friend WithEvents lblFoundCount As System.Windows.Forms.Label
    Friend WithEvents lblNotFoundCount As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Button
    ''' <summary>
    ''' These three timers also use a 1 ms interval.
    ''' </summary>
    Friend WithEvents TimerExport As System.Windows.Forms.Timer
    Friend WithEvents TimerTrackExists As System.Windows.Forms.Timer
    Friend WithEvents TimerTrackCounts As System.Windows.Forms.Timer
    ''' <summary>
    ''' The check box starts unchecked.
    ''' </summary>
    Friend WithEvents chkShowTotalRecords As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetData As System.Windows.Forms.Button
    ''' <summary>
    ''' The progress bar keeps its default range of 0 to 100, since no Minimum or Maximum is set.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblQueryTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblXofY As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblEstimate As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' The three strips stack at the bottom of the 464-pixel client area, each 24 pixels high:
    ''' StatusStrip3 at y 392, StatusStrip2 at y 416 and StatusStrip1 at y 440, so 392 + 3 × 24 =
    ''' 464.
    ''' </summary>
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' StatusStrip2 holds lblStatus, lblStatus2 and lblStatus3. Every status label except lblStatus
    ''' and lblStatus4 draws a left border that separates it from the label before it.
    ''' </summary>
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' btnClose is the form's CancelButton and has DialogResult Cancel, so pressing Esc triggers
    ''' it.
    ''' </summary>
    Friend WithEvents btnClose As System.Windows.Forms.Button
    ''' <summary>
    ''' StatusStrip3 holds lblStatus4, lblStatus5 and lblStatus6, in that order.
    ''' </summary>
    Friend WithEvents StatusStrip3 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus6 As System.Windows.Forms.ToolStripStatusLabel
End Class
