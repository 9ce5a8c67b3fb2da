<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormHistoryDates
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents LabelStart As System.Windows.Forms.Label
    Friend WithEvents LabelEnd As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelCustomHistoryField01 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCustomHistoryField01 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCustomHistoryField02 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCustomHistoryField02 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCustomHistoryField03 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCustomHistoryField03 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCustomHistoryField04 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCustomHistoryField04 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCustomHistoryField05 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCustomHistoryField05 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCustomHistoryField06 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCustomHistoryField06 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCustomHistoryField07 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCustomHistoryField07 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCustomHistoryField08 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCustomHistoryField08 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCustomHistoryField09 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCustomHistoryField09 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCustomHistoryField10 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCustomHistoryField10 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxReturnFullHistory As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePickerStart As System.Windows.Forms.DateTimePicker

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormHistoryDates))
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.LabelStart = New System.Windows.Forms.Label
        Me.LabelEnd = New System.Windows.Forms.Label
        Me.DateTimePickerEnd = New System.Windows.Forms.DateTimePicker
        Me.DateTimePickerStart = New System.Windows.Forms.DateTimePicker
        Me.LabelCustomHistoryField01 = New System.Windows.Forms.Label
        Me.TextBoxCustomHistoryField01 = New System.Windows.Forms.TextBox
        Me.TextBoxCustomHistoryField02 = New System.Windows.Forms.TextBox
        Me.LabelCustomHistoryField02 = New System.Windows.Forms.Label
        Me.TextBoxCustomHistoryField03 = New System.Windows.Forms.TextBox
        Me.LabelCustomHistoryField03 = New System.Windows.Forms.Label
        Me.TextBoxCustomHistoryField04 = New System.Windows.Forms.TextBox
        Me.LabelCustomHistoryField04 = New System.Windows.Forms.Label
        Me.TextBoxCustomHistoryField05 = New System.Windows.Forms.TextBox
        Me.LabelCustomHistoryField05 = New System.Windows.Forms.Label
        Me.TextBoxCustomHistoryField06 = New System.Windows.Forms.TextBox
        Me.LabelCustomHistoryField06 = New System.Windows.Forms.Label
        Me.TextBoxCustomHistoryField07 = New System.Windows.Forms.TextBox
        Me.LabelCustomHistoryField07 = New System.Windows.Forms.Label
        Me.TextBoxCustomHistoryField08 = New System.Windows.Forms.TextBox
        Me.LabelCustomHistoryField08 = New System.Windows.Forms.Label
        Me.TextBoxCustomHistoryField09 = New System.Windows.Forms.TextBox
        Me.LabelCustomHistoryField09 = New System.Windows.Forms.Label
        Me.TextBoxCustomHistoryField10 = New System.Windows.Forms.TextBox
        Me.LabelCustomHistoryField10 = New System.Windows.Forms.Label
        Me.CheckBoxReturnFullHistory = New System.Windows.Forms.CheckBox
        Me.SuspendLayout
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonOK.ImageIndex = 0
        Me.ButtonOK.ImageList = Me.ImageList24
        Me.ButtonOK.Location = New System.Drawing.Point(16, 385)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(104, 48)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "OK"
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "")
        Me.ImageList24.Images.SetKeyName(1, "")
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonCancel.ImageIndex = 1
        Me.ButtonCancel.ImageList = Me.ImageList24
        Me.ButtonCancel.Location = New System.Drawing.Point(176, 385)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(104, 48)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "Cancel"
        '
        'LabelStart
        '
        Me.LabelStart.Location = New System.Drawing.Point(8, 20)
        Me.LabelStart.Name = "LabelStart"
        Me.LabelStart.Size = New System.Drawing.Size(32, 16)
        Me.LabelStart.TabIndex = 4
        Me.LabelStart.Text = "Start"
        '
        'LabelEnd
        '
        Me.LabelEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelEnd.Location = New System.Drawing.Point(8, 60)
        Me.LabelEnd.Name = "LabelEnd"
        Me.LabelEnd.Size = New System.Drawing.Size(32, 16)
        Me.LabelEnd.TabIndex = 5
        Me.LabelEnd.Text = "End"
        '
        'DateTimePickerEnd
        '
        Me.DateTimePickerEnd.CustomFormat = "MM/dd/yyyy HH:mm:ss"
        Me.DateTimePickerEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.DateTimePickerEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerEnd.Location = New System.Drawing.Point(64, 56)
        Me.DateTimePickerEnd.Name = "DateTimePickerEnd"
        Me.DateTimePickerEnd.Size = New System.Drawing.Size(192, 24)
        Me.DateTimePickerEnd.TabIndex = 3
        '
        'DateTimePickerStart
        '
        Me.DateTimePickerStart.CustomFormat = "MM/dd/yyyy HH:mm:ss"
        Me.DateTimePickerStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.DateTimePickerStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerStart.Location = New System.Drawing.Point(64, 16)
        Me.DateTimePickerStart.Name = "DateTimePickerStart"
        Me.DateTimePickerStart.Size = New System.Drawing.Size(192, 24)
        Me.DateTimePickerStart.TabIndex = 2
        '
        'LabelCustomHistoryField01
        '
        Me.LabelCustomHistoryField01.AutoSize = true
        Me.LabelCustomHistoryField01.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField01.Location = New System.Drawing.Point(13, 119)
        Me.LabelCustomHistoryField01.Name = "LabelCustomHistoryField01"
        Me.LabelCustomHistoryField01.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField01.TabIndex = 6
        Me.LabelCustomHistoryField01.Text = "Custom History Field 01 ="
        '
        'TextBoxCustomHistoryField01
        '
        Me.TextBoxCustomHistoryField01.Location = New System.Drawing.Point(151, 117)
        Me.TextBoxCustomHistoryField01.Name = "TextBoxCustomHistoryField01"
        Me.TextBoxCustomHistoryField01.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField01.TabIndex = 7
        '
        'TextBoxCustomHistoryField02
        '
        Me.TextBoxCustomHistoryField02.Location = New System.Drawing.Point(151, 143)
        Me.TextBoxCustomHistoryField02.Name = "TextBoxCustomHistoryField02"
        Me.TextBoxCustomHistoryField02.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField02.TabIndex = 9
        '
        'LabelCustomHistoryField02
        '
        Me.LabelCustomHistoryField02.AutoSize = true
        Me.LabelCustomHistoryField02.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField02.Location = New System.Drawing.Point(13, 145)
        Me.LabelCustomHistoryField02.Name = "LabelCustomHistoryField02"
        Me.LabelCustomHistoryField02.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField02.TabIndex = 8
        Me.LabelCustomHistoryField02.Text = "Custom History Field 02 ="
        '
        'TextBoxCustomHistoryField03
        '
        Me.TextBoxCustomHistoryField03.Location = New System.Drawing.Point(151, 169)
        Me.TextBoxCustomHistoryField03.Name = "TextBoxCustomHistoryField03"
        Me.TextBoxCustomHistoryField03.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField03.TabIndex = 11
        '
        'LabelCustomHistoryField03
        '
        Me.LabelCustomHistoryField03.AutoSize = true
        Me.LabelCustomHistoryField03.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField03.Location = New System.Drawing.Point(13, 171)
        Me.LabelCustomHistoryField03.Name = "LabelCustomHistoryField03"
        Me.LabelCustomHistoryField03.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField03.TabIndex = 10
        Me.LabelCustomHistoryField03.Text = "Custom History Field 03 ="
        '
        'TextBoxCustomHistoryField04
        '
        Me.TextBoxCustomHistoryField04.Location = New System.Drawing.Point(152, 195)
        Me.TextBoxCustomHistoryField04.Name = "TextBoxCustomHistoryField04"
        Me.TextBoxCustomHistoryField04.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField04.TabIndex = 13
        '
        'LabelCustomHistoryField04
        '
        Me.LabelCustomHistoryField04.AutoSize = true
        Me.LabelCustomHistoryField04.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField04.Location = New System.Drawing.Point(14, 197)
        Me.LabelCustomHistoryField04.Name = "LabelCustomHistoryField04"
        Me.LabelCustomHistoryField04.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField04.TabIndex = 12
        Me.LabelCustomHistoryField04.Text = "Custom History Field 04 ="
        '
        'TextBoxCustomHistoryField05
        '
        Me.TextBoxCustomHistoryField05.Location = New System.Drawing.Point(151, 221)
        Me.TextBoxCustomHistoryField05.Name = "TextBoxCustomHistoryField05"
        Me.TextBoxCustomHistoryField05.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField05.TabIndex = 15
        '
        'LabelCustomHistoryField05
        '
        Me.LabelCustomHistoryField05.AutoSize = true
        Me.LabelCustomHistoryField05.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField05.Location = New System.Drawing.Point(13, 223)
        Me.LabelCustomHistoryField05.Name = "LabelCustomHistoryField05"
        Me.LabelCustomHistoryField05.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField05.TabIndex = 14
        Me.LabelCustomHistoryField05.Text = "Custom History Field 05 ="
        '
        'TextBoxCustomHistoryField06
        '
        Me.TextBoxCustomHistoryField06.Location = New System.Drawing.Point(151, 247)
        Me.TextBoxCustomHistoryField06.Name = "TextBoxCustomHistoryField06"
        Me.TextBoxCustomHistoryField06.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField06.TabIndex = 17
        '
        'LabelCustomHistoryField06
        '
        Me.LabelCustomHistoryField06.AutoSize = true
        Me.LabelCustomHistoryField06.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField06.Location = New System.Drawing.Point(13, 249)
        Me.LabelCustomHistoryField06.Name = "LabelCustomHistoryField06"
        Me.LabelCustomHistoryField06.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField06.TabIndex = 16
        Me.LabelCustomHistoryField06.Text = "Custom History Field 06 ="
        '
        'TextBoxCustomHistoryField07
        '
        Me.TextBoxCustomHistoryField07.Location = New System.Drawing.Point(151, 273)
        Me.TextBoxCustomHistoryField07.Name = "TextBoxCustomHistoryField07"
        Me.TextBoxCustomHistoryField07.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField07.TabIndex = 19
        '
        'LabelCustomHistoryField07
        '
        Me.LabelCustomHistoryField07.AutoSize = true
        Me.LabelCustomHistoryField07.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField07.Location = New System.Drawing.Point(13, 275)
        Me.LabelCustomHistoryField07.Name = "LabelCustomHistoryField07"
        Me.LabelCustomHistoryField07.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField07.TabIndex = 18
        Me.LabelCustomHistoryField07.Text = "Custom History Field 07 ="
        '
        'TextBoxCustomHistoryField08
        '
        Me.TextBoxCustomHistoryField08.Location = New System.Drawing.Point(151, 299)
        Me.TextBoxCustomHistoryField08.Name = "TextBoxCustomHistoryField08"
        Me.TextBoxCustomHistoryField08.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField08.TabIndex = 21
        '
        'LabelCustomHistoryField08
        '
        Me.LabelCustomHistoryField08.AutoSize = true
        Me.LabelCustomHistoryField08.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField08.Location = New System.Drawing.Point(13, 301)
        Me.LabelCustomHistoryField08.Name = "LabelCustomHistoryField08"
        Me.LabelCustomHistoryField08.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField08.TabIndex = 20
        Me.LabelCustomHistoryField08.Text = "Custom History Field 08 ="
        '
        'TextBoxCustomHistoryField09
        '
        Me.TextBoxCustomHistoryField09.Location = New System.Drawing.Point(151, 325)
        Me.TextBoxCustomHistoryField09.Name = "TextBoxCustomHistoryField09"
        Me.TextBoxCustomHistoryField09.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField09.TabIndex = 23
        '
        'LabelCustomHistoryField09
        '
        Me.LabelCustomHistoryField09.AutoSize = true
        Me.LabelCustomHistoryField09.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField09.Location = New System.Drawing.Point(13, 327)
        Me.LabelCustomHistoryField09.Name = "LabelCustomHistoryField09"
        Me.LabelCustomHistoryField09.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField09.TabIndex = 22
        Me.LabelCustomHistoryField09.Text = "Custom History Field 09 ="
        '
        'TextBoxCustomHistoryField10
        '
        Me.TextBoxCustomHistoryField10.Location = New System.Drawing.Point(151, 351)
        Me.TextBoxCustomHistoryField10.Name = "TextBoxCustomHistoryField10"
        Me.TextBoxCustomHistoryField10.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxCustomHistoryField10.TabIndex = 25
        '
        'LabelCustomHistoryField10
        '
        Me.LabelCustomHistoryField10.AutoSize = true
        Me.LabelCustomHistoryField10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelCustomHistoryField10.Location = New System.Drawing.Point(13, 353)
        Me.LabelCustomHistoryField10.Name = "LabelCustomHistoryField10"
        Me.LabelCustomHistoryField10.Size = New System.Drawing.Size(126, 13)
        Me.LabelCustomHistoryField10.TabIndex = 24
        Me.LabelCustomHistoryField10.Text = "Custom History Field 10 ="
        '
        'CheckBoxReturnFullHistory
        '
        Me.CheckBoxReturnFullHistory.AutoSize = true
        Me.CheckBoxReturnFullHistory.Location = New System.Drawing.Point(15, 89)
        Me.CheckBoxReturnFullHistory.Name = "CheckBoxReturnFullHistory"
        Me.CheckBoxReturnFullHistory.Size = New System.Drawing.Size(186, 17)
        Me.CheckBoxReturnFullHistory.TabIndex = 4
        Me.CheckBoxReturnFullHistory.Text = "Return All Data without Averaging"
        Me.CheckBoxReturnFullHistory.UseVisualStyleBackColor = true
        '
        'FormHistoryDates
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(292, 459)
        Me.ControlBox = false
        Me.Controls.Add(Me.CheckBoxReturnFullHistory)
        Me.Controls.Add(Me.TextBoxCustomHistoryField10)
        Me.Controls.Add(Me.LabelCustomHistoryField10)
        Me.Controls.Add(Me.TextBoxCustomHistoryField09)
        Me.Controls.Add(Me.LabelCustomHistoryField09)
        Me.Controls.Add(Me.TextBoxCustomHistoryField08)
        Me.Controls.Add(Me.LabelCustomHistoryField08)
        Me.Controls.Add(Me.TextBoxCustomHistoryField07)
        Me.Controls.Add(Me.LabelCustomHistoryField07)
        Me.Controls.Add(Me.TextBoxCustomHistoryField06)
        Me.Controls.Add(Me.LabelCustomHistoryField06)
        Me.Controls.Add(Me.TextBoxCustomHistoryField05)
        Me.Controls.Add(Me.LabelCustomHistoryField05)
        Me.Controls.Add(Me.TextBoxCustomHistoryField04)
        Me.Controls.Add(Me.LabelCustomHistoryField04)
        Me.Controls.Add(Me.TextBoxCustomHistoryField03)
        Me.Controls.Add(Me.LabelCustomHistoryField03)
        Me.Controls.Add(Me.TextBoxCustomHistoryField02)
        Me.Controls.Add(Me.LabelCustomHistoryField02)
        Me.Controls.Add(Me.TextBoxCustomHistoryField01)
        Me.Controls.Add(Me.LabelCustomHistoryField01)
        Me.Controls.Add(Me.DateTimePickerEnd)
        Me.Controls.Add(Me.DateTimePickerStart)
        Me.Controls.Add(Me.LabelEnd)
        Me.Controls.Add(Me.LabelStart)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(300, 192)
        Me.Name = "FormHistoryDates"
        Me.Text = "History Selection"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
End Class
