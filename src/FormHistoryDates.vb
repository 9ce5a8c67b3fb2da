''' <summary>
''' Its only code is a constructor that runs InitializeComponent and nothing else.
''' </summary>
Public Class FormHistoryDates

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
