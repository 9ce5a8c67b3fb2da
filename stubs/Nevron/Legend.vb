' A plain stand-in for the chart library's legends and labels (namespace Nevron.Chart). It keeps the legend's
' data items and their texts, and the header labels, so they can be read back.
Option Strict On

Imports Nevron.GraphicsCore

Namespace Nevron.Chart

    Public Class NLegend
        Public ReadOnly Property Data As New NLegendData()
        Public Property Mode As LegendMode = LegendMode.Automatic
        Public Property BoundsMode As BoundsMode
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.White)
        Public ReadOnly Property PredefinedLegendStyle As PredefinedLegendStyle = PredefinedLegendStyle.Right

        ''' <summary>
        ''' Only the style is stored here, and nothing moves or docks the legend. The library also
        ''' positions the legend to match the preset.
        ''' </summary>
        Public Sub SetPredefinedLegendStyle(ByVal style As PredefinedLegendStyle)
            _PredefinedLegendStyle = style
        End Sub
    End Class

    Public Class NLegendCollection
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As NLegend
            Get
                Return CType(InnerList(index), NLegend)
            End Get
        End Property

        Friend Sub Add(ByVal legend As NLegend)
            InnerList.Add(legend)
        End Sub
    End Class

    Public Class NLegendData
        Public ReadOnly Property Items As New NLegendDataItemCollection()
        Public Property MarkSize As NSizeL = New NSizeL(10, 10)
        Public Property RowCount As Integer
        Public Property ColCount As Integer
        Public Property ExpandMode As LegendExpandMode = LegendExpandMode.RowsOnly
    End Class

    Public Class NLegendDataItem
    End Class

    Public Class NLegendDataItemCollection
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As NLegendDataItem
            Get
                Return CType(InnerList(index), NLegendDataItem)
            End Get
        End Property

        Public Sub Add(ByVal item As NLegendDataItem)
            InnerList.Add(item)
        End Sub
    End Class

    Public Class NLegendTextCellData
        Inherits NLegendDataItem

        Public Property Text As String = ""
        Public Property TextStyle As NTextStyle = New NTextStyle()
    End Class

    Public Class NLegendItemCellData
        Inherits NLegendTextCellData

        Public Property MarkShape As LegendMarkShape = LegendMarkShape.Rectangle
        Public Property MarkLineStyle As NStrokeStyle = New NStrokeStyle()
        Public Property MarkFillStyle As NFillStyle = New NColorFillStyle(Color.White)
    End Class

    Public Class NLabel
        Public Property Text As String = ""
        Public Property TextStyle As NTextStyle = New NTextStyle()
    End Class

    Public Class NLabelCollection
        Inherits CollectionBase

        Public Function AddHeader(ByVal text As String) As NLabel
            Dim label As New NLabel()
            label.Text = text
            InnerList.Add(label)
            Return label
        End Function
    End Class

End Namespace
