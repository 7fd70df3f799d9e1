' Stand-in for the third-party grid C1.Win.C1TrueDBGrid, built on the WinForms DataGridView.
' The control hosts a DataGridView that fills it. The grid's state lives in Columns and
' Splits(0).DisplayColumns; whenever a setting changes, ApplySettings rebuilds the
' DataGridView's columns and the row filter from that state.

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1TrueDBGrid

    Public Class C1TrueDBGrid
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_grid As New GridView()
        Private ReadOnly m_columns As New C1DataColumnCollection()
        Private ReadOnly m_splits As SplitCollection
        Private ReadOnly m_headingStyle As GridStyle
        Private ReadOnly m_images As New List(Of Image)
        Private ReadOnly m_previewInfo As New PreviewInfo()
        Private ReadOnly m_printInfo As New PrintInfo()
        Private m_dataSource As Object
        Private m_dataMember As String = ""
        Private m_view As DataView
        Private m_manager As CurrencyManager
        Private m_initializing As Boolean
        Private m_applying As Boolean

        Public Sub New()
            m_splits = New SplitCollection(Me)
            m_headingStyle = New GridStyle(Me)
            ' An own BindingContext, so the current row is known even before the grid sits on a form.
            BindingContext = New BindingContext()

            m_grid.Dock = DockStyle.Fill
            m_grid.AutoGenerateColumns = False
            m_grid.AllowUserToAddRows = False
            m_grid.AllowUserToDeleteRows = False
            m_grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            m_grid.MultiSelect = False

            ' The events of the hosted DataGridView are raised again by this control, so handlers
            ' see the C1TrueDBGrid as sender and mouse coordinates relative to it.
            AddHandler m_grid.Click, Sub(s, e) OnClick(e)
            AddHandler m_grid.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler m_grid.MouseDown, Sub(s, e) OnMouseDown(New MouseEventArgs(e.Button, e.Clicks, e.X + m_grid.Left, e.Y + m_grid.Top, e.Delta))
            AddHandler m_grid.DragEnter, Sub(s, e) OnDragEnter(e)
            AddHandler m_grid.DragDrop, Sub(s, e) OnDragDrop(e)

            AddHandler m_grid.CellFormatting, AddressOf GridCellFormatting
            AddHandler m_grid.CurrentCellChanged, AddressOf GridCurrentCellChanged
            AddHandler m_grid.ColumnWidthChanged, AddressOf GridColumnWidthChanged
            AddHandler m_grid.DataError, Sub(s, e) e.ThrowException = False

            Controls.Add(m_grid)
        End Sub

