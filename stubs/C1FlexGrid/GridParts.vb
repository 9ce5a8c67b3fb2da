' Stand-in for the C1FlexGrid grid control's helper types (namespace C1.Win.C1FlexGrid): columns, rows and
' cell styles, each passing its settings on to the DataGridView inside the C1FlexGrid stand-in.
Namespace C1.Win.C1FlexGrid

    ''' <summary>A named cell style; it edits one DataGridView cell style.</summary>
    Public Class CellStyle
        Private ReadOnly m_Name As String
        Private ReadOnly m_Style As DataGridViewCellStyle

        Friend Sub New(ByVal name As String, ByVal style As DataGridViewCellStyle)
            m_Name = name
            m_Style = style
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public Property Font() As Font
            Get
                Return m_Style.Font
            End Get
            Set(ByVal value As Font)
                m_Style.Font = value
            End Set
        End Property

        Friend ReadOnly Property GridStyle() As DataGridViewCellStyle
            Get
                Return m_Style
            End Get
        End Property
    End Class

    ''' <summary>The grid's styles by name. A name not known yet gets a new, empty style.</summary>
    Public Class CellStyleCollection
        Private ReadOnly m_Styles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal grid As DataGridView)
            m_Styles.Add("Normal", New CellStyle("Normal", grid.DefaultCellStyle))
            m_Styles.Add("Fixed", New CellStyle("Fixed", grid.ColumnHeadersDefaultCellStyle))
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
            Get
                Dim style As CellStyle = Nothing
                If Not m_Styles.TryGetValue(name, style) Then
                    style = New CellStyle(name, New DataGridViewCellStyle())
                    m_Styles.Add(name, style)
                End If
                Return style
            End Get
        End Property
    End Class

    ''' <summary>Settings of one bound column, kept by name and applied to the grid's column of that name.</summary>
    Public Class Column
        Private ReadOnly m_Owner As C1FlexGrid
        Private ReadOnly m_Name As String
        Private m_Style As CellStyle
        Private m_Format As String
        Private m_Sort As SortFlags = SortFlags.None
        Private m_Width As Integer = -1

        Friend Sub New(ByVal owner As C1FlexGrid, ByVal name As String)
            m_Owner = owner
            m_Name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        ''' <summary>The style of the column's cells (a copy is given to the grid column).</summary>
        Public Property Style() As CellStyle
            Get
                Return m_Style
            End Get
            Set(ByVal value As CellStyle)
                m_Style = value
                m_Owner.ApplyColumn(Me)
            End Set
        End Property

        ''' <summary>Format string for the column's values, e.g. a date and time format.</summary>
        Public Property Format() As String
            Get
                Return m_Format
            End Get
            Set(ByVal value As String)
                m_Format = value
                m_Owner.ApplyColumn(Me)
            End Set
        End Property

        ''' <summary>How the column sorts when the grid sorts with UseColSort.</summary>
        Public Property Sort() As SortFlags
            Get
                Return m_Sort
            End Get
            Set(ByVal value As SortFlags)
                m_Sort = value
            End Set
        End Property

        ''' <summary>Width in pixels; -1 leaves the grid's own width.</summary>
        Public Property Width() As Integer
            Get
                Return m_Width
            End Get
            Set(ByVal value As Integer)
                m_Width = value
                m_Owner.ApplyColumn(Me)
            End Set
        End Property

        Friend Sub ApplyTo(ByVal column As DataGridViewColumn)
            If m_Width >= 0 Then column.Width = m_Width
            If m_Style IsNot Nothing OrElse m_Format IsNot Nothing Then
                Dim cellStyle As New DataGridViewCellStyle()
                If m_Style IsNot Nothing Then
                    ' The style's colours: Mono draws no text in cells given the header style's font.
                    cellStyle.BackColor = m_Style.GridStyle.BackColor
                    cellStyle.ForeColor = m_Style.GridStyle.ForeColor
                End If
                If m_Format IsNot Nothing Then cellStyle.Format = m_Format
                column.DefaultCellStyle = cellStyle
            End If
        End Sub
    End Class

    ''' <summary>The grid's columns by name. Settings are dropped when the grid is bound again.</summary>
    Public Class ColumnCollection
        Private ReadOnly m_Owner As C1FlexGrid
        Private ReadOnly m_Columns As New Dictionary(Of String, Column)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal owner As C1FlexGrid)
            m_Owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Column
            Get
                Dim column As Column = Find(name)
                If column Is Nothing Then
                    column = New Column(m_Owner, name)
                    m_Columns.Add(name, column)
                End If
                Return column
            End Get
        End Property

        Friend Function Find(ByVal name As String) As Column
            Dim column As Column = Nothing
            m_Columns.TryGetValue(name, column)
            Return column
        End Function

        Friend Sub Clear()
            m_Columns.Clear()
        End Sub
    End Class

    ''' <summary>The grid's rows; only their height is set.</summary>
    Public Class RowCollection
        Private ReadOnly m_Grid As DataGridView

        Friend Sub New(ByVal grid As DataGridView)
            m_Grid = grid
        End Sub

        ''' <summary>Height in pixels of every row.</summary>
        Public Property DefaultSize() As Integer
            Get
                Return m_Grid.RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                m_Grid.RowTemplate.Height = value
                For Each row As DataGridViewRow In m_Grid.Rows
                    row.Height = value
                Next
            End Set
        End Property
    End Class

End Namespace
