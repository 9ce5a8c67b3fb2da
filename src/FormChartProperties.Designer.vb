Partial Class FormChartProperties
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
    Friend WithEvents PropertyGridChart As System.Windows.Forms.PropertyGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormChartProperties))
        Me.PropertyGridChart = New System.Windows.Forms.PropertyGrid()
        Me.SuspendLayout()
        '
        'PropertyGridChart
        '
        Me.PropertyGridChart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PropertyGridChart.CommandsVisibleIfAvailable = True
        Me.PropertyGridChart.LargeButtons = False
        Me.PropertyGridChart.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGridChart.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGridChart.Name = "PropertyGridChart"
        Me.PropertyGridChart.Size = New System.Drawing.Size(528, 568)
        Me.PropertyGridChart.TabIndex = 0
        Me.PropertyGridChart.Text = "Chart Properties"
        Me.PropertyGridChart.ViewBackColor = System.Drawing.SystemColors.Window
        Me.PropertyGridChart.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'FormChartProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(528, 568)
        Me.Controls.Add(Me.PropertyGridChart)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormChartProperties"
        Me.Text = "Chart Properties"
        Me.ResumeLayout(False)

    End Sub

End Class