#Region "Binding"

        ''' <summary>A DataTable, or a DataSet whose table DataMember names.</summary>
        Public Property DataSource As Object
            Get
                Return m_dataSource
            End Get
            Set(value As Object)
                m_dataSource = value
                Rebind()
            End Set
        End Property

        ''' <summary>The table of a DataSet to show; ignored for a DataTable.</summary>
        Public Property DataMember As String
            Get
                Return m_dataMember
            End Get
            Set(value As String)
                m_dataMember = If(value, "")
                Rebind()
            End Set
        End Property

        Public ReadOnly Property Columns As C1DataColumnCollection
            Get
                Return m_columns
            End Get
        End Property

        Public ReadOnly Property Splits As SplitCollection
            Get
                Return m_splits
            End Get
        End Property

        Public ReadOnly Property HeadingStyle As GridStyle
            Get
                Return m_headingStyle
            End Get
        End Property

        Private Function FindTable() As DataTable
            If TypeOf m_dataSource Is DataTable Then Return DirectCast(m_dataSource, DataTable)
            Dim ds As DataSet = TryCast(m_dataSource, DataSet)
            If ds Is Nothing Then Return Nothing
            If m_dataMember = "" Then
                If ds.Tables.Count > 0 Then Return ds.Tables(0)
                Return Nothing
            End If
            If ds.Tables.Contains(m_dataMember) Then Return ds.Tables(m_dataMember)
            Return Nothing
        End Function

        ''' <summary>Binds the current source and builds fresh Columns and DisplayColumns, one per data column.</summary>
        Private Sub Rebind()
            Dim table As DataTable = FindTable()
            m_view = If(table Is Nothing, Nothing, New DataView(table))
            ' The manager is kept in a field: the BindingContext alone may not keep it alive.
            m_manager = If(m_view Is Nothing, Nothing, DirectCast(BindingContext(m_view), CurrencyManager))

            m_columns.Clear()
            m_splits(0).DisplayColumns.ClearSilently()
            If table IsNot Nothing Then
                For Each dc As DataColumn In table.Columns
                    Dim column As New C1DataColumn(Me, dc.ColumnName, dc.DataType)
                    m_columns.Add(column)
                    m_splits(0).DisplayColumns.AddSilently(New C1DisplayColumn(Me, column))
                Next
            End If
            ApplySettings()
        End Sub

#End Region

#Region "Showing"

        ''' <summary>Rebuilds the DataGridView's columns and the row filter from Columns and DisplayColumns.</summary>
        Friend Sub ApplySettings()
            If m_initializing OrElse m_applying Then Return
            m_applying = True
            Try
                m_grid.DataSource = Nothing
                m_grid.Columns.Clear()
                m_grid.ColumnHeadersDefaultCellStyle.WrapMode = If(m_headingStyle.WrapText, DataGridViewTriState.True, DataGridViewTriState.False)
                If m_view Is Nothing Then Return

                Dim filter As String = RowFilter()
                If m_view.RowFilter <> filter Then m_view.RowFilter = filter

                For Each display As C1DisplayColumn In m_splits(0).DisplayColumns
                    m_grid.Columns.Add(MakeGridColumn(display))
                Next
                m_grid.DataSource = m_view
            Finally
                m_applying = False
            End Try
            ShowCurrentRow()
        End Sub

        Private Shared Function MakeGridColumn(display As C1DisplayColumn) As DataGridViewColumn
            Dim column As C1DataColumn = display.DataColumn
            Dim gridColumn As DataGridViewColumn
            If column.ValueItems.Presentation = PresentationEnum.CheckBox Then
                gridColumn = New DataGridViewCheckBoxColumn()
            ElseIf column.ValueItems.Translate AndAlso column.ValueItems.Values.HasImages() Then
                gridColumn = New DataGridViewImageColumn()
                gridColumn.DefaultCellStyle.NullValue = Nothing
            Else
                gridColumn = New DataGridViewTextBoxColumn()
            End If
            gridColumn.Tag = display
            gridColumn.Name = column.DataField
            gridColumn.DataPropertyName = column.DataField
            gridColumn.HeaderText = column.Caption
            gridColumn.ReadOnly = display.Locked
            gridColumn.DefaultCellStyle.Format = column.NumberFormat
            If display.Width <= 0 OrElse Not display.Visible Then
                gridColumn.Visible = False
            Else
                gridColumn.Width = Math.Max(display.Width, gridColumn.MinimumWidth)
            End If
            Return gridColumn
        End Function

        ''' <summary>Rows whose cell text starts with a column's FilterText; all rows when no column has one.</summary>
        Private Function RowFilter() As String
            Dim parts As New List(Of String)
            For Each column As C1DataColumn In m_columns
                If column.FilterText = "" Then Continue For
                Dim name As String = column.DataField.Replace("\", "\\").Replace("]", "\]")
                Dim pattern As New System.Text.StringBuilder()
                For Each ch As Char In column.FilterText
                    Select Case ch
                        Case "'"c : pattern.Append("''")
                        Case "*"c, "%"c, "["c, "]"c : pattern.Append("[").Append(ch).Append("]")
                        Case Else : pattern.Append(ch)
                    End Select
                Next
                parts.Add("Convert([" & name & "], 'System.String') LIKE '" & pattern.ToString() & "*'")
            Next
            Return String.Join(" AND ", parts)
        End Function

        ''' <summary>The text of a cell value, as the filter and the value items compare it.</summary>
        Friend Shared Function CellText(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            If TypeOf value Is IConvertible Then Return CStr(value)
            Return value.ToString()
        End Function

        ''' <summary>With ValueItems.Translate, a cell shows the DisplayValue of the matching item.</summary>
        Private Sub GridCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.ColumnIndex < 0 OrElse e.RowIndex < 0 Then Return
            Dim display As C1DisplayColumn = TryCast(m_grid.Columns(e.ColumnIndex).Tag, C1DisplayColumn)
            If display Is Nothing Then Return
            Dim items As ValueItems = display.DataColumn.ValueItems
            If Not items.Translate OrElse items.Presentation = PresentationEnum.CheckBox Then Return
            Dim item As ValueItem = items.Values.Find(e.Value)
            If TypeOf m_grid.Columns(e.ColumnIndex) Is DataGridViewImageColumn Then
                e.Value = If(item Is Nothing, Nothing, TryCast(item.DisplayValue, Image))
                e.FormattingApplied = True
            ElseIf item IsNot Nothing Then
                e.Value = CellText(item.DisplayValue)
                e.FormattingApplied = True
            End If
        End Sub

        Private Sub GridColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs)
            If m_applying Then Return
            Dim display As C1DisplayColumn = TryCast(e.Column.Tag, C1DisplayColumn)
            If display IsNot Nothing Then display.SetWidthSilently(e.Column.Width)
        End Sub

#End Region

#Region "Current row"

        ''' <summary>Index of the current row among the shown rows, or -1. Setting an index outside them does nothing.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Bookmark As Integer
            Get
                If m_manager Is Nothing Then Return -1
                Dim position As Integer = m_manager.Position
                If position < 0 OrElse position >= m_manager.Count Then Return -1
                Return position
            End Get
            Set(value As Integer)
                If m_manager Is Nothing OrElse value < 0 OrElse value >= m_manager.Count Then Return
                m_manager.Position = value
                ShowCurrentRow()
            End Set
        End Property

        ''' <summary>The shown row at y (in this control's coordinates), or -1.</summary>
        Public Function RowContaining(y As Integer) As Integer
            Dim gridY As Integer = y - m_grid.Top
            For i As Integer = 0 To m_grid.Rows.Count - 1
                Dim bounds As Rectangle = m_grid.GetRowDisplayRectangle(i, False)
                If bounds.Height > 0 AndAlso gridY >= bounds.Top AndAlso gridY < bounds.Bottom Then Return i
            Next
            Return -1
        End Function

        Friend Function CurrentValue(dataField As String) As Object
            Dim row As Integer = Bookmark
            If row < 0 Then Return DBNull.Value
            Return DirectCast(m_manager.List(row), DataRowView)(dataField)
        End Function

        ''' <summary>Moves the DataGridView's current cell to the current row.</summary>
        Private Sub ShowCurrentRow()
            Dim row As Integer = Bookmark
            If row < 0 OrElse row >= m_grid.Rows.Count Then Return
            If m_grid.CurrentCell IsNot Nothing AndAlso m_grid.CurrentCell.RowIndex = row Then Return
            Dim first As DataGridViewColumn = m_grid.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
            If first Is Nothing Then Return
            Try
                m_grid.CurrentCell = m_grid.Rows(row).Cells(first.Index)
            Catch ex As InvalidOperationException
                ' The DataGridView refuses to move (e.g. a pending edit); the current row stays set.
            End Try
        End Sub

        ''' <summary>A row the user picked in the DataGridView becomes the current row.</summary>
        Private Sub GridCurrentCellChanged(sender As Object, e As EventArgs)
            If m_applying OrElse m_manager Is Nothing OrElse m_grid.CurrentCell Is Nothing Then Return
            Dim row As Integer = m_grid.CurrentCell.RowIndex
            If row >= 0 AndAlso row < m_manager.Count AndAlso m_manager.Position <> row Then m_manager.Position = row
        End Sub

#End Region

#Region "Control plumbing"

        Public Overrides Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
            Set(value As Boolean)
                MyBase.AllowDrop = value
                m_grid.AllowDrop = value
            End Set
        End Property

        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            m_grid.ContextMenuStrip = ContextMenuStrip
            MyBase.OnContextMenuStripChanged(e)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(240, 150)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_initializing = False
            ApplySettings()
        End Sub

#End Region

        ''' <summary>
        ''' The hosted DataGridView. A mouse click never opens a cell editor (editing starts with a
        ''' keystroke or F2; check boxes still toggle), so no editor covers the grid and Click,
        ''' DoubleClick and MouseDown keep reaching the C1TrueDBGrid.
        ''' </summary>
        Private Class GridView
            Inherits DataGridView

            Private m_inMouseMessage As Boolean

            Protected Overrides Sub WndProc(ByRef m As Message)
                Const WM_LBUTTONDOWN As Integer = &H201, WM_MBUTTONDBLCLK As Integer = &H209
                If m.Msg < WM_LBUTTONDOWN OrElse m.Msg > WM_MBUTTONDBLCLK Then
                    MyBase.WndProc(m)
                    Return
                End If
                m_inMouseMessage = True
                Try
                    MyBase.WndProc(m)
                Finally
                    m_inMouseMessage = False
                End Try
            End Sub

            Protected Overrides Sub OnCellBeginEdit(e As DataGridViewCellCancelEventArgs)
                If m_inMouseMessage AndAlso Not TypeOf Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then
                    e.Cancel = True
                    Return
                End If
                MyBase.OnCellBeginEdit(e)
            End Sub
        End Class

