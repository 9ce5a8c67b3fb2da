' A plain stand-in for the chart library's graphics core (namespace Nevron.GraphicsCore): lengths, ranges,
' fill, stroke and text styles, and the rendering enums. It only keeps what the code sets.
Option Strict On

Namespace Nevron.GraphicsCore

    Public Enum BoundsMode
        None
        Fit
        Stretch
    End Enum

    Public Enum LinePattern
        Solid
        Dash
        Dot
        DashDot
        DashDotDot
    End Enum

    Public Enum NDateTimeUnit
        Millisecond
        Second
        Minute
        Hour
        Day
    End Enum

    Public Enum NRelativeUnit
        Point
        ParentPercentage
    End Enum

    Public Enum RenderDevice
        StandardGdi
        OpenGL
    End Enum

    Public Enum RenderSurface
        Window
        Bitmap
        OpenGL
    End Enum

    Public Enum ShapeRenderingMode
        None
        AntiAlias
    End Enum

    Public Class NFillStyle
        Public ReadOnly Property TransparencyPercent As Integer

        Public Sub SetTransparencyPercent(ByVal percent As Integer)
            _TransparencyPercent = percent
        End Sub
    End Class

    Public Class NColorFillStyle
        Inherits NFillStyle

        Public Property Color As Color

        Public Sub New(ByVal color As Color)
            Me.Color = color
        End Sub
    End Class

    Public Class NFontStyle
        Public Property Font As Font

        Public Sub New(ByVal font As Font)
            Me.Font = font
        End Sub
    End Class

    Public Class NStrokeStyle
        Public Property Pattern As LinePattern = LinePattern.Solid
        Public Property Color As Color = Color.Empty
        Public Property Width As NLength = New NLength(1)
        Public Property Factor As Integer = 1
    End Class

    Public Class NTextStyle
        Public Property FontStyle As NFontStyle = New NFontStyle(SystemFonts.DefaultFont)
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.Black)
    End Class

    Public Structure NLength
        Public ReadOnly Property Value As Single
        Public ReadOnly Property Unit As NRelativeUnit

        Public Sub New(ByVal value As Single)
            Me.New(value, NRelativeUnit.Point)
        End Sub

        Public Sub New(ByVal value As Single, ByVal unit As NRelativeUnit)
            _Value = value
            _Unit = unit
        End Sub
    End Structure

    Public Structure NPointL
        Public ReadOnly Property X As NLength
        Public ReadOnly Property Y As NLength

        Public Sub New(ByVal x As NLength, ByVal y As NLength)
            _X = x
            _Y = y
        End Sub
    End Structure

    Public Structure NSizeL
        Public ReadOnly Property Width As NLength
        Public ReadOnly Property Height As NLength

        Public Sub New(ByVal width As NLength, ByVal height As NLength)
            _Width = width
            _Height = height
        End Sub

        Public Sub New(ByVal width As Single, ByVal height As Single)
            Me.New(New NLength(width), New NLength(height))
        End Sub
    End Structure

    Public Structure NRange1DD
        Public ReadOnly Property Begin As Double
        Public ReadOnly Property [End] As Double

        Public Sub New(ByVal begin As Double, ByVal [end] As Double)
            _Begin = begin
            _End = [end]
        End Sub
    End Structure

    Public Structure NDateTimeSpan
        Public ReadOnly Property Value As Long
        Public ReadOnly Property Unit As NDateTimeUnit

        Public Sub New(ByVal value As Long, ByVal unit As NDateTimeUnit)
            _Value = value
            _Unit = unit
        End Sub
    End Structure

End Namespace
