' Plain stand-in for the remote tag service: its tags, history groups and simulated values, read from the
' one data file (tags.xml, format described at its top). Values are a function of the clock only, so live
' and history answers agree.
Imports System.IO
Imports System.Xml

''' <summary>One simulated value: a tag parameter (Path "Group.Tag.Param") or a history field (Path = name).</summary>
Public Class SimPoint
    Public Path As String
    Public Element As XmlElement
    Public Kind As String
    Public TypeName As String
    Public Amplitude, Period, Offset, Phase As Double
    Public Steps As Integer
    Public HistoryNames As String()

    Private Shared ReadOnly TimeBase As New Date(2000, 1, 1)

    Public Sub New(ByVal path As String, ByVal e As XmlElement)
        Me.Path = path
        Element = e
        Kind = e.GetAttribute("sim").ToLower()
        TypeName = If(e.GetAttribute("type") = "", "Double", e.GetAttribute("type"))
        Amplitude = Num(e, "amplitude", 1)
        Period = Num(e, "period", 60)
        Offset = Num(e, "offset", 0)
        Phase = Num(e, "phase", 0)
        Steps = CInt(Num(e, "steps", 5))
        HistoryNames = e.GetAttribute("history").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        For i As Integer = 0 To HistoryNames.Length - 1
            HistoryNames(i) = HistoryNames(i).Trim()
        Next
    End Sub

    Private Shared Function Num(ByVal e As XmlElement, ByVal name As String, ByVal def As Double) As Double
        If e.GetAttribute(name) = "" Then Return def
        Return Double.Parse(e.GetAttribute(name), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The simulated value at time t.</summary>
    Public Function ValueAt(ByVal t As Date) As Double
        Dim u As Double = (t.Subtract(TimeBase).TotalSeconds + Phase) / Period
        Dim f As Double
        Select Case Kind
            Case "ramp"
                f = u - Math.Floor(u)
            Case "sine"
                f = Math.Sin(2 * Math.PI * u)
            Case "square"
                f = If(u - Math.Floor(u) < 0.5, 1, 0)
            Case "steps"
                f = CLng(Math.Floor(u)) Mod Steps
            Case Else
                f = 0
        End Select
        Return Offset + Amplitude * f
    End Function

    ''' <summary>The value as the packet carries it: Integer for type Integer, else Double.</summary>
    Public Function Typed(ByVal v As Double) As Object
        If TypeName = "Integer" Then Return CInt(v)
        Return v
    End Function
End Class