#Region "Designer properties, kept as plain values"

        ''' <summary>
        ''' In this stub AlternatingRows is only stored and the rows are drawn alike, unlike
        ''' C1TrueDBGrid, where True shows odd and even rows in two different styles.
        ''' </summary>
        Public Property AlternatingRows As Boolean
        ''' <summary>
        ''' In this stub FetchRowStyles is only stored and no per-row style event is ever raised,
        ''' unlike C1TrueDBGrid, where True makes the grid raise FetchRowStyle for each row it
        ''' draws.
        ''' </summary>
        Public Property FetchRowStyles As Boolean
        ''' <summary>
        ''' In this stub FilterBar is only stored and no filter row appears under the headers,
        ''' unlike C1TrueDBGrid, which then shows a filter bar the user can type into. Here
        ''' FilterText is set only from code.
        ''' </summary>
        Public Property FilterBar As Boolean
        Public Property GroupByCaption As String = ""
        Public Property PropBag As String = ""
        Public Property TabAction As TabActionEnum = TabActionEnum.ControlNavigation

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Images As List(Of Image)
            Get
                Return m_images
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property PreviewInfo As PreviewInfo
            Get
                Return m_previewInfo
            End Get
        End Property

        ''' <summary>
        ''' In this stub PrintInfo, like PreviewInfo, is only kept as an object and the grid offers
        ''' no printing or print preview, unlike C1TrueDBGrid, which prints and previews through
        ''' these settings.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property PrintInfo As PrintInfo
            Get
                Return m_printInfo
            End Get
        End Property

#End Region

    End Class

End Namespace
