' Stand-in for the third-party grid C1.Win.C1TrueDBGrid, built on the WinForms DataGridView.
' The grid has a single split; its DisplayColumns list the shown columns in their order.

Namespace C1.Win.C1TrueDBGrid

    ''' <summary>The splits of the grid; this stand-in always has exactly one.</summary>
    Public Class SplitCollection
        Private ReadOnly m_split As C1Split

        Friend Sub New(owner As C1TrueDBGrid)
            m_split = New C1Split(owner)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return 1
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As C1Split
            Get
                If index <> 0 Then Throw New ArgumentOutOfRangeException("index")
                Return m_split
            End Get
        End Property
    End Class

    Public Class C1Split
        Private ReadOnly m_displayColumns As C1DisplayColumnCollection

        Friend Sub New(owner As C1TrueDBGrid)
            m_displayColumns = New C1DisplayColumnCollection(owner)
        End Sub

        Public ReadOnly Property DisplayColumns As C1DisplayColumnCollection
            Get
                Return m_displayColumns
            End Get
        End Property
    End Class

    ''' <summary>The shown columns in display order. A data column not in here is not shown.</summary>
    Public Class C1DisplayColumnCollection
        Implements IEnumerable(Of C1DisplayColumn)

        Private ReadOnly m_owner As C1TrueDBGrid
        Private ReadOnly m_list As New List(Of C1DisplayColumn)

        Friend Sub New(owner As C1TrueDBGrid)
            m_owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As C1DisplayColumn
            Get
                Return m_list(index)
            End Get
        End Property

        Public Sub RemoveAt(index As Integer)
            m_list.RemoveAt(index)
            m_owner.ApplySettings()
        End Sub

        Public Sub Insert(index As Integer, column As C1DisplayColumn)
            m_list.Insert(index, column)
            m_owner.ApplySettings()
        End Sub

        ''' <summary>Adds without re-applying the settings; used while the grid rebinds.</summary>
        Friend Sub AddSilently(column As C1DisplayColumn)
            m_list.Add(column)
        End Sub

        Friend Sub ClearSilently()
            m_list.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of C1DisplayColumn) Implements IEnumerable(Of C1DisplayColumn).GetEnumerator
            Return m_list.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    ''' <summary>How one data column is shown: width, visibility and whether it can be edited.</summary>
    Public Class C1DisplayColumn
        Private ReadOnly m_owner As C1TrueDBGrid
        Private ReadOnly m_dataColumn As C1DataColumn
        Private m_width As Integer = 100
        Private m_visible As Boolean = True
        Private m_locked As Boolean

        Friend Sub New(owner As C1TrueDBGrid, dataColumn As C1DataColumn)
            m_owner = owner
            m_dataColumn = dataColumn
        End Sub

        ''' <summary>The data column shown here.</summary>
        Public ReadOnly Property DataColumn As C1DataColumn
            Get
                Return m_dataColumn
            End Get
        End Property

        ''' <summary>The Caption of the data column.</summary>
        Public ReadOnly Property Name As String
            Get
                Return m_dataColumn.Caption
            End Get
        End Property

        ''' <summary>Width in pixels; 0 hides the column.</summary>
        Public Property Width As Integer
            Get
                Return m_width
            End Get
            Set(value As Integer)
                m_width = value
                m_owner.ApplySettings()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_visible
            End Get
            Set(value As Boolean)
                m_visible = value
                m_owner.ApplySettings()
            End Set
        End Property

        ''' <summary>When True the column is read-only.</summary>
        Public Property Locked As Boolean
            Get
                Return m_locked
            End Get
            Set(value As Boolean)
                m_locked = value
                m_owner.ApplySettings()
            End Set
        End Property

        ''' <summary>Takes over a width the user dragged, without rebuilding the grid.</summary>
        Friend Sub SetWidthSilently(value As Integer)
            m_width = value
        End Sub
    End Class

End Namespace
