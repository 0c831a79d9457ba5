Imports System
Imports System.Windows.Forms

Partial Class frmCallList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents chDateTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDuration As System.Windows.Forms.ColumnHeader
    Friend WithEvents chNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents chNumberType As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvCallList As System.Windows.Forms.ListView
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem

        Dim ListViewItem_SubItem1 As System.Windows.Forms.ListViewItem.ListViewSubItem = New System.Windows.Forms.ListViewItem.ListViewSubItem
        Dim ListViewItem_SubItem2 As System.Windows.Forms.ListViewItem.ListViewSubItem = New System.Windows.Forms.ListViewItem.ListViewSubItem
        Dim ListViewItem_SubItem3 As System.Windows.Forms.ListViewItem.ListViewSubItem = New System.Windows.Forms.ListViewItem.ListViewSubItem

        ListViewItem2 = New System.Windows.Forms.ListViewItem

        Me.lvCallList = New System.Windows.Forms.ListView
        Me.chDateTime = New System.Windows.Forms.ColumnHeader
        Me.chName = New System.Windows.Forms.ColumnHeader
        Me.chType = New System.Windows.Forms.ColumnHeader
        Me.chDuration = New System.Windows.Forms.ColumnHeader
        Me.chNumber = New System.Windows.Forms.ColumnHeader
        Me.chNumberType = New System.Windows.Forms.ColumnHeader
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuExport = New System.Windows.Forms.MenuItem
        '
        'lvCallList
        '
        Me.lvCallList.Columns.Add(Me.chDateTime)
        Me.lvCallList.Columns.Add(Me.chName)
        Me.lvCallList.Columns.Add(Me.chType)
        Me.lvCallList.Columns.Add(Me.chDuration)
        Me.lvCallList.Columns.Add(Me.chNumber)
        Me.lvCallList.Columns.Add(Me.chNumberType)

        Me.lvCallList.FullRowSelect = True
        Me.lvCallList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable

        ListViewItem_SubItem1.Text = "Chris (Cell)"
        ListViewItem_SubItem2.Text = "O"
        ListViewItem_SubItem3.Text = "22:33"
        ListViewItem1.SubItems.Add(ListViewItem_SubItem1)
        ListViewItem1.SubItems.Add(ListViewItem_SubItem2)
        ListViewItem1.SubItems.Add(ListViewItem_SubItem3)
        ListViewItem1.Text = "30/12 12:00"
        ListViewItem2.Text = "dsfas"

        Me.lvCallList.Items.Add(ListViewItem1)
        Me.lvCallList.Items.Add(ListViewItem2)
        Me.lvCallList.Size = New System.Drawing.Size(240, 272)

        Me.lvCallList.View = System.Windows.Forms.View.Details
        '
        'chDateTime
        '
        Me.chDateTime.Text = "Date/Time"
        Me.chDateTime.Width = 76
        '
        'chName
        '
        Me.chName.Text = "Name"
        Me.chName.Width = 83
        '
        'chType
        '
        Me.chType.Text = "Type"
        Me.chType.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chType.Width = 21
        '
        'chDuration
        '
        Me.chDuration.Text = "Duration"
        Me.chDuration.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chDuration.Width = 44
        '
        'chNumber
        '
        Me.chNumber.Text = "Number"
        Me.chNumber.Width = 0
        '
        'chNumberType
        '
        Me.chNumberType.Text = "NumberType"
        Me.chNumberType.Width = 0
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuTools)
        '
        'mnuTools
        '
        Me.mnuTools.MenuItems.Add(Me.mnuExport)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuExport
        '
        Me.mnuExport.Text = "E&xport"
        '
        'frmCallList
        '
        Me.Controls.Add(Me.lvCallList)
        Me.Menu = Me.MainMenu1
        Me.Text = "Call List"

    End Sub

End Class
