Imports C1.Win.C1TrueDBGrid
Imports TalbeRix.Utils

''' <summary>
''' The stored column settings applied to a grid.
''' </summary>
Public Class GridSettingsTests
    Inherits TestBase

    ''' <summary>
    ''' Eintragnr 9000 plus the order keeps the rows' numbers apart.
    ''' </summary>
    Private Shared Sub AddSetting(ByVal Spalte As String, ByVal Titel As String, ByVal Breite As Integer, ByVal Reihenfolge As Integer, Optional ByVal AlsHacken As Boolean = False)
        Dim drSetting As DataRow = TalbeRix.Globals.spaltendaten.NewRow()
        drSetting("Eintragnr") = 9000 + Reihenfolge
        drSetting("Tabelle") = "Testliste"
        drSetting("Tabellenspalte") = Spalte
        drSetting("Spaltenname") = Titel
        drSetting("Locked") = True
        drSetting("AlsHacken") = AlsHacken
        drSetting("Breite") = Breite
        drSetting("Reihenfolge") = Reihenfolge
        drSetting("TipText") = ""
        drSetting("Aktiv") = True
        TalbeRix.Globals.spaltendaten.Rows.Add(drSetting)
    End Sub

    <Test>
    Public Sub Settings_give_captions_widths_order_and_the_Aktiv_filter_in_all_three_variants()
        Dim Spalten As New Tabellenspalte
        Dim Einstellungen As New MySpaltenTitel ' loads the stored settings into Globals.spaltendaten
        ' The rows are added only when the settings table lacks them, so they are not added twice.
        If TalbeRix.Globals.spaltendaten.Select("Tabelle = 'Testliste'").Length = 0 Then
            AddSetting("Nr", "Nummer", 50, 3)
            AddSetting("Name", "Name", 120, 1)
            AddSetting("Aktiv", "Aktiv", 40, 2, True)
            ' Width 0 hides the column, as checked below.
            AddSetting("Datum", "Datum", 0, 4)
        End If
        Dim tblData As New DataTable
        tblData.Columns.Add("Nr", GetType(Integer))
        tblData.Columns.Add("Name", GetType(String))
        tblData.Columns.Add("Aktiv", GetType(Boolean))
        tblData.Columns.Add("Datum", GetType(Date))
        ' Extra has no setting and is expected to be left out of the display columns.
        tblData.Columns.Add("Extra", GetType(String))
        tblData.Rows.Add(1, "aktiv", True, Now, "")
        tblData.Rows.Add(2, "inaktiv", False, Now, "")
        Dim frmHost As New Form
        Dim grd As New C1TrueDBGrid With {.Dock = DockStyle.Fill}
        frmHost.Controls.Add(grd)
        frmHost.Show()

        grd.DataSource = tblData
        Spalten.Spaltentitel_aktualisieren(grd, "Testliste", tblData)
        Pump()
        ' Columns follow Reihenfolge, 1 Name, 2 Aktiv, 3 Nummer, 4 Datum, and take their captions.
        Assert.That(grd.Splits(0).DisplayColumns.Cast(Of C1DisplayColumn).Select(Function(c) c.Name), [Is].EqualTo({"Name", "Aktiv", "Nummer", "Datum"}))
        Assert.That(grd.Splits(0).DisplayColumns(0).Width, [Is].EqualTo(120))
        Assert.That(grd.Splits(0).DisplayColumns(3).Visible, [Is].False)
        Assert.That(grd.Splits(0).DisplayColumns(0).Locked, [Is].True)
        ' Date columns get this format from the settings call.
        Assert.That(grd.Columns("Datum").NumberFormat, [Is].EqualTo("dd.MM.yyyy HH:mm:ss"))
        Assert.That(grd.Columns("Aktiv").ValueItems.Presentation, [Is].EqualTo(PresentationEnum.CheckBox))
        ' This variant shows only active rows, so only Nr 1 remains.
        Assert.That(ShownValues(grd, "Nr"), [Is].EqualTo({1}))

        grd.DataSource = tblData
        ' With an empty DataSet as the third argument, order and filter stay the same.
        Spalten.Spaltentitel_aktualisieren(grd, "Testliste", New DataSet)
        Assert.That(grd.Splits(0).DisplayColumns.Cast(Of C1DisplayColumn).Select(Function(c) c.Name), [Is].EqualTo({"Name", "Aktiv", "Nummer", "Datum"}))
        Assert.That(ShownValues(grd, "Nr"), [Is].EqualTo({1}))

        grd.DataSource = tblData
        ' The filter text "False" goes on the Aktiv column and leaves only the inactive row, Nr 2.
        Spalten.Spaltentitel_aktualisieren_Optionaler_Aktiv_Filer(grd, "Testliste", tblData, "False")
        Assert.That(grd.Columns("Aktiv").FilterText, [Is].EqualTo("False"))
        Assert.That(ShownValues(grd, "Nr"), [Is].EqualTo({2}))
        frmHost.Close()
    End Sub
End Class
