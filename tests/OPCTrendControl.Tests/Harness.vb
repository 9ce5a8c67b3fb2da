Imports System.IO
Imports System.Threading
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports TagService
Imports Xunit

' The tests share one WinForms thread model, one Xvfb display and one in-process tag service.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shows the control on a form as the example program does (pens on "localhost", a configuration file, docked to
''' fill), with the stand-in tag service serving in this process, and drives the message loop for the tests.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public ReadOnly Form As Form
    Public ReadOnly Trend As OPCTrendControl.OPCTrendControl
    Public ReadOnly ConfigurationFile As String
    Private Shared s_Service As TagServer

    ''' <summary>The stand-in tag service, started once on its usual port.</summary>
    Public Shared ReadOnly Property Service As TagServer
        Get
            If s_Service Is Nothing Then s_Service = TagServer.Start("", 58723)
            Return s_Service
        End Get
    End Property

    ''' <summary>Serves again after TagServer.Stop(), as a restarted service would: a new server, no clients.</summary>
    Public Shared Sub RestartService()
        s_Service = TagServer.Start("", 58723)
    End Sub

    ''' <summary>Saves a configuration file with pens on the tags given (and whatever beforeShow sets), then shows the control.</summary>
    Public Sub New(ByVal tagPaths As String(), Optional ByVal beforeShow As Action(Of OPCTrendControl.OPCTrendControl) = Nothing, Optional ByVal modifyMode As Boolean = False)
        TagServer.LicenseMode = 2
        Dim unused = Service
        ConfigurationFile = Path.Combine(Path.GetTempPath(), "opctrend-" & Guid.NewGuid().ToString("N") & ".chart")
        Trend = If(modifyMode, New OPCTrendControl.OPCTrendControl(True), New OPCTrendControl.OPCTrendControl())
        Trend.ConfigurationFile = ConfigurationFile
        Trend.Pens = tagPaths.Select(Function(t) New OPCTrendControl.ClassPen(t, "localhost")).ToArray()
        If beforeShow IsNot Nothing Then beforeShow(Trend)
        Trend.SaveConfiguration()
        Trend.Dock = DockStyle.Fill
        Form = New Form With {.Width = 900, .Height = 600}
        Form.Controls.Add(Trend)
        Form.Show()
        Pump()
    End Sub

    Public ReadOnly Property ChartControl As NChartControl
        Get
            Return Trend.Controls.OfType(Of NChartControl)().First()
        End Get
    End Property

    Public ReadOnly Property Chart As NChart
        Get
            Return ChartControl.Charts(0)
        End Get
    End Property

    Public ReadOnly Property Series(ByVal index As Integer) As NLineSeries
        Get
            Return CType(Chart.Series(index), NLineSeries)
        End Get
    End Property

    Public ReadOnly Property LegendTexts As String()
        Get
            Return ChartControl.Legends(0).Data.Items.Cast(Of NLegendTextCellData)().Select(Function(i) i.Text).ToArray()
        End Get
    End Property

    ''' <summary>Waits until each pen's series holds live values.</summary>
    Public Function WaitForData(Optional ByVal seconds As Double = 20) As Boolean
        Return PumpUntil(Function() Enumerable.Range(0, Trend.Pens.Length).All(Function(i) Series(i).Values.Count > 1), seconds)
    End Function

    ''' <summary>A private field of the control, read as the control keeps it.</summary>
    Public Function Field(ByVal name As String) As Object
        Return GetType(OPCTrendControl.OPCTrendControl).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Trend)
    End Function

    Public Shared Sub Pump(Optional ByVal seconds As Double = 0.3)
        PumpUntil(Function() False, seconds)
    End Sub

    ''' <summary>Runs the message loop until the condition holds or the time is up; returns the condition.</summary>
    Public Shared Function PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 20) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        Loop While Now < deadline
        Return condition()
    End Function

    ''' <summary>
    ''' When a form of type T (a dialog or message box shown modally by the code under test) opens, runs handler on it
    ''' once. Returns a list that receives the text of each form handled.
    ''' </summary>
    Public Shared Function OnDialog(Of T As Form)(ByVal handler As Action(Of T), Optional ByVal typeName As String = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If TypeOf f Is T AndAlso f.Visible AndAlso (typeName Is Nothing OrElse f.GetType().Name = typeName) Then
                        timer.Stop()
                        seen.Add(f.Text & ": " & String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                        handler(CType(f, T))
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Return seen
    End Function

    ''' <summary>Closes the next message box (Mono's "MessageBoxForm"); returns the list that receives its text.</summary>
    Public Shared Function CloseMessageBox() As List(Of String)
        Return OnDialog(Of Form)(Sub(f) f.Close(), "MessageBoxForm")
    End Function

    ''' <summary>Answers the next file dialog (Mono's "DialogForm") with the file name, as a user types it and clicks Save or Open.</summary>
    Public Shared Sub AnswerFileDialog(ByVal fileName As String)
        OnDialog(Of Form)(
            Sub(f)
                Dim all As Control() = Descendants(f).ToArray()
                all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save" OrElse b.Text.Replace("&", "") = "Open").PerformClick()
            End Sub, "DialogForm")
    End Sub

    Public Shared Function Descendants(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    ''' <summary>Opens a menu as a right click would (its Popup handler sets which items show).</summary>
    Public Shared Sub Popup(ByVal menu As Menu)
        menu.GetType().GetMethod("OnPopup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(menu, {EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        Trend.Dispose()
        Form.Dispose()
        Pump(0.1)
        File.Delete(ConfigurationFile)
    End Sub

End Class
