' A plain stand-in for the chart library's value formatters (namespace Nevron.Dom): each keeps its format
' string and formats a value with it.
Option Strict On

Namespace Nevron.Dom

    Public Class NValueFormatter
        Public Property FormatString As String = ""

        Public Overridable Function FormatValue(ByVal value As Object) As String
            If value Is Nothing Then Return ""
            Return value.ToString()
        End Function
    End Class

    Public Class NNumericValueFormatter
        Inherits NValueFormatter

        Public Sub New(ByVal format As String)
            FormatString = format
        End Sub

        Public Overrides Function FormatValue(ByVal value As Object) As String
            Dim code As TypeCode = Convert.GetTypeCode(value)
            If code < TypeCode.SByte OrElse code > TypeCode.Decimal Then Return MyBase.FormatValue(value)
            Return Convert.ToDouble(value).ToString(FormatString)
        End Function
    End Class

    Public Class NDateTimeValueFormatter
        Inherits NValueFormatter

        Public Sub New(ByVal format As String)
            FormatString = format
        End Sub

        Public Overrides Function FormatValue(ByVal value As Object) As String
            If TypeOf value Is Date Then Return CDate(value).ToString(FormatString)
            If TypeOf value Is Double Then Return Date.FromOADate(CDbl(value)).ToString(FormatString)
            Return MyBase.FormatValue(value)
        End Function
    End Class

End Namespace
