Partial Class frmNewList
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
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents trvDirectory As System.Windows.Forms.TreeView
    Friend WithEvents lvwDirectories As System.Windows.Forms.ListView
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents btnSelectOne As System.Windows.Forms.Button
    Friend WithEvents btnSelectRecursive As System.Windows.Forms.Button
    Friend WithEvents btnRemoveOne As System.Windows.Forms.Button
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnCreateList As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnExit As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewList))
        Me.trvDirectory = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lvwDirectories = New System.Windows.Forms.ListView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnSelectOne = New System.Windows.Forms.Button()
        Me.btnSelectRecursive = New System.Windows.Forms.Button()
        Me.btnRemoveOne = New System.Windows.Forms.Button()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.btnCreateList = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'trvDirectory
        '
        Me.trvDirectory.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.trvDirectory.HotTracking = True
        Me.trvDirectory.ImageIndex = 0
        Me.trvDirectory.ImageList = Me.ImageList1
        Me.trvDirectory.Location = New System.Drawing.Point(8, 8)
        Me.trvDirectory.Name = "trvDirectory"
        Me.trvDirectory.SelectedImageIndex = 0
        Me.trvDirectory.ShowRootLines = False
        Me.trvDirectory.Size = New System.Drawing.Size(272, 480)
        Me.trvDirectory.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCancel.Location = New System.Drawing.Point(456, 440)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 32)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'lvwDirectories
        '
        Me.lvwDirectories.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.lvwDirectories.Location = New System.Drawing.Point(392, 8)
        Me.lvwDirectories.MultiSelect = False
        Me.lvwDirectories.Name = "lvwDirectories"
        Me.lvwDirectories.Size = New System.Drawing.Size(264, 416)
        Me.lvwDirectories.SmallImageList = Me.ImageList2
        Me.lvwDirectories.TabIndex = 8
        Me.lvwDirectories.UseCompatibleStateImageBehavior = False
        Me.lvwDirectories.View = System.Windows.Forms.View.SmallIcon
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        '
        'btnSelectOne
        '
        Me.btnSelectOne.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnSelectOne.Image = CType(resources.GetObject("btnSelectOne.Image"), System.Drawing.Image)
        Me.btnSelectOne.Location = New System.Drawing.Point(8, 16)
        Me.btnSelectOne.Name = "btnSelectOne"
        Me.btnSelectOne.Size = New System.Drawing.Size(80, 48)
        Me.btnSelectOne.TabIndex = 2
        '
        'btnSelectRecursive
        '
        Me.btnSelectRecursive.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnSelectRecursive.Image = CType(resources.GetObject("btnSelectRecursive.Image"), System.Drawing.Image)
        Me.btnSelectRecursive.Location = New System.Drawing.Point(8, 80)
        Me.btnSelectRecursive.Name = "btnSelectRecursive"
        Me.btnSelectRecursive.Size = New System.Drawing.Size(80, 48)
        Me.btnSelectRecursive.TabIndex = 3
        '
        'btnRemoveOne
        '
        Me.btnRemoveOne.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnRemoveOne.Image = CType(resources.GetObject("btnRemoveOne.Image"), System.Drawing.Image)
        Me.btnRemoveOne.Location = New System.Drawing.Point(8, 144)
        Me.btnRemoveOne.Name = "btnRemoveOne"
        Me.btnRemoveOne.Size = New System.Drawing.Size(80, 48)
        Me.btnRemoveOne.TabIndex = 4
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnRemoveAll.Image = CType(resources.GetObject("btnRemoveAll.Image"), System.Drawing.Image)
        Me.btnRemoveAll.Location = New System.Drawing.Point(8, 208)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(80, 48)
        Me.btnRemoveAll.TabIndex = 5
        '
        'btnCreateList
        '
        Me.btnCreateList.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCreateList.Image = CType(resources.GetObject("btnCreateList.Image"), System.Drawing.Image)
        Me.btnCreateList.Location = New System.Drawing.Point(8, 400)
        Me.btnCreateList.Name = "btnCreateList"
        Me.btnCreateList.Size = New System.Drawing.Size(80, 48)
        Me.btnCreateList.TabIndex = 6
        '
        'Panel2
        '
        Me.Panel2.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.btnSelectOne)
        Me.Panel2.Controls.Add(Me.btnSelectRecursive)
        Me.Panel2.Controls.Add(Me.btnRemoveOne)
        Me.Panel2.Controls.Add(Me.btnRemoveAll)
        Me.Panel2.Controls.Add(Me.btnCreateList)
        Me.Panel2.Location = New System.Drawing.Point(288, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(100, 464)
        Me.Panel2.TabIndex = 14
        '
        'btnExit
        '
        Me.btnExit.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnExit.Location = New System.Drawing.Point(560, 440)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(88, 32)
        Me.btnExit.TabIndex = 15
        Me.btnExit.Text = "Exit"
        '
        'frmNewList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(662, 523)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.lvwDirectories)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.trvDirectory)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNewList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select folders to search for duplicates"
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
