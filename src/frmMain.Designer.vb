Partial Class frmMain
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents miMainNew As System.Windows.Forms.MenuItem
    Friend WithEvents miMainExit As System.Windows.Forms.MenuItem
    Friend WithEvents miMainFAQ As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnMainExit As System.Windows.Forms.Button
    Friend WithEvents btnMainNew As System.Windows.Forms.Button
    Friend WithEvents miMainAbout As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.miMainNew = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.miMainExit = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.miMainFAQ = New System.Windows.Forms.MenuItem
        Me.miMainAbout = New System.Windows.Forms.MenuItem
        Me.btnMainExit = New System.Windows.Forms.Button
        Me.btnMainNew = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem7})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miMainNew, Me.MenuItem4, Me.miMainExit})
        Me.MenuItem1.Text = "Duplicates"
        '
        'miMainNew
        '
        Me.miMainNew.Index = 0
        Me.miMainNew.Text = "Search"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.Text = "-"
        '
        'miMainExit
        '
        Me.miMainExit.Index = 2
        Me.miMainExit.Text = "Exit"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miMainFAQ, Me.miMainAbout})
        Me.MenuItem7.Text = "Help"
        '
        'miMainFAQ
        '
        Me.miMainFAQ.Index = 0
        Me.miMainFAQ.Text = "FAQ"
        '
        'miMainAbout
        '
        Me.miMainAbout.Index = 1
        Me.miMainAbout.Text = "AboutFindDuplicates"
        '
        'btnMainExit
        '
        Me.btnMainExit.Image = CType(resources.GetObject("btnMainExit.Image"), System.Drawing.Image)
        Me.btnMainExit.Location = New System.Drawing.Point(95, 12)
        Me.btnMainExit.Name = "btnMainExit"
        Me.btnMainExit.Size = New System.Drawing.Size(60, 60)
        Me.btnMainExit.TabIndex = 4
        '
        'btnMainNew
        '
        Me.btnMainNew.Image = CType(resources.GetObject("btnMainNew.Image"), System.Drawing.Image)
        Me.btnMainNew.Location = New System.Drawing.Point(19, 12)
        Me.btnMainNew.Name = "btnMainNew"
        Me.btnMainNew.Size = New System.Drawing.Size(60, 60)
        Me.btnMainNew.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnMainNew)
        Me.GroupBox1.Controls.Add(Me.btnMainExit)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(174, 84)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(190, 91)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FindDuplicates"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
