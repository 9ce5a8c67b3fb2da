' Stand-in for the network computer browser (BrowseComputer.NetBrowse), which lists the computers of the
' network. This plain stand-in lists this machine only (Environment.MachineName); it does not search the network.
Namespace BrowseComputer

    ''' <summary>The computers found, enumerable and indexed from 0. Here: this machine only.</summary>
    Public Class NetBrowse
        Inherits Collections.CollectionBase

        ''' <summary>The caller passes a code saying what to list and an optional starting point; both are ignored here.</summary>
        Public Sub New(ByVal code As UInteger, ByVal start As Object)
            List.Add(New NetBrowseItem(Environment.MachineName))
        End Sub

        Public ReadOnly Property Length() As Integer
            Get
                Return Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As NetBrowseItem
            Get
                Return CType(List(index), NetBrowseItem)
            End Get
        End Property
    End Class

    ''' <summary>One computer in the list.</summary>
    Public Class NetBrowseItem
        Private ReadOnly m_Name As String

        Public Sub New(ByVal name As String)
            m_Name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property
    End Class

End Namespace
