Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents dtStartDate As OpenNETCF.Windows.Forms.DateTimePicker
    Friend WithEvents dtEndDate As OpenNETCF.Windows.Forms.DateTimePicker
    Friend WithEvents chkOutgoing As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncoming As System.Windows.Forms.CheckBox
    Friend WithEvents chkMissed As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkCalOnStart As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As OpenNETCF.Windows.Forms.GroupBox
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbbPlan As System.Windows.Forms.ComboBox
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents lbElapse As System.Windows.Forms.Label
    Friend WithEvents mnuCallUsage As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCallHistory As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRecalculate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents lbUsed As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuRecalculate = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuCallUsage = New System.Windows.Forms.MenuItem
        Me.mnuCallHistory = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.btnCalculate = New System.Windows.Forms.Button
        Me.lbUsed = New System.Windows.Forms.Label
        Me.dtStartDate = New OpenNETCF.Windows.Forms.DateTimePicker
        Me.dtEndDate = New OpenNETCF.Windows.Forms.DateTimePicker
        Me.chkOutgoing = New System.Windows.Forms.CheckBox
        Me.chkIncoming = New System.Windows.Forms.CheckBox
        Me.chkMissed = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkCalOnStart = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New OpenNETCF.Windows.Forms.GroupBox
        Me.btnInfo = New System.Windows.Forms.Button
        Me.cbbPlan = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lbElapse = New System.Windows.Forms.Label
        Me.MainMenu1.MenuItems.Add(Me.mnuView)
        Me.mnuView.MenuItems.Add(Me.mnuRecalculate)
        Me.mnuView.MenuItems.Add(Me.MenuItem2)
        Me.mnuView.MenuItems.Add(Me.mnuCallUsage)
        Me.mnuView.MenuItems.Add(Me.mnuCallHistory)
        Me.mnuView.MenuItems.Add(Me.MenuItem3)
        Me.mnuView.MenuItems.Add(Me.mnuAbout)
        Me.mnuView.Text = "&View"
        Me.mnuRecalculate.Text = "Re-&Calculate"
        Me.MenuItem2.Text = "-"
        Me.mnuCallUsage.Text = "View Call &Usage"
        Me.mnuCallHistory.Text = "View Call &History"
        Me.MenuItem3.Text = "-"
        Me.mnuAbout.Text = "&About"
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(159, 75)
        Me.btnCalculate.Text = "Calculate"
        '
        'lbUsed
        '
        Me.lbUsed.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lbUsed.Location = New System.Drawing.Point(8, 8)
        Me.lbUsed.Size = New System.Drawing.Size(224, 64)
        Me.lbUsed.Text = "hello..."
        '
        'dtStartDate
        '
        Me.dtStartDate.CalendarForeColor = System.Drawing.SystemColors.ControlText
        Me.dtStartDate.CalendarMonthBackground = System.Drawing.SystemColors.Window
        Me.dtStartDate.CalendarTitleBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.dtStartDate.CalendarTitleForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.dtStartDate.CalendarTrailingForeColor = System.Drawing.SystemColors.GrayText
        Me.dtStartDate.CustomFormat = Nothing
        Me.dtStartDate.Format = OpenNETCF.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtStartDate.Location = New System.Drawing.Point(64, 129)
        Me.dtStartDate.MaxDate = New Date(9990, 12, 31, 0, 0, 0, 0)
        Me.dtStartDate.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.dtStartDate.ShowCheckBox = False
        Me.dtStartDate.ShowUpDown = False
        Me.dtStartDate.Size = New System.Drawing.Size(88, 23)
        Me.dtStartDate.Text = "DateTimePicker1"
        Me.dtStartDate.Value = New Date(2005, 2, 18, 7, 54, 12, 197)
        '
        'dtEndDate
        '
        Me.dtEndDate.CalendarForeColor = System.Drawing.SystemColors.ControlText
        Me.dtEndDate.CalendarMonthBackground = System.Drawing.SystemColors.Window
        Me.dtEndDate.CalendarTitleBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.dtEndDate.CalendarTitleForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.dtEndDate.CalendarTrailingForeColor = System.Drawing.SystemColors.GrayText
        Me.dtEndDate.CustomFormat = Nothing
        Me.dtEndDate.Format = OpenNETCF.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtEndDate.Location = New System.Drawing.Point(64, 154)
        Me.dtEndDate.MaxDate = New Date(9990, 12, 31, 0, 0, 0, 0)
        Me.dtEndDate.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.dtEndDate.ShowCheckBox = False
        Me.dtEndDate.ShowUpDown = False
        Me.dtEndDate.Size = New System.Drawing.Size(88, 23)
        Me.dtEndDate.Text = "DateTimePicker2"
        Me.dtEndDate.Value = New Date(2005, 2, 18, 7, 54, 19, 438)
        '
        'chkOutgoing
        '
        Me.chkOutgoing.Checked = True
        Me.chkOutgoing.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOutgoing.Location = New System.Drawing.Point(64, 206)
        Me.chkOutgoing.Size = New System.Drawing.Size(72, 16)
        Me.chkOutgoing.Text = "Outgoing"
        '
        'chkIncoming
        '
        Me.chkIncoming.Location = New System.Drawing.Point(64, 222)
        Me.chkIncoming.Size = New System.Drawing.Size(80, 16)
        Me.chkIncoming.Text = "Incoming"
        '
        'chkMissed
        '
        Me.chkMissed.Location = New System.Drawing.Point(64, 238)
        Me.chkMissed.Size = New System.Drawing.Size(80, 16)
        Me.chkMissed.Text = "Missed"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(27, 135)
        Me.Label1.Size = New System.Drawing.Size(32, 16)
        Me.Label1.Text = "From"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(33, 159)
        Me.Label2.Size = New System.Drawing.Size(24, 20)
        Me.Label2.Text = "To"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(145, 141)
        Me.btnSave.Text = "Save"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(15, 206)
        Me.Label4.Size = New System.Drawing.Size(45, 20)
        Me.Label4.Text = "Include"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkCalOnStart
        '
        Me.chkCalOnStart.Location = New System.Drawing.Point(64, 111)
        Me.chkCalOnStart.Size = New System.Drawing.Size(120, 16)
        Me.chkCalOnStart.Text = "Calculate on start"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnInfo)
        Me.GroupBox1.Controls.Add(Me.cbbPlan)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.btnSave)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 94)
        Me.GroupBox1.Size = New System.Drawing.Size(224, 168)
        Me.GroupBox1.Text = "Settings"
        '
        'btnInfo
        '
        Me.btnInfo.Location = New System.Drawing.Point(176, 85)
        Me.btnInfo.Size = New System.Drawing.Size(40, 21)
        Me.btnInfo.Text = "Info"
        '
        'cbbPlan
        '
        Me.cbbPlan.Items.Add("DTAC - Happy")
        Me.cbbPlan.Items.Add("DTAC - My")
        Me.cbbPlan.Items.Add("DTAC - ZAD")
        Me.cbbPlan.Items.Add("GSM")
        Me.cbbPlan.Location = New System.Drawing.Point(56, 86)
        Me.cbbPlan.Size = New System.Drawing.Size(112, 22)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(20, 89)
        Me.Label3.Size = New System.Drawing.Size(32, 15)
        Me.Label3.Text = "Plan"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbElapse
        '
        Me.lbElapse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lbElapse.Location = New System.Drawing.Point(8, 77)
        Me.lbElapse.Size = New System.Drawing.Size(152, 16)
        '
        'frmMain
        '
        Me.Controls.Add(Me.chkMissed)
        Me.Controls.Add(Me.chkIncoming)
        Me.Controls.Add(Me.chkCalOnStart)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkOutgoing)
        Me.Controls.Add(Me.dtEndDate)
        Me.Controls.Add(Me.dtStartDate)
        Me.Controls.Add(Me.btnCalculate)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lbUsed)
        Me.Controls.Add(Me.lbElapse)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Text = "Call Usage"

    End Sub

End Class
