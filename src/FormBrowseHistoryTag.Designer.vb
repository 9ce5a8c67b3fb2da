<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBrowseHistoryTag
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TreeViewServices As System.Windows.Forms.TreeView
    Friend WithEvents TreeViewTags As System.Windows.Forms.TreeView
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ContextMenuTags As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemExpandAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCollapseAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemExpandGroup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCollapseGroup As System.Windows.Forms.MenuItem
    Friend WithEvents ImageListforServices As System.Windows.Forms.ImageList
    Friend WithEvents TextBoxHistoryTag As System.Windows.Forms.TextBox
    Friend WithEvents ImageListMedium As System.Windows.Forms.ImageList
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents LabelNetworkNodeTip As System.Windows.Forms.Label
    Friend WithEvents ButtonSelectNode As System.Windows.Forms.Button
    Friend WithEvents TextBoxSelectedNode As System.Windows.Forms.TextBox
    Friend WithEvents LabelSelectedNode As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBrowseHistoryTag))
        Me.TreeViewServices = New System.Windows.Forms.TreeView
        Me.ImageListforServices = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeViewTags = New System.Windows.Forms.TreeView
        Me.ContextMenuTags = New System.Windows.Forms.ContextMenu
        Me.MenuItemExpandAll = New System.Windows.Forms.MenuItem
        Me.MenuItemCollapseAll = New System.Windows.Forms.MenuItem
        Me.MenuItemExpandGroup = New System.Windows.Forms.MenuItem
        Me.MenuItemCollapseGroup = New System.Windows.Forms.MenuItem
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ImageListMedium = New System.Windows.Forms.ImageList(Me.components)
        Me.TextBoxHistoryTag = New System.Windows.Forms.TextBox
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.LabelNetworkNodeTip = New System.Windows.Forms.Label
        Me.ButtonSelectNode = New System.Windows.Forms.Button
        Me.TextBoxSelectedNode = New System.Windows.Forms.TextBox
        Me.LabelSelectedNode = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeViewServices
        '
        Me.TreeViewServices.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeViewServices.ImageIndex = 0
        Me.TreeViewServices.ImageList = Me.ImageListforServices
        Me.TreeViewServices.Location = New System.Drawing.Point(2, 2)
        Me.TreeViewServices.Name = "TreeViewServices"
        Me.TreeViewServices.SelectedImageIndex = 6
        Me.TreeViewServices.Size = New System.Drawing.Size(200, 292)
        Me.TreeViewServices.TabIndex = 2
        '
        'ImageListforServices
        '
        Me.ImageListforServices.ImageStream = CType(resources.GetObject("ImageListforServices.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListforServices.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListforServices.Images.SetKeyName(0, "")
        Me.ImageListforServices.Images.SetKeyName(1, "")
        Me.ImageListforServices.Images.SetKeyName(2, "")
        Me.ImageListforServices.Images.SetKeyName(3, "")
        Me.ImageListforServices.Images.SetKeyName(4, "")
        Me.ImageListforServices.Images.SetKeyName(5, "")
        Me.ImageListforServices.Images.SetKeyName(6, "")
        Me.ImageListforServices.Images.SetKeyName(7, "")
        Me.ImageListforServices.Images.SetKeyName(8, "")
        Me.ImageListforServices.Images.SetKeyName(9, "")
        Me.ImageListforServices.Images.SetKeyName(10, "")
        Me.ImageListforServices.Images.SetKeyName(11, "")
        '
        'TreeViewTags
        '
        Me.TreeViewTags.ContextMenu = Me.ContextMenuTags
        Me.TreeViewTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewTags.HideSelection = False
        Me.TreeViewTags.ImageIndex = 0
        Me.TreeViewTags.ImageList = Me.ImageListforServices
        Me.TreeViewTags.Location = New System.Drawing.Point(210, 2)
        Me.TreeViewTags.Name = "TreeViewTags"
        Me.TreeViewTags.PathSeparator = "."
        Me.TreeViewTags.SelectedImageIndex = 6
        Me.TreeViewTags.Size = New System.Drawing.Size(364, 292)
        Me.TreeViewTags.TabIndex = 3
        '
        'ContextMenuTags
        '
        Me.ContextMenuTags.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemExpandAll, Me.MenuItemCollapseAll, Me.MenuItemExpandGroup, Me.MenuItemCollapseGroup})
        '
        'MenuItemExpandAll
        '
        Me.MenuItemExpandAll.Index = 0
        Me.MenuItemExpandAll.Text = "Expand All"
        '
        'MenuItemCollapseAll
        '
        Me.MenuItemCollapseAll.Index = 1
        Me.MenuItemCollapseAll.Text = "Collapse All"
        '
        'MenuItemExpandGroup
        '
        Me.MenuItemExpandGroup.Index = 2
        Me.MenuItemExpandGroup.Text = "Expand Group"
        '
        'MenuItemCollapseGroup
        '
        Me.MenuItemCollapseGroup.Index = 3
        Me.MenuItemCollapseGroup.Text = "Collapse Group"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonOK.ImageIndex = 0
        Me.ButtonOK.ImageList = Me.ImageListMedium
        Me.ButtonOK.Location = New System.Drawing.Point(7, 354)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(97, 34)
        Me.ButtonOK.TabIndex = 4
        Me.ButtonOK.Text = "OK"
        '
        'ImageListMedium
        '
        Me.ImageListMedium.ImageStream = CType(resources.GetObject("ImageListMedium.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMedium.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMedium.Images.SetKeyName(0, "")
        Me.ImageListMedium.Images.SetKeyName(1, "")
        '
        'TextBoxHistoryTag
        '
        Me.TextBoxHistoryTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxHistoryTag.Location = New System.Drawing.Point(107, 361)
        Me.TextBoxHistoryTag.Name = "TextBoxHistoryTag"
        Me.TextBoxHistoryTag.Size = New System.Drawing.Size(365, 20)
        Me.TextBoxHistoryTag.TabIndex = 5
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonCancel.ImageIndex = 1
        Me.ButtonCancel.ImageList = Me.ImageListMedium
        Me.ButtonCancel.Location = New System.Drawing.Point(480, 352)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(96, 34)
        Me.ButtonCancel.TabIndex = 6
        Me.ButtonCancel.Text = " Cancel"
        '
        'LabelNetworkNodeTip
        '
        Me.LabelNetworkNodeTip.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelNetworkNodeTip.Location = New System.Drawing.Point(8, 32)
        Me.LabelNetworkNodeTip.Name = "LabelNetworkNodeTip"
        Me.LabelNetworkNodeTip.Size = New System.Drawing.Size(240, 16)
        Me.LabelNetworkNodeTip.TabIndex = 13
        Me.LabelNetworkNodeTip.Text = "Select localhost, Network Node, or IP Address"
        '
        'ButtonSelectNode
        '
        Me.ButtonSelectNode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSelectNode.Location = New System.Drawing.Point(480, 4)
        Me.ButtonSelectNode.Name = "ButtonSelectNode"
        Me.ButtonSelectNode.Size = New System.Drawing.Size(96, 24)
        Me.ButtonSelectNode.TabIndex = 0
        Me.ButtonSelectNode.Text = "Select"
        '
        'TextBoxSelectedNode
        '
        Me.TextBoxSelectedNode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSelectedNode.Location = New System.Drawing.Point(88, 6)
        Me.TextBoxSelectedNode.Name = "TextBoxSelectedNode"
        Me.TextBoxSelectedNode.Size = New System.Drawing.Size(384, 20)
        Me.TextBoxSelectedNode.TabIndex = 1
        Me.TextBoxSelectedNode.Text = "localhost"
        '
        'LabelSelectedNode
        '
        Me.LabelSelectedNode.Location = New System.Drawing.Point(8, 8)
        Me.LabelSelectedNode.Name = "LabelSelectedNode"
        Me.LabelSelectedNode.Size = New System.Drawing.Size(80, 16)
        Me.LabelSelectedNode.TabIndex = 12
        Me.LabelSelectedNode.Text = "NetworkNode"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TreeViewTags)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.TreeViewServices)
        Me.Panel1.Location = New System.Drawing.Point(0, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel1.Size = New System.Drawing.Size(576, 296)
        Me.Panel1.TabIndex = 14
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(202, 2)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 292)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'FormBrowseHistoryTag
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(579, 395)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LabelNetworkNodeTip)
        Me.Controls.Add(Me.ButtonSelectNode)
        Me.Controls.Add(Me.TextBoxSelectedNode)
        Me.Controls.Add(Me.LabelSelectedNode)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.TextBoxHistoryTag)
        Me.Controls.Add(Me.ButtonOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(400, 200)
        Me.Name = "FormBrowseHistoryTag"
        Me.Text = "Browse History Tag"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
