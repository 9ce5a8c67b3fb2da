' Stand-in for the C1FlexGrid grid control (namespace C1.Win.C1FlexGrid), with only the members the control
' uses. It hands its work to the framework's DataGridView, docked inside it: binding, column width and
' format, cell styles, row height, full-row selection, read-only cells and sorting of the bound list.
Imports System.ComponentModel

Namespace C1.Win.C1FlexGrid

    ''' <summary>How cells are selected.</summary>
    Public Enum SelectionModeEnum
        [Default] = 0
        Row = 1
    End Enum

    ''' <summary>How a column is sorted.</summary>
    <Flags>
    Public Enum SortFlags
        None = 0
        Ascending = 1
        ''' <summary>Sort each column the way its Column.Sort says.</summary>
        UseColSort = 2
    End Enum

    ''' <summary>A data grid control: a DataGridView inside a plain Control.</summary>
    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Grid As DataGridView
        Private ReadOnly m_Cols As ColumnCollection
        Private ReadOnly m_Rows As RowCollection
        Private ReadOnly m_Styles As CellStyleCollection
        Private m_DataSource As Object
        Private m_DataMember As String = ""
        Private m_SortedList As IBindingList
        Private m_SelectionMode As SelectionModeEnum = SelectionModeEnum.Default
        Private m_ShowSort As Boolean = True
        Private m_ColumnInfo As String = ""
        Private m_StyleInfo As String = ""

        Public Sub New()
            m_Grid = New DataGridView()
            m_Grid.Dock = DockStyle.Fill
            m_Grid.AllowUserToAddRows = False
            m_Grid.AllowUserToDeleteRows = False
            AddHandler m_Grid.ColumnAdded, AddressOf Grid_ColumnAdded
            AddHandler m_Grid.DataBindingComplete, AddressOf Grid_DataBindingComplete
            Controls.Add(m_Grid)
            m_Cols = New ColumnCollection(Me)
            m_Rows = New RowCollection(m_Grid)
            m_Styles = New CellStyleCollection(m_Grid)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            CType(m_Grid, ISupportInitialize).BeginInit()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            CType(m_Grid, ISupportInitialize).EndInit()
        End Sub

        Public Property DataSource() As Object
            Get
                Return m_DataSource
            End Get
            Set(ByVal value As Object)
                Bind(value, m_DataMember)
            End Set
        End Property

        Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)
            Bind(dataSource, dataMember)
        End Sub

        Private Sub Bind(ByVal dataSource As Object, ByVal dataMember As String)
            If dataMember Is Nothing Then dataMember = ""
            m_Cols.Clear()
            ' The sort this grid put on the old list goes with the old binding (its columns may be removed next).
            If m_SortedList IsNot Nothing AndAlso m_SortedList.IsSorted Then m_SortedList.RemoveSort()
            m_SortedList = Nothing
            m_Grid.DataSource = Nothing
            m_DataSource = dataSource
            m_DataMember = dataMember
            m_Grid.DataMember = dataMember
            m_Grid.DataSource = dataSource
        End Sub

        ''' <summary>The columns by name; their settings are kept and applied to the grid's columns.</summary>
        Public ReadOnly Property Cols() As ColumnCollection
            Get
                Return m_Cols
            End Get
        End Property

        Public ReadOnly Property Rows() As RowCollection
            Get
                Return m_Rows
            End Get
        End Property

        ''' <summary>Named cell styles: "Normal" is the ordinary cells, "Fixed" the header cells.</summary>
        Public ReadOnly Property Styles() As CellStyleCollection
            Get
                Return m_Styles
            End Get
        End Property

        Public Property AllowEditing() As Boolean
            Get
                Return Not m_Grid.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                m_Grid.ReadOnly = Not value
            End Set
        End Property

        Public Property SelectionMode() As SelectionModeEnum
            Get
                Return m_SelectionMode
            End Get
            Set(ByVal value As SelectionModeEnum)
                m_SelectionMode = value
                If value = SelectionModeEnum.Row Then
                    m_Grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                Else
                    m_Grid.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                End If
            End Set
        End Property

        ''' <summary>Whether the sorted column shows its sort mark in the header.</summary>
        Public Property ShowSort() As Boolean
            Get
                Return m_ShowSort
            End Get
            Set(ByVal value As Boolean)
                m_ShowSort = value
                HideSortMarks()
            End Set
        End Property

        ''' <summary>Column layout text from the designer; kept as given.</summary>
        Public Property ColumnInfo() As String
            Get
                Return m_ColumnInfo
            End Get
            Set(ByVal value As String)
                m_ColumnInfo = value
            End Set
        End Property

        ''' <summary>Style text from the designer's resources; kept as given.</summary>
        Public Property StyleInfo() As String
            Get
                Return m_StyleInfo
            End Get
            Set(ByVal value As String)
                m_StyleInfo = value
            End Set
        End Property

        Public Overrides Property ContextMenu() As ContextMenu
            Get
                Return MyBase.ContextMenu
            End Get
            Set(ByVal value As ContextMenu)
                MyBase.ContextMenu = value
                m_Grid.ContextMenu = value
            End Set
        End Property

        ''' <summary>
        ''' Sorts the bound list by one column. Column 0 is the fixed header column, so data column n is
        ''' number n + 1. With UseColSort the column's own Sort setting is used.
        ''' </summary>
        Public Sub Sort(ByVal flags As SortFlags, ByVal col As Integer)
            If m_DataSource Is Nothing Then Exit Sub
            Dim context As New BindingContext()
            Dim manager As BindingManagerBase = context(m_DataSource, m_DataMember)
            Dim props As PropertyDescriptorCollection = manager.GetItemProperties()
            If col < 1 OrElse col > props.Count Then Exit Sub
            Dim prop As PropertyDescriptor = props(col - 1)

            If (flags And SortFlags.UseColSort) <> 0 Then
                Dim column As Column = m_Cols.Find(prop.Name)
                If column Is Nothing Then Exit Sub
                flags = column.Sort
            End If
            If (flags And SortFlags.Ascending) = 0 Then Exit Sub

            Dim list As IBindingList = TryCast(CType(manager, CurrencyManager).List, IBindingList)
            If list IsNot Nothing AndAlso list.SupportsSorting Then
                list.ApplySort(prop, ListSortDirection.Ascending)
                m_SortedList = list
            End If
            HideSortMarks()
        End Sub

        ''' <summary>Applies a column's settings to the grid's column of that name, if it has one yet.</summary>
        Friend Sub ApplyColumn(ByVal column As Column)
            If m_Grid.Columns.Contains(column.Name) Then
                column.ApplyTo(m_Grid.Columns(column.Name))
            End If
        End Sub

        Private Sub Grid_ColumnAdded(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs)
            Dim column As Column = m_Cols.Find(e.Column.Name)
            If column IsNot Nothing Then column.ApplyTo(e.Column)
        End Sub

        Private Sub Grid_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs)
            HideSortMarks()
        End Sub

        Private Sub HideSortMarks()
            If m_ShowSort Then Exit Sub
            For Each c As DataGridViewColumn In m_Grid.Columns
                c.HeaderCell.SortGlyphDirection = SortOrder.None
            Next
        End Sub
    End Class

End Namespace
