' Stand-in for the third-party grid C1.Win.C1TrueDBGrid, built on the WinForms DataGridView.
' The data columns of the grid: one per column of the bound table, in data order, with the
' settings that decide how the column is shown (caption, format, filter, value items).

Namespace C1.Win.C1TrueDBGrid

    ''' <summary>How the cells of a column are drawn.</summary>
    Public Enum PresentationEnum
        Normal = 0
        CheckBox = 1
    End Enum

    ''' <summary>The data columns of the grid, in data order.</summary>
    Public Class C1DataColumnCollection
        Implements IEnumerable(Of C1DataColumn)

        Private ReadOnly m_list As New List(Of C1DataColumn)

        Friend Sub New()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As C1DataColumn
            Get
                Return m_list(index)
            End Get
        End Property

        ''' <summary>Finds a column by DataField first, then by Caption, ignoring case; an unknown name throws.</summary>
        Default Public ReadOnly Property Item(name As String) As C1DataColumn
            Get
                For Each c As C1DataColumn In m_list
                    If String.Equals(c.DataField, name, StringComparison.OrdinalIgnoreCase) Then Return c
                Next
                For Each c As C1DataColumn In m_list
                    If String.Equals(c.Caption, name, StringComparison.OrdinalIgnoreCase) Then Return c
                Next
                Throw New ArgumentException("No column named '" & name & "'.", "name")
            End Get
        End Property

        Friend Sub Add(column As C1DataColumn)
            m_list.Add(column)
        End Sub

        Friend Sub Clear()
            m_list.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of C1DataColumn) Implements IEnumerable(Of C1DataColumn).GetEnumerator
            Return m_list.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    ''' <summary>One column of the bound table and the settings for showing it.</summary>
    Public Class C1DataColumn
        Private ReadOnly m_owner As C1TrueDBGrid
        Private ReadOnly m_dataField As String
        Private ReadOnly m_dataType As Type
        Private ReadOnly m_valueItems As ValueItems
        Private m_caption As String
        Private m_numberFormat As String = ""
        Private m_filterText As String = ""

        Friend Sub New(owner As C1TrueDBGrid, dataField As String, dataType As Type)
            m_owner = owner
            m_dataField = dataField
            m_dataType = dataType
            m_caption = dataField
            m_valueItems = New ValueItems(owner)
        End Sub

        ''' <summary>The name of the bound data column.</summary>
        Public ReadOnly Property DataField As String
            Get
                Return m_dataField
            End Get
        End Property

        ''' <summary>The type of the bound data column.</summary>
        Public ReadOnly Property DataType As Type
            Get
                Return m_dataType
            End Get
        End Property

        ''' <summary>The column header; defaults to DataField.</summary>
        Public Property Caption As String
            Get
                Return m_caption
            End Get
            Set(value As String)
                m_caption = If(value, "")
                m_owner.ApplySettings()
            End Set
        End Property

        ''' <summary>The cell format, e.g. "dd.MM.yyyy HH:mm:ss".</summary>
        Public Property NumberFormat As String
            Get
                Return m_numberFormat
            End Get
            Set(value As String)
                m_numberFormat = If(value, "")
                m_owner.ApplySettings()
            End Set
        End Property

        ''' <summary>When not empty, only rows whose cell text starts with this text are shown.</summary>
        Public Property FilterText As String
            Get
                Return m_filterText
            End Get
            Set(value As String)
                m_filterText = If(value, "")
                m_owner.ApplySettings()
            End Set
        End Property

        ''' <summary>Kept as a plain value.</summary>
        Public Property DefaultValue As Object

        Public ReadOnly Property ValueItems As ValueItems
            Get
                Return m_valueItems
            End Get
        End Property

        ''' <summary>This column's value in the current row, or DBNull when there is no current row.</summary>
        Public ReadOnly Property Value As Object
            Get
                Return m_owner.CurrentValue(m_dataField)
            End Get
        End Property
    End Class

    ''' <summary>Check box presentation and value translation of a column.</summary>
    Public Class ValueItems
        Private ReadOnly m_owner As C1TrueDBGrid
        Private ReadOnly m_values As ValueItemCollection
        Private m_presentation As PresentationEnum = PresentationEnum.Normal
        Private m_translate As Boolean

        Friend Sub New(owner As C1TrueDBGrid)
            m_owner = owner
            m_values = New ValueItemCollection(owner)
        End Sub

        Public Property Presentation As PresentationEnum
            Get
                Return m_presentation
            End Get
            Set(value As PresentationEnum)
                m_presentation = value
                m_owner.ApplySettings()
            End Set
        End Property

        ''' <summary>When True, a cell shows the DisplayValue of the item whose Value matches the cell text.</summary>
        Public Property Translate As Boolean
            Get
                Return m_translate
            End Get
            Set(value As Boolean)
                m_translate = value
                m_owner.ApplySettings()
            End Set
        End Property

        ''' <summary>Kept as a plain value.</summary>
        Public Property DefaultItem As Object

        Public ReadOnly Property Values As ValueItemCollection
            Get
                Return m_values
            End Get
        End Property
    End Class

    Public Class ValueItemCollection
        Private ReadOnly m_owner As C1TrueDBGrid
        Private ReadOnly m_list As New List(Of ValueItem)

        Friend Sub New(owner As C1TrueDBGrid)
            m_owner = owner
        End Sub

        Public Sub Add(item As ValueItem)
            m_list.Add(item)
            m_owner.ApplySettings()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ValueItem
            Get
                Return m_list(index)
            End Get
        End Property

        ''' <summary>The first item whose Value has the same text as the given cell value, or Nothing.</summary>
        Friend Function Find(cellValue As Object) As ValueItem
            Dim text As String = C1TrueDBGrid.CellText(cellValue)
            For Each v As ValueItem In m_list
                If C1TrueDBGrid.CellText(v.Value) = text Then Return v
            Next
            Return Nothing
        End Function

        Friend Function HasImages() As Boolean
            For Each v As ValueItem In m_list
                If TypeOf v.DisplayValue Is System.Drawing.Image Then Return True
            Next
            Return False
        End Function
    End Class

    ''' <summary>A stored value and what to show for it (text or an image).</summary>
    Public Class ValueItem
        Public Property Value As Object
        Public Property DisplayValue As Object
    End Class

End Namespace
