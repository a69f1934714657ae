Partial Class frmList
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

    Friend WithEvents cmiDuplicates As System.Windows.Forms.MenuItem
    Friend WithEvents cmiClearAllCheckboxes As System.Windows.Forms.MenuItem
    Friend WithEvents tabInfo As System.Windows.Forms.TabPage
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents tabs As System.Windows.Forms.TabControl
    Friend WithEvents tbxSizeTotal As System.Windows.Forms.TextBox
    Friend WithEvents tbxFileTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbxDirectoriesTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbxExactDuplicates As System.Windows.Forms.TextBox
    Friend WithEvents tbxDifferentLengths As System.Windows.Forms.TextBox
    Friend WithEvents tabDuplicates As System.Windows.Forms.TabPage
    Friend WithEvents lvwListDuplicates As System.Windows.Forms.ListView
    Friend WithEvents tabDebugging As System.Windows.Forms.TabPage
    Friend WithEvents lbxDebug As System.Windows.Forms.ListBox
    Friend WithEvents chListDupName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chListDupSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents chListDupPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents miListClose As System.Windows.Forms.MenuItem
    Friend WithEvents ctmDuplicates As System.Windows.Forms.ContextMenu
    Friend WithEvents cmiMoveFile As System.Windows.Forms.MenuItem
    Friend WithEvents fbdMoveFile As System.Windows.Forms.FolderBrowserDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmList))
        Me.tabs = New System.Windows.Forms.TabControl()
        Me.tabDuplicates = New System.Windows.Forms.TabPage()
        Me.lvwListDuplicates = New System.Windows.Forms.ListView()
        Me.chListDupName = New System.Windows.Forms.ColumnHeader()
        Me.chListDupSize = New System.Windows.Forms.ColumnHeader()
        Me.chListDupPath = New System.Windows.Forms.ColumnHeader()
        Me.ctmDuplicates = New System.Windows.Forms.ContextMenu()
        Me.cmiMoveFile = New System.Windows.Forms.MenuItem()
        Me.cmiDuplicates = New System.Windows.Forms.MenuItem()
        Me.tabInfo = New System.Windows.Forms.TabPage()
        Me.tbxDifferentLengths = New System.Windows.Forms.TextBox()
        Me.tbxExactDuplicates = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbxDirectoriesTotal = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbxSizeTotal = New System.Windows.Forms.TextBox()
        Me.tbxFileTotal = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabDebugging = New System.Windows.Forms.TabPage()
        Me.lbxDebug = New System.Windows.Forms.ListBox()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.miListClose = New System.Windows.Forms.MenuItem()
        Me.fbdMoveFile = New System.Windows.Forms.FolderBrowserDialog()
        Me.cmiClearAllCheckboxes = New System.Windows.Forms.MenuItem()
        Me.tabs.SuspendLayout()
        Me.tabDuplicates.SuspendLayout()
        Me.tabInfo.SuspendLayout()
        Me.tabDebugging.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabs
        '
        Me.tabs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabs.Controls.Add(Me.tabDuplicates)
        Me.tabs.Controls.Add(Me.tabInfo)
        Me.tabs.Controls.Add(Me.tabDebugging)
        Me.tabs.Location = New System.Drawing.Point(0, 0)
        Me.tabs.Name = "tabs"
        Me.tabs.SelectedIndex = 0
        Me.tabs.Size = New System.Drawing.Size(576, 470)
        Me.tabs.TabIndex = 0
        '
        'tabDuplicates
        '
        Me.tabDuplicates.Controls.Add(Me.lvwListDuplicates)
        Me.tabDuplicates.Location = New System.Drawing.Point(4, 22)
        Me.tabDuplicates.Name = "tabDuplicates"
        Me.tabDuplicates.Size = New System.Drawing.Size(568, 444)
        Me.tabDuplicates.TabIndex = 3
        Me.tabDuplicates.Text = "Duplicates"
        Me.tabDuplicates.UseVisualStyleBackColor = True
        '
        'lvwListDuplicates
        '
        Me.lvwListDuplicates.Activation = System.Windows.Forms.ItemActivation.TwoClick
        Me.lvwListDuplicates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwListDuplicates.CheckBoxes = True
        Me.lvwListDuplicates.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chListDupName, Me.chListDupSize, Me.chListDupPath})
        Me.lvwListDuplicates.ContextMenu = Me.ctmDuplicates
        Me.lvwListDuplicates.HideSelection = False
        Me.lvwListDuplicates.Location = New System.Drawing.Point(8, 8)
        Me.lvwListDuplicates.MultiSelect = False
        Me.lvwListDuplicates.Name = "lvwListDuplicates"
        Me.lvwListDuplicates.Size = New System.Drawing.Size(552, 430)
        Me.lvwListDuplicates.TabIndex = 0
        Me.lvwListDuplicates.UseCompatibleStateImageBehavior = False
        Me.lvwListDuplicates.View = System.Windows.Forms.View.Details
        '
        'chListDupName
        '
        Me.chListDupName.Text = "Name"
        Me.chListDupName.Width = 160
        '
        'chListDupSize
        '
        Me.chListDupSize.Text = "Size"
        Me.chListDupSize.Width = 80
        '
        'chListDupPath
        '
        Me.chListDupPath.Text = "Path"
        Me.chListDupPath.Width = 300
        '
        'ctmDuplicates
        '
        Me.ctmDuplicates.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmiMoveFile, Me.cmiDuplicates, Me.cmiClearAllCheckboxes})
        '
        'cmiMoveFile
        '
        Me.cmiMoveFile.Index = 0
        Me.cmiMoveFile.Text = "Move files"
        '
        'cmiDuplicates
        '
        Me.cmiDuplicates.Index = 1
        Me.cmiDuplicates.Text = "Check duplicates and smaller"
        '
        'tabInfo
        '
        Me.tabInfo.Controls.Add(Me.tbxDifferentLengths)
        Me.tabInfo.Controls.Add(Me.tbxExactDuplicates)
        Me.tabInfo.Controls.Add(Me.Label5)
        Me.tabInfo.Controls.Add(Me.Label4)
        Me.tabInfo.Controls.Add(Me.tbxDirectoriesTotal)
        Me.tabInfo.Controls.Add(Me.Label3)
        Me.tabInfo.Controls.Add(Me.tbxSizeTotal)
        Me.tabInfo.Controls.Add(Me.tbxFileTotal)
        Me.tabInfo.Controls.Add(Me.Label2)
        Me.tabInfo.Controls.Add(Me.Label1)
        Me.tabInfo.Location = New System.Drawing.Point(4, 22)
        Me.tabInfo.Name = "tabInfo"
        Me.tabInfo.Size = New System.Drawing.Size(568, 444)
        Me.tabInfo.TabIndex = 2
        Me.tabInfo.Text = "Search info"
        Me.tabInfo.UseVisualStyleBackColor = True
        '
        'tbxDifferentLengths
        '
        Me.tbxDifferentLengths.BackColor = System.Drawing.SystemColors.Control
        Me.tbxDifferentLengths.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxDifferentLengths.Location = New System.Drawing.Point(160, 192)
        Me.tbxDifferentLengths.Name = "tbxDifferentLengths"
        Me.tbxDifferentLengths.ReadOnly = True
        Me.tbxDifferentLengths.Size = New System.Drawing.Size(100, 20)
        Me.tbxDifferentLengths.TabIndex = 13
        '
        'tbxExactDuplicates
        '
        Me.tbxExactDuplicates.BackColor = System.Drawing.SystemColors.Control
        Me.tbxExactDuplicates.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxExactDuplicates.Location = New System.Drawing.Point(160, 152)
        Me.tbxExactDuplicates.Name = "tbxExactDuplicates"
        Me.tbxExactDuplicates.ReadOnly = True
        Me.tbxExactDuplicates.Size = New System.Drawing.Size(100, 20)
        Me.tbxExactDuplicates.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(24, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 32)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Duplicates with different lengths"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(24, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 32)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "True duplicates with same length"
        '
        'tbxDirectoriesTotal
        '
        Me.tbxDirectoriesTotal.Location = New System.Drawing.Point(160, 112)
        Me.tbxDirectoriesTotal.Name = "tbxDirectoriesTotal"
        Me.tbxDirectoriesTotal.ReadOnly = True
        Me.tbxDirectoriesTotal.Size = New System.Drawing.Size(100, 20)
        Me.tbxDirectoriesTotal.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 23)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Number of directories"
        '
        'tbxSizeTotal
        '
        Me.tbxSizeTotal.Location = New System.Drawing.Point(160, 72)
        Me.tbxSizeTotal.Name = "tbxSizeTotal"
        Me.tbxSizeTotal.ReadOnly = True
        Me.tbxSizeTotal.Size = New System.Drawing.Size(100, 20)
        Me.tbxSizeTotal.TabIndex = 7
        '
        'tbxFileTotal
        '
        Me.tbxFileTotal.Location = New System.Drawing.Point(160, 32)
        Me.tbxFileTotal.Name = "tbxFileTotal"
        Me.tbxFileTotal.ReadOnly = True
        Me.tbxFileTotal.Size = New System.Drawing.Size(100, 20)
        Me.tbxFileTotal.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 23)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Total size of files"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 23)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Number of files"
        '
        'tabDebugging
        '
        Me.tabDebugging.Controls.Add(Me.lbxDebug)
        Me.tabDebugging.Location = New System.Drawing.Point(4, 22)
        Me.tabDebugging.Name = "tabDebugging"
        Me.tabDebugging.Size = New System.Drawing.Size(568, 444)
        Me.tabDebugging.TabIndex = 4
        Me.tabDebugging.Text = "Debugging"
        Me.tabDebugging.UseVisualStyleBackColor = True
        '
        'lbxDebug
        '
        Me.lbxDebug.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxDebug.Location = New System.Drawing.Point(8, 8)
        Me.lbxDebug.Name = "lbxDebug"
        Me.lbxDebug.Size = New System.Drawing.Size(552, 420)
        Me.lbxDebug.TabIndex = 0
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miListClose})
        Me.MenuItem1.Text = "Search"
        '
        'miListClose
        '
        Me.miListClose.Index = 0
        Me.miListClose.Text = "Close"
        '
        'cmiClearAllCheckboxes
        '
        Me.cmiClearAllCheckboxes.Index = 2
        Me.cmiClearAllCheckboxes.Text = "Clear all checkboxes"
        '
        'frmList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(576, 503)
        Me.Controls.Add(Me.tabs)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmList"
        Me.tabs.ResumeLayout(False)
        Me.tabDuplicates.ResumeLayout(False)
        Me.tabInfo.ResumeLayout(False)
        Me.tabInfo.PerformLayout()
        Me.tabDebugging.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
