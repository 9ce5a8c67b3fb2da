Imports System.IO
Imports OPCTrendControl

' The one short example: a form with the trend control docked to fill it, trending tags of the
' stand-in tag service (stubs/TagService) on this machine. Its settings last between runs in a
' configuration file under the user's local application data folder.
Module Example

    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "OPCTrendExample")
        Directory.CreateDirectory(folder)

        Dim trend As New OPCTrendControl.OPCTrendControl()
        trend.ConfigurationFile = Path.Combine(folder, "Example.chart")
        If Not File.Exists(trend.ConfigurationFile) Then
            trend.Pens = {New ClassPen("Area1.Pump.Flow.Value", "localhost"), New ClassPen("Area1.Level.Value", "localhost")}
            trend.SaveConfiguration()
        End If
        trend.Dock = DockStyle.Fill

        Dim form As New Form With {.Text = "OPCTrendControl example", .Width = 1000, .Height = 650}
        form.Controls.Add(trend)
        Application.Run(form)
    End Sub

End Module
