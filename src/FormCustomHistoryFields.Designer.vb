<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCustomHistoryFields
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCustomHistoryFields))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PropertyGridFieldAttributes = New System.Windows.Forms.PropertyGrid
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.ListViewFieldsToAdd = New System.Windows.Forms.ListView
        Me.ColumnHeaderFields = New System.Windows.Forms.ColumnHeader
        Me.ContextMenuStripListOfFields = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteAllFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.TextBoxFieldToAdd = New System.Windows.Forms.TextBox
        Me.ButtonAddField = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ContextMenuStripListOfFields.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel1.Size = New System.Drawing.Size(470, 251)
        Me.Panel1.TabIndex = 13
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.PropertyGridFieldAttributes)
        Me.Panel3.Controls.Add(Me.Splitter3)
        Me.Panel3.Controls.Add(Me.ListViewFieldsToAdd)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(2, 36)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(466, 213)
        Me.Panel3.TabIndex = 2
        '
        'PropertyGridFieldAttributes
        '
        Me.PropertyGridFieldAttributes.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.PropertyGridFieldAttributes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGridFieldAttributes.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGridFieldAttributes.Location = New System.Drawing.Point(208, 0)
        Me.PropertyGridFieldAttributes.Name = "PropertyGridFieldAttributes"
        Me.PropertyGridFieldAttributes.Size = New System.Drawing.Size(258, 213)
        Me.PropertyGridFieldAttributes.TabIndex = 6
        '
        'Splitter3
        '
        Me.Splitter3.Location = New System.Drawing.Point(200, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(8, 213)
        Me.Splitter3.TabIndex = 6
        Me.Splitter3.TabStop = False
        '
        'ListViewFieldsToAdd
        '
        Me.ListViewFieldsToAdd.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderFields})
        Me.ListViewFieldsToAdd.ContextMenuStrip = Me.ContextMenuStripListOfFields
        Me.ListViewFieldsToAdd.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListViewFieldsToAdd.FullRowSelect = True
        Me.ListViewFieldsToAdd.GridLines = True
        Me.ListViewFieldsToAdd.HideSelection = False
        Me.ListViewFieldsToAdd.Location = New System.Drawing.Point(0, 0)
        Me.ListViewFieldsToAdd.Name = "ListViewFieldsToAdd"
        Me.ListViewFieldsToAdd.Size = New System.Drawing.Size(200, 213)
        Me.ListViewFieldsToAdd.TabIndex = 5
        Me.ListViewFieldsToAdd.UseCompatibleStateImageBehavior = False
        Me.ListViewFieldsToAdd.View = System.Windows.Forms.View.List
        '
        'ColumnHeaderFields
        '
        Me.ColumnHeaderFields.Text = "Trend Points"
        Me.ColumnHeaderFields.Width = 300
        '
        'ContextMenuStripListOfFields
        '
        Me.ContextMenuStripListOfFields.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteFieldsToolStripMenuItem, Me.DeleteAllFieldsToolStripMenuItem})
        Me.ContextMenuStripListOfFields.Name = "ContextMenuStripListOfFields"
        Me.ContextMenuStripListOfFields.Size = New System.Drawing.Size(161, 48)
        '
        'DeleteFieldsToolStripMenuItem
        '
        Me.DeleteFieldsToolStripMenuItem.Name = "DeleteFieldsToolStripMenuItem"
        Me.DeleteFieldsToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.DeleteFieldsToolStripMenuItem.Text = "Delete Fields"
        '
        'DeleteAllFieldsToolStripMenuItem
        '
        Me.DeleteAllFieldsToolStripMenuItem.Name = "DeleteAllFieldsToolStripMenuItem"
        Me.DeleteAllFieldsToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.DeleteAllFieldsToolStripMenuItem.Text = "Delete All Fields"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.TextBoxFieldToAdd)
        Me.Panel5.Controls.Add(Me.ButtonAddField)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(2, 2)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel5.Size = New System.Drawing.Size(466, 34)
        Me.Panel5.TabIndex = 3
        '
        'TextBoxFieldToAdd
        '
        Me.TextBoxFieldToAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFieldToAdd.Location = New System.Drawing.Point(8, 8)
        Me.TextBoxFieldToAdd.Name = "TextBoxFieldToAdd"
        Me.TextBoxFieldToAdd.Size = New System.Drawing.Size(278, 20)
        Me.TextBoxFieldToAdd.TabIndex = 5
        '
        'ButtonAddField
        '
        Me.ButtonAddField.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonAddField.Enabled = False
        Me.ButtonAddField.Image = CType(resources.GetObject("ButtonAddField.Image"), System.Drawing.Image)
        Me.ButtonAddField.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonAddField.Location = New System.Drawing.Point(296, 2)
        Me.ButtonAddField.Name = "ButtonAddField"
        Me.ButtonAddField.Size = New System.Drawing.Size(168, 30)
        Me.ButtonAddField.TabIndex = 4
        Me.ButtonAddField.Text = "    Add Field"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonCancel.ImageIndex = 2
        Me.ButtonCancel.Location = New System.Drawing.Point(320, 266)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(136, 32)
        Me.ButtonCancel.TabIndex = 15
        Me.ButtonCancel.Text = " Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonOK.ImageIndex = 1
        Me.ButtonOK.Location = New System.Drawing.Point(10, 266)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(136, 32)
        Me.ButtonOK.TabIndex = 14
        Me.ButtonOK.Text = " OK"
        '
        'FormCustomHistoryFields
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(468, 310)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(476, 344)
        Me.Name = "FormCustomHistoryFields"
        Me.Text = "Define Custom History Fields"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ContextMenuStripListOfFields.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PropertyGridFieldAttributes As System.Windows.Forms.PropertyGrid
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents ListViewFieldsToAdd As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderFields As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents TextBoxFieldToAdd As System.Windows.Forms.TextBox
    Friend WithEvents ButtonAddField As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStripListOfFields As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteFieldsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllFieldsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
