' Applies stored per-table column settings to a grid. For each grid column, it looks up the
' caption, width, lock, checkbox display and number format by table and field, then writes them
' onto the grid's columns and first split. The instance also serves as the lookup record:
' getspalte passes its properties to a MySpaltenTitel lookup keyed by Tabelle and Feld, and the
' update loops read those properties right after that call. After the loop, ColumnOrder rebuilds
' the first split's display columns in the order stored in spaltendaten. The three update variants
' differ in how they treat the aktiv column and columns without a caption.
Imports C1.Win.C1TrueDBGrid

Namespace Utils
Public Class Tabellenspalte

    ''' <summary>
    ''' These fields hold the settings of the most recently looked-up column. The loops never reset
    ''' them between columns, so each iteration works with whatever the last lookup left.
    ''' </summary>
    Private m_table As String
    Private m_field As String
    Private m_spaltenname As String
    Private m_locked As Boolean
    Private m_Width As Integer
    Private m_Order As Integer
    Private m_alsHacken As Boolean
    Private m_tiptext As String
    Private m_numberformat As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Applies the settings to the given grid as soon as the object is constructed.
    ''' </summary>
    Public Sub New(ByRef daten As Object, ByRef tablename As String, ByRef ds As DataSet)
        Spaltentitel_aktualisieren(daten, tablename, ds)
    End Sub

    ''' <summary>
    ''' Sends Tabelle, Feld and the setting properties to the lookup. Any exception is shown in a
    ''' message box and not rethrown, so the calling loop carries on with the current property
    ''' values.
    ''' </summary>
    Function getspalte()
        Try
            Dim lclTable As New MySpaltenTitel
            lclTable.getspalte(Tabelle, Feld, spaltenname, locked, ColWith, Order, AlsHacken, TipText, Numberformat)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Property ColWith() As Integer
        Get
            Return m_Width
        End Get
        Set(ByVal value As Integer)
            m_Width = value
        End Set
    End Property

    Public Property Order() As Integer
        Get
            Return m_Order
        End Get
        Set(ByVal value As Integer)
            m_Order = value
        End Set
    End Property

    Public Property Tabelle() As String
        Get
            Return m_table
        End Get
        Set(ByVal value As String)
            m_table = value
        End Set
    End Property

    Public Property Feld() As String
        Get
            Return m_field
        End Get
        Set(ByVal value As String)
            m_field = value
        End Set
    End Property

    Public Property spaltenname() As String
        Get
            Return m_spaltenname
        End Get
        Set(ByVal value As String)
            m_spaltenname = value
        End Set
    End Property

    Public Property locked() As Boolean
        Get
            Return m_locked
        End Get
        Set(ByVal value As Boolean)
            m_locked = value
        End Set
    End Property

    Public Property AlsHacken() As Boolean
        Get
            Return m_alsHacken
        End Get
        Set(ByVal value As Boolean)
            m_alsHacken = value
        End Set
    End Property

    Public Property TipText() As String
        Get
            Return m_tiptext
        End Get
        Set(ByVal value As String)
            m_tiptext = value
        End Set
    End Property

    Property Numberformat() As String
        Get
            Return m_numberformat
        End Get
        Set(ByVal value As String)
            m_numberformat = value
        End Set
    End Property

    ''' <summary>
    ''' The grid is taken as a late-bound Object, so a misspelled member only fails at run time.
    ''' </summary>
    Function Spaltentitel_aktualisieren(ByRef daten As Object, ByRef tablename As String, ByRef ds As DataSet)
        Tabelle = tablename

        ' Feld must be set before getspalte, because the lookup is keyed by the current Tabelle
        ' and Feld.
        For i As Integer = 0 To daten.Columns.Count - 1
            Feld = daten.Columns(i).DataField
            getspalte()

            daten.Columns(i).Caption = spaltenname
            ' A stored width of 0 hides the column. For example, a width of 0 sets width 0 and
            ' Visible False, while a width of 120 just sets the width to 120.
            If ColWith = 0 Then
                daten.Splits(0).DisplayColumns(i).Width = 0
                daten.Splits(0).DisplayColumns(i).Visible = False
            Else
                daten.Splits(0).DisplayColumns(i).Width = ColWith
            End If
            ' Locked is only ever set to True here and is never cleared, so a column that was
            ' locked earlier stays locked.
            If locked = True Then daten.Splits(0).DisplayColumns(i).Locked = True

            If AlsHacken = True Then
                daten.Columns(i).ValueItems.Presentation = PresentationEnum.CheckBox          'als Hacken anzeigen
            End If

            ' A field named aktiv, in any case, becomes a checkbox column that defaults to True
            ' and is filtered to True.
            Select Case LCase(daten.Columns(i).DataField)
                Case "aktiv"
                    daten.Columns(i).ValueItems.Presentation = PresentationEnum.CheckBox           'als Hacken anzeigen
                    daten.Columns(i).ValueItems.DefaultItem = True
                    daten.Columns(i).DefaultValue = True
                    daten.Columns(i).FilterText = True
                Case Else
                    'nix
            End Select
            'ERSTELLUNGSDATUM ANZEIGEN
            Select Case LCase(daten.Columns(i).DataField)
                Case "erstellt_am", "erstelltam"
                    ' Now() is evaluated once, during this call, so every new row gets this
                    ' timestamp, not its own creation time.
                    daten.Columns(i).DefaultValue = Now()
                Case Else
                    'nix tun
            End Select

            ' DateTime columns get a German date-time format first. A non-empty stored
            ' Numberformat assigned just below overrides it.
            If daten.Columns(i).DataType.Name = "DateTime" Then
                daten.Columns(i).NumberFormat = "dd.MM.yyyy HH:mm:ss"
            End If
            If Not Numberformat = "" Then
                daten.columns(i).numberformat = Numberformat
            End If
        Next
        ' Reordering runs after the loop, because the loop addresses DisplayColumns by the same
        ' index as Columns.
        Me.ColumnOrder(tablename, daten)
        daten.HeadingStyle.WrapText = False
    End Function
    ''' <summary>
    ''' Same as the DataSet variant, except that passing False for Aktiv_Spalte_True_Setzen leaves
    ''' the aktiv column untouched.
    ''' </summary>
    Function Spaltentitel_aktualisieren(ByRef daten As Object, ByRef tablename As String, ByRef dt As System.Data.DataTable, Optional Aktiv_Spalte_True_Setzen As Boolean = True)
        Tabelle = tablename

        For i As Integer = 0 To daten.Columns.Count - 1
            Feld = daten.Columns(i).DataField
            getspalte()

            daten.Columns(i).Caption = spaltenname
            If ColWith = 0 Then
                daten.Splits(0).DisplayColumns(i).Width = 0
                daten.Splits(0).DisplayColumns(i).Visible = False
            Else
                daten.Splits(0).DisplayColumns(i).Width = ColWith
            End If
            If locked = True Then daten.Splits(0).DisplayColumns(i).Locked = True

            If AlsHacken = True Then
                daten.Columns(i).ValueItems.Presentation = PresentationEnum.CheckBox          'als Hacken anzeigen
            End If

            Select Case LCase(daten.Columns(i).DataField)
                Case "aktiv"
                    If Not Aktiv_Spalte_True_Setzen = True Then Exit Select
                    daten.Columns(i).ValueItems.Presentation = PresentationEnum.CheckBox           'als Hacken anzeigen
                    daten.Columns(i).ValueItems.DefaultItem = True
                    daten.Columns(i).DefaultValue = True
                    daten.Columns(i).FilterText = True
                Case Else
                    'nix
            End Select
            'ERSTELLUNGSDATUM ANZEIGEN
            Select Case LCase(daten.Columns(i).DataField)
                Case "erstellt_am", "erstelltam"
                    daten.Columns(i).DefaultValue = Now()
                Case Else
                    'nix tun
            End Select

            If daten.Columns(i).DataType.Name = "DateTime" Then
                daten.Columns(i).NumberFormat = "dd.MM.yyyy HH:mm:ss"
            End If
            If Not Numberformat = "" Then
                daten.columns(i).numberformat = Numberformat
            End If
        Next
        Me.ColumnOrder(tablename, daten)
        daten.HeadingStyle.WrapText = False
    End Function

    ''' <summary>
    ''' Columns without a stored caption are collapsed. The aktiv column is only configured when
    ''' Aktiv_Filter is non-empty, and its filter text is then set to that value.
    ''' </summary>
    Function Spaltentitel_aktualisieren_Optionaler_Aktiv_Filer(ByRef daten As Object, ByRef tablename As String, ByRef dt As System.Data.DataTable, Optional ByVal Aktiv_Filter As String = "")
        Tabelle = tablename

        For i As Integer = 0 To daten.Columns.Count - 1
            Feld = daten.Columns(i).DataField
            getspalte()
            ' With an empty caption, the column gets width 0 and everything else is skipped. That
            ' includes lock, formats and the aktiv handling, and Visible is not set to False.
            If spaltenname = "" Then
                daten.Splits(0).DisplayColumns(i).Width = 0
                Continue For
            End If
            daten.Columns(i).Caption = spaltenname

            If ColWith = 0 Then
                daten.Splits(0).DisplayColumns(i).Width = 0
                daten.Splits(0).DisplayColumns(i).Visible = False
            Else
                daten.Splits(0).DisplayColumns(i).Width = ColWith
            End If
            If locked = True Then daten.Splits(0).DisplayColumns(i).Locked = True

            If AlsHacken = True Then
                daten.Columns(i).ValueItems.Presentation = PresentationEnum.CheckBox          'als Hacken anzeigen
            End If

            Select Case LCase(daten.Columns(i).DataField)
                Case "aktiv"
                    If Aktiv_Filter = "" Then Exit Select
                    daten.Columns(i).ValueItems.Presentation = PresentationEnum.CheckBox           'als Hacken anzeigen
                    daten.Columns(i).ValueItems.DefaultItem = True
                    daten.Columns(i).DefaultValue = True
                    daten.Columns(i).FilterText = Aktiv_Filter
                Case Else
                    'nix
            End Select
            'ERSTELLUNGSDATUM ANZEIGEN
            Select Case LCase(daten.Columns(i).DataField)
                Case "erstellt_am", "erstelltam"
                    daten.Columns(i).DefaultValue = Now()
                Case Else
                    'nix tun
            End Select

            If daten.Columns(i).DataType.Name = "DateTime" Then
                daten.Columns(i).NumberFormat = "dd.MM.yyyy HH:mm:ss"
            End If
            If Not Numberformat = "" Then
                daten.columns(i).numberformat = Numberformat
            End If
        Next
        Me.ColumnOrder(tablename, daten)
        daten.HeadingStyle.WrapText = False
    End Function

    ''' <summary>
    ''' Rebuilds the first split so that it holds only the display columns listed for this table, in
    ''' their stored order.
    ''' </summary>
    Function ColumnOrder(ByVal Tablename As String, ByRef Data As C1TrueDBGrid) As Object
        Dim Col As DataRow()
        Dim Columns As New Collection
        Dim Cls As C1DisplayColumn
        Dim ColGrid As C1DisplayColumn

        ' Single quotes are doubled so the table name fits inside the quoted filter expression.
        ' The rows are sorted by Reihenfolge descending, then by Eintragnr.
        Col = spaltendaten.Select("Tabelle='" & Replace(Tablename, "'", "''") & "'", "Reihenfolge desc, Eintragnr")
        For Each Cls In Data.Splits(0).DisplayColumns
            Columns.Add(Cls)
        Next
        ' The columns are saved in the Collection before the split is emptied, so they can be
        ' re-inserted afterwards.
        While Data.Splits(0).DisplayColumns.Count > 0
            Data.Splits(0).DisplayColumns.RemoveAt(0)
        End While
        ' Each match is inserted at position 0 and the rows arrive in descending order, so the
        ' final order is ascending. For example, rows with Reihenfolge 3, 2 and 1 insert col3,
        ' then col2 ahead of it, then col1, giving col1, col2, col3.
        For Each dr As DataRow In Col
            For Each ColGrid In Columns
                ' The fourth field of each row is matched against the display column name. A
                ' display column with no matching row is not re-inserted and drops out of the
                ' split.
                If ColGrid.Name = dr(3) Then
                    Data.Splits(0).DisplayColumns.Insert(0, ColGrid)
                End If
            Next
        Next
    End Function


End Class
End Namespace
