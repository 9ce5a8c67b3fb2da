Imports System.Text
Imports System.ComponentModel
Imports System.Runtime.Serialization

''' <summary>
''' Chart title settings: text, font and colour. Each change is announced through
''' PropertyChanged, and the settings are saved with a version number.
''' </summary>
<Serializable(), Category("OPC Systems"), Description("Chart Header")> _
Public Class ClassChartHeader
    Implements ISerializable

    '' Property changed event.
    Public Event PropertyChanged(ByVal propertyName As String)

    '' Properties.
    <Category("OPC Systems"), Description("Text to Display as Header in Chart")> _
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
            RaiseEvent PropertyChanged("HeaderText")
        End Set
    End Property
    <Category("OPC Systems"), Description("Font of Header in Chart")> _
    Public Property Font() As Font
        Get
            Return m_Font
        End Get
        Set(ByVal value As Font)
            m_Font = value
            RaiseEvent PropertyChanged("HeaderFont")
        End Set
    End Property
    <Category("OPC Systems"), Description("Color of Header Text in Chart")> _
    Public Property TextColor() As Color
        Get
            Return m_TextColor
        End Get
        Set(ByVal value As Color)
            m_TextColor = value
            RaiseEvent PropertyChanged("HeaderTextColor")
        End Set
    End Property

    '' ClassChartHeader to string function
    Public Overrides Function ToString() As String
        ' Throws NullReferenceException if Font has been set to Nothing. m_Text starts as
        ' Nothing, and VB concatenation treats it as empty.
        Return m_Text + " " + m_Font.ToString
    End Function

    '' Constructors.
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Field initializers run first, so a version below 1 keeps the defaults. Loaded values
    ''' bypass the setters and raise no PropertyChanged.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        '' see if we are the correct version
        Dim VersionNumber As Integer
        VersionNumber = info.GetInt32("HeaderVersionNumber")
        If VersionNumber >= 1 Then

            ''get items from dictionary
            m_Text = info.GetString("HeaderText")
            m_Font = info.GetValue("HeaderFont", GetType(Font))
            m_TextColor = info.GetValue("HeaderTextColor", GetType(Color))
        End If

    End Sub
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        '' serialize all public properties into SerializationInfo object just
        '' like microsoft does, keep a version number, and newest version number 
        '' is handled first, so when old versions are read in from disk
        '' newer properties are given default values

        ' Integer for Version Number
        Dim i As Integer

        ' version 1
        i = 1
        ' Still version 1. When a key is added, raise this number and read the key in the
        ' constructor under If VersionNumber >= 2.
        info.AddValue("HeaderVersionNumber", i)
        info.AddValue("HeaderText", m_Text)
        info.AddValue("HeaderFont", m_Font)
        info.AddValue("HeaderTextColor", m_TextColor)


    End Sub

    ''' <summary>
    ''' There is no initial text, so Nothing is what gets saved until Text is set.
    ''' </summary>
    Private m_Text As String
    Private m_Font As Font = New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)
    Private m_TextColor As Color = Color.Black

End Class
