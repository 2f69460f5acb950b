Partial Public Class Aj_2418
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lvReports As System.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_New As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Open As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Build As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Delete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Copy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Paste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Toolbar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Captions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Icons As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_List As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Details As System.Windows.Forms.MenuItem
    Friend WithEvents List_ContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuPopup_New As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopup_Open As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopup_Build As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopup_Copy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopup_Paste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopup_Delete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Rename As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopup_Rename As System.Windows.Forms.MenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Aj_2418))
        Me.lvReports = New System.Windows.Forms.ListView
        Me.List_ContextMenu = New System.Windows.Forms.ContextMenu
        Me.mnuPopup_New = New System.Windows.Forms.MenuItem
        Me.mnuPopup_Open = New System.Windows.Forms.MenuItem
        Me.mnuPopup_Build = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuPopup_Copy = New System.Windows.Forms.MenuItem
        Me.mnuPopup_Paste = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.mnuPopup_Rename = New System.Windows.Forms.MenuItem
        Me.mnuPopup_Delete = New System.Windows.Forms.MenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFile_New = New System.Windows.Forms.MenuItem
        Me.mnuFile_Open = New System.Windows.Forms.MenuItem
        Me.mnuFile_Build = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuFile_Rename = New System.Windows.Forms.MenuItem
        Me.mnuFile_Delete = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuFile_Exit = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuEdit_Copy = New System.Windows.Forms.MenuItem
        Me.mnuEdit_Paste = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuView_Toolbar = New System.Windows.Forms.MenuItem
        Me.mnuView_Captions = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuView_Icons = New System.Windows.Forms.MenuItem
        Me.mnuView_List = New System.Windows.Forms.MenuItem
        Me.mnuView_Details = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'lvReports
        '
        Me.lvReports.ContextMenu = Me.List_ContextMenu
        Me.lvReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvReports.LabelEdit = True
        Me.lvReports.LargeImageList = Me.ImageList1
        Me.lvReports.Location = New System.Drawing.Point(0, 28)
        Me.lvReports.MultiSelect = False
        Me.lvReports.Name = "lvReports"
        Me.lvReports.Size = New System.Drawing.Size(432, 210)
        Me.lvReports.SmallImageList = Me.ImageList1
        Me.lvReports.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvReports.TabIndex = 0
        Me.lvReports.View = System.Windows.Forms.View.SmallIcon
        '
        'List_ContextMenu
        '
        Me.List_ContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPopup_New, Me.mnuPopup_Open, Me.mnuPopup_Build, Me.MenuItem5, Me.mnuPopup_Copy, Me.mnuPopup_Paste, Me.MenuItem10, Me.mnuPopup_Rename, Me.mnuPopup_Delete})
        '
        'mnuPopup_New
        '
        Me.mnuPopup_New.Index = 0
        Me.mnuPopup_New.Text = "&New..."
        '
        'mnuPopup_Open
        '
        Me.mnuPopup_Open.Index = 1
        Me.mnuPopup_Open.Text = "&Open..."
        '
        'mnuPopup_Build
        '
        Me.mnuPopup_Build.Index = 2
        Me.mnuPopup_Build.Text = "Re&build"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "-"
        '
        'mnuPopup_Copy
        '
        Me.mnuPopup_Copy.Index = 4
        Me.mnuPopup_Copy.Text = "Copy"
        '
        'mnuPopup_Paste
        '
        Me.mnuPopup_Paste.Index = 5
        Me.mnuPopup_Paste.Text = "Paste &Copy"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 6
        Me.MenuItem10.Text = "-"
        '
        'mnuPopup_Rename
        '
        Me.mnuPopup_Rename.Index = 7
        Me.mnuPopup_Rename.Text = "Rena&me"
        '
        'mnuPopup_Delete
        '
        Me.mnuPopup_Delete.Index = 8
        Me.mnuPopup_Delete.Text = "&Delete"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.ToolBarButton2, Me.ToolBarButton3, Me.ToolBarButton4, Me.ToolBarButton5, Me.ToolBarButton6, Me.ToolBarButton7, Me.ToolBarButton8, Me.ToolBarButton9, Me.ToolBarButton10, Me.ToolBarButton11, Me.ToolBarButton12})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(432, 28)
        Me.ToolBar1.TabIndex = 3
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 7
        Me.ToolBarButton1.Tag = "&New..."
        Me.ToolBarButton1.ToolTipText = "New"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 8
        Me.ToolBarButton2.Tag = "&Open..."
        Me.ToolBarButton2.ToolTipText = "Open"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.ImageIndex = 6
        Me.ToolBarButton4.Tag = "Copy"
        Me.ToolBarButton4.ToolTipText = "Copy"
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.ImageIndex = 9
        Me.ToolBarButton5.Tag = "Paste &Copy"
        Me.ToolBarButton5.ToolTipText = "Paste Copy"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.ImageIndex = 5
        Me.ToolBarButton6.Tag = "&Delete"
        Me.ToolBarButton6.ToolTipText = "Delete"
        '
        'ToolBarButton7
        '
        Me.ToolBarButton7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton8
        '
        Me.ToolBarButton8.ImageIndex = 10
        Me.ToolBarButton8.Tag = "Re&build"
        Me.ToolBarButton8.ToolTipText = "Rebuild Selected Report"
        '
        'ToolBarButton9
        '
        Me.ToolBarButton9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton10
        '
        Me.ToolBarButton10.ImageIndex = 3
        Me.ToolBarButton10.Tag = "&Large Icon"
        Me.ToolBarButton10.ToolTipText = "Large Icon"
        '
        'ToolBarButton11
        '
        Me.ToolBarButton11.ImageIndex = 2
        Me.ToolBarButton11.Tag = "Sm&all Icon"
        Me.ToolBarButton11.ToolTipText = "Small Icon"
        '
        'ToolBarButton12
        '
        Me.ToolBarButton12.ImageIndex = 1
        Me.ToolBarButton12.Tag = "&Details"
        Me.ToolBarButton12.ToolTipText = "Details"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile_New, Me.mnuFile_Open, Me.mnuFile_Build, Me.MenuItem6, Me.mnuFile_Rename, Me.mnuFile_Delete, Me.MenuItem8, Me.mnuFile_Exit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFile_New
        '
        Me.mnuFile_New.Index = 0
        Me.mnuFile_New.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuFile_New.Text = "&New..."
        '
        'mnuFile_Open
        '
        Me.mnuFile_Open.Index = 1
        Me.mnuFile_Open.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuFile_Open.Text = "&Open..."
        '
        'mnuFile_Build
        '
        Me.mnuFile_Build.Index = 2
        Me.mnuFile_Build.Text = "Re&build"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "-"
        '
        'mnuFile_Rename
        '
        Me.mnuFile_Rename.Index = 4
        Me.mnuFile_Rename.Text = "Rena&me"
        '
        'mnuFile_Delete
        '
        Me.mnuFile_Delete.Index = 5
        Me.mnuFile_Delete.Text = "&Delete"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 6
        Me.MenuItem8.Text = "-"
        '
        'mnuFile_Exit
        '
        Me.mnuFile_Exit.Index = 7
        Me.mnuFile_Exit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEdit_Copy, Me.mnuEdit_Paste})
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuEdit_Copy
        '
        Me.mnuEdit_Copy.Index = 0
        Me.mnuEdit_Copy.Text = "Copy"
        '
        'mnuEdit_Paste
        '
        Me.mnuEdit_Paste.Index = 1
        Me.mnuEdit_Paste.Text = "Paste &Copy"
        '
        'mnuView
        '
        Me.mnuView.Index = 2
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuView_Toolbar, Me.mnuView_Captions, Me.MenuItem1, Me.mnuView_Icons, Me.mnuView_List, Me.mnuView_Details})
        Me.mnuView.Text = "&View"
        '
        'mnuView_Toolbar
        '
        Me.mnuView_Toolbar.Checked = True
        Me.mnuView_Toolbar.Index = 0
        Me.mnuView_Toolbar.Text = "&Toolbar"
        '
        'mnuView_Captions
        '
        Me.mnuView_Captions.Index = 1
        Me.mnuView_Captions.Text = "&Captions"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "-"
        '
        'mnuView_Icons
        '
        Me.mnuView_Icons.Index = 3
        Me.mnuView_Icons.Text = "&Large Icon"
        '
        'mnuView_List
        '
        Me.mnuView_List.Index = 4
        Me.mnuView_List.Text = "Sm&all Icon"
        '
        'mnuView_Details
        '
        Me.mnuView_Details.Index = 5
        Me.mnuView_Details.Text = "&Details"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
        Me.mnuHelp.Text = "&Help"
        '
        'Aj_2418
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(432, 238)
        Me.Controls.Add(Me.lvReports)
        Me.Controls.Add(Me.ToolBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "Aj_1728"
        Me.ShowInTaskbar = False
        Me.Tag = "Aj_1728"
        Me.Text = "Report Objects"
        Me.ResumeLayout(False)

    End Sub

End Class
