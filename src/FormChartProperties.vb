''' <summary>
''' Constructs the form, running InitializeComponent after the base form constructor.
''' </summary>
Public Class FormChartProperties

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
