' Looks up per-table column settings (name, locked, width, order, check flag, tip text, number
' format) in a DataTable shared through spaltendaten. When that table is empty, it is filled once
' through clsSpalten. getspalte filters by table and field and hands the results back through its
' ByRef arguments.
Imports TalbeRix.QUAVAREL.VV.DB
Imports TalbeRix.QUAVAREL.VV.DB.clsSpalten
Imports TalbeRix.QUAVAREL.VV
Imports System.Windows.Forms
Imports C1.Win.C1TrueDBGrid

Namespace Utils
Public Class MySpaltenTitel

    Dim spaltendata As DataTable
    Sub New()
        spaltendata = spaltendaten
        load_data()
    End Sub

    Sub dispose()
        spaltendata.Dispose()

    End Sub
    Function getspalte(ByVal tabelle As String, ByVal feld As String, _
                       ByRef spaltenname As String, ByRef locked As Boolean, _
                       ByRef colwidth As Integer, ByRef order As Integer, _
                       ByRef alshacken As Boolean, ByRef tiptext As String, ByRef numberformat As String)
        If spaltendata.Rows.Count = 0 Then
            load_data()
        End If

        Dim tabellendaten() As DataRow
        ' Single quotes are doubled for the Select filter, so field "O'Neil" becomes 'O''Neil'.
        ' Rows are sorted by Reihenfolge, then Eintragnr.
        tabellendaten = spaltendata.Select("Tabelle='" & Replace(tabelle, "'", "''") & "' and tabellenspalte='" & Replace(feld, "'", "''") & "'", "Reihenfolge, Eintragnr")

        ' With no match, locked comes back True and every other output is empty, zero or False.
        If tabellendaten.Length = 0 Then
            spaltenname = ""
            locked = True
            colwidth = 0
            order = 0
            alshacken = False
            tiptext = ""
            numberformat = ""
        End If
        Dim datenzeile As DataRow
        ' Each matching row overwrites the outputs, so the last row in sort order wins; items are
        ' read by fixed column position.
        For Each datenzeile In tabellendaten
            spaltenname = datenzeile.Item(3)
            locked = datenzeile.Item(4)
            colwidth = datenzeile.Item(6)
            order = datenzeile.Item(7)
            alshacken = datenzeile.Item(5)
            tiptext = datenzeile.Item(8)
            numberformat = datenzeile.Item(14).ToString
        Next
    End Function
    Sub load_data()
        ' Returns at once when rows are already present. Otherwise the fetched table is written
        ' back to spaltendaten, so other instances can reuse it.
        If spaltendata.Rows.Count > 0 Then Exit Sub
        Dim tblspalten As New clsSpalten()
        spaltendata.Rows.Clear()
        tblspalten.cpMainConnectionProvider = conn
        spaltendata = tblspalten.Select_All_Aktiv()
        spaltendaten = spaltendata

    End Sub
End Class
End Namespace