''' <summary>The contents of the data file.</summary>
Public Class TagData
    Public Doc As New XmlDocument
    Public Points As New Dictionary(Of String, SimPoint)
    Public HistoryPoints As New Dictionary(Of String, SimPoint)
    Public HistoryRates As New Dictionary(Of String, Double)
    Public HistoryFields As New Dictionary(Of String, List(Of SimPoint))
    Public ParameterNames As New List(Of String)
    Public ParameterTypes As New List(Of String)

    Public Sub New(ByVal file As String)
        Doc.Load(file)
        For Each h As XmlElement In Doc.DocumentElement.SelectNodes("historyGroup")
            HistoryRates(h.GetAttribute("name")) = Double.Parse(h.GetAttribute("rate"), Globalization.CultureInfo.InvariantCulture)
            HistoryFields(h.GetAttribute("name")) = New List(Of SimPoint)
            For Each f As XmlElement In h.SelectNodes("field")
                HistoryFields(h.GetAttribute("name")).Add(New SimPoint(f.GetAttribute("name"), f))
            Next
        Next
        For Each p As XmlElement In Doc.DocumentElement.SelectNodes("//param")
            Dim path As String = p.GetAttribute("name")
            Dim e As XmlNode = p.ParentNode
            Do While e IsNot Doc.DocumentElement
                path = CType(e, XmlElement).GetAttribute("name") & "." & path
                e = e.ParentNode
            Loop
            Dim point As New SimPoint(path, p)
            Points(path) = point
            For Each h As String In point.HistoryNames
                HistoryPoints(h) = point
            Next
            If Not ParameterNames.Contains(p.GetAttribute("name")) Then
                ParameterNames.Add(p.GetAttribute("name"))
                ParameterTypes.Add(point.TypeName)
            End If
        Next
    End Sub

    Public Function Setting(ByVal name As String) As String
        Return Doc.DocumentElement.GetAttribute(name)
    End Function

    ''' <summary>The point a live tag names: "Group.Tag.Param", "\\node\Group.Tag.Param" or a DirectOPC path
    ''' "DirectOPC:&lt;item&gt;:DirectOPCUpdateRate:..." whose item is a tag path. Nothing when unknown.</summary>
    Public Function Find(ByVal tag As String) As SimPoint
        If tag Is Nothing Then Return Nothing
        If tag.StartsWith("\\") AndAlso tag.IndexOf("\", 2) > 0 Then tag = tag.Substring(tag.IndexOf("\", 2) + 1)
        If tag.StartsWith("DirectOPC:") Then
            tag = tag.Substring(10)
            If tag.IndexOf(":DirectOPCUpdateRate:") >= 0 Then tag = tag.Substring(0, tag.IndexOf(":DirectOPCUpdateRate:"))
        End If
        If Points.ContainsKey(tag) Then Return Points(tag)
        Return Nothing
    End Function

    ''' <summary>The group element of a dotted group path ("" = the top); Nothing when unknown.</summary>
    Public Function FindGroup(ByVal groupPath As String) As XmlElement
        Dim e As XmlElement = Doc.DocumentElement
        If groupPath = "" Then Return e
        For Each part As String In groupPath.Split("."c)
            e = CType(e.SelectSingleNode("group[@name=" & Quote(part) & "]"), XmlElement)
            If e Is Nothing Then Return Nothing
        Next
        Return e
    End Function

    Public Function Names(ByVal parent As XmlElement, ByVal kind As String) As String()
        Dim list As New List(Of String)
        If parent IsNot Nothing Then
            For Each e As XmlElement In parent.SelectNodes(kind)
                list.Add(e.GetAttribute("name"))
            Next
        End If
        Return list.ToArray()
    End Function

    Public Function FindTag(ByVal tagName As String, ByVal groupPath As String) As XmlElement
        Dim g As XmlElement = FindGroup(groupPath)
        If g Is Nothing Then Return Nothing
        Return CType(g.SelectSingleNode("tag[@name=" & Quote(tagName) & "]"), XmlElement)
    End Function

    ''' <summary>An attribute (Desc, Units, ...) of a tag parameter, else of its tag; "" when unknown.</summary>
    Public Function TagAttribute(ByVal parameter As String, ByVal attribute As String, ByVal tagName As String, ByVal groupPath As String) As String
        Dim t As XmlElement = FindTag(tagName, groupPath)
        If t Is Nothing Then Return ""
        Dim p As XmlElement = CType(t.SelectSingleNode("param[@name=" & Quote(parameter) & "]"), XmlElement)
        If p IsNot Nothing AndAlso p.HasAttribute(attribute) Then Return p.GetAttribute(attribute)
        Return t.GetAttribute(attribute)
    End Function

    Private Shared Function Quote(ByVal s As String) As String
        If s.Contains("'") Then Return """" & s & """"
        Return "'" & s & "'"
    End Function

    ''' <summary>The logging rate (seconds) of a history tag "HistoryGroup.Name"; 0 when it is not logged.</summary>
    Public Function LogRate(ByVal historyName As String) As Double
        If Not HistoryPoints.ContainsKey(historyName) Then Return 0
        Dim db As String = historyName.Split("."c)(0)
        If Not HistoryRates.ContainsKey(db) Then Return 0
        Return HistoryRates(db)
    End Function

    ''' <summary>A history sample at t over one step of rate seconds: the average (0), maximum (1) or
    ''' minimum (2) of the values logged from t up to t+rate, or the last one logged before t when none
    ''' falls in it. Nothing for times not yet logged.</summary>
    Public Function HistoryValue(ByVal p As SimPoint, ByVal logRate As Double, ByVal t As Date, ByVal rate As Double, ByVal processing As Integer) As Object
        Dim logRateTicks As Long = CLng(logRate * TimeSpan.TicksPerSecond)
        Dim first As Long = ((t.Ticks + logRateTicks - 1) \ logRateTicks) * logRateTicks
        Dim last As Long = t.Ticks + CLng(rate * TimeSpan.TicksPerSecond)
        If first >= last Then
            first = (t.Ticks \ logRateTicks) * logRateTicks
            last = first + 1
        End If
        If first > Now.Ticks Then Return Nothing
        Dim sum As Double = 0, max As Double = Double.MinValue, min As Double = Double.MaxValue
        Dim count As Integer = 0
        Dim k As Long = first
        Do While k < last AndAlso k <= Now.Ticks
            Dim v As Double = p.ValueAt(New Date(k))
            sum += v
            max = Math.Max(max, v)
            min = Math.Min(min, v)
            count += 1
            k += logRateTicks
        Loop
        Select Case processing
            Case 1
                Return p.Typed(max)
            Case 2
                Return p.Typed(min)
            Case Else
                Return p.Typed(sum / count)
        End Select
    End Function

    ''' <summary>Value of a history tag or field at a logged time t (the last value logged at or before t).</summary>
    Public Function LoggedValue(ByVal p As SimPoint, ByVal logRate As Double, ByVal t As Date) As Object
        Dim logRateTicks As Long = CLng(logRate * TimeSpan.TicksPerSecond)
        Return p.Typed(p.ValueAt(New Date((t.Ticks \ logRateTicks) * logRateTicks)))
    End Function
End Class
