Imports System.Data.SqlTypes
Imports C1.Win.C1TrueDBGrid
Imports TalbeRix.DMS
Imports TalbeRix.QUAVAREL.VV.DB
Imports TalbeRix.QUAVAREL.VV.Sysadmin

''' <summary>
''' The data classes as callers use them and the rules below them.
''' </summary>
Public Class DataTests
    Inherits TestBase

    <Test>
    Public Sub Storage_locations_are_inserted_updated_loaded_and_bound_to_a_grid()
        ' A document to attach storage locations to.
        Dim n As Integer = AddDocument(NewProduktNr(), 1, "Abgelegt", "abgelegt.pdf")
        ' Str(n) gives the number with a leading space for positive values.
        Dim Orte As New DomainTable("Dokumentablageort", 0, Str(n))
        ' A new document has no storage locations yet.
        Assert.That(Orte.Tabledata.Tables(0).Rows.Count, [Is].EqualTo(0))
        Orte.Insert_Bottom_Table("DokumentNr", n, "Ablageort", "Archiv Keller")
        ' The location type is set on the new row itself before Save_Data.
        Orte.Tabledata.Tables(0).Rows(0)("DokumentablagetypNr") = 1
        Orte.Save_Data()

        Orte = New DomainTable("Dokumentablageort", 0, Str(n), 7)
        Assert.That(Orte.Tabledata.Tables(0).Rows(0)("Ablageort"), [Is].EqualTo("Archiv Keller"))
        ' Aktiv was never set, yet the stored row reads True.
        Assert.That(Orte.Tabledata.Tables(0).Rows(0)("Aktiv"), [Is].True)
        Orte.Tabledata.Tables(0).Rows(0)("Beschreibung") = "Regal 3"
        Orte.Save_Data()
        ' Neither the insert nor the update may open a message box.
        Assert.That(Questions, [Is].Empty)

        Assert.That(New DomainTable("Dokumentablageort", Str(n), 7).Tabledata.Tables(0).Rows(0)("Beschreibung"), [Is].EqualTo("Regal 3"))
        ' The last argument narrows the rows: "1" finds the saved location and "2" finds none.
        Assert.That(New DomainTable("Dokumentablageort", 0, Str(n), 7, "1").Tabledata.Tables(0).Rows.Count, [Is].EqualTo(1))
        Assert.That(New DomainTable("Dokumentablageort", 0, Str(n), 7, "2").Tabledata.Tables(0).Rows.Count, [Is].EqualTo(0))
        Dim Alle As New DomainTable("Dokumentablageort")
        ' Without filter arguments, Load_Data loads the whole table, so the test picks this
        ' document's row with Select.
        Alle.Load_Data()
        Assert.That(Alle.Tabledata.Tables(0).Select("DokumentNr = " & n).Length, [Is].EqualTo(1))
        ' An unknown table name fails in SQL Server, and the SqlException reaches the caller.
        Assert.That(Function() New DomainTable("Dokumentablageort_fehlt"), Throws.InstanceOf(Of SqlClient.SqlException))

        Dim frmHost As New Form
        Dim grd As New C1TrueDBGrid With {.Dock = DockStyle.Fill}
        frmHost.Controls.Add(grd)
        frmHost.Show()
        ' Get_Ablageorte binds the document's locations to the given grid; Pump lets it load
        ' before reading.
        Call New clsDok().Get_Ablageorte(grd, n)
        Pump()
        Assert.That(ShownValues(grd, "Ablageort"), [Is].EqualTo({"Archiv Keller"}))
        frmHost.Close()
    End Sub

    <Test>
    Public Sub Master_data_lists_a_table_in_order_and_the_boards_of_a_type()
        Dim tblTypen As DataTable = New clsStammdaten().Get_Stammdaten("lc_Dokumenttyp", "Bezeichnung")
        Dim lstNamen = tblTypen.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Bezeichnung"))).ToList()
        ' The second argument sets the order, so the names must come back sorted.
        Assert.That(lstNamen, [Is].Ordered)
        Assert.That(tblTypen.Select("Dokumenttypnr = 6")(0)("Bezeichnung"), [Is].EqualTo("Hyperlink"))

        Dim tblGremien As DataTable = New clsStammdaten().Get_Gremium(1, 2)
        Assert.That(tblGremien.Rows.Count, [Is].EqualTo(1))
        Assert.That(tblGremien.Rows(0)("Bezeichnung"), [Is].EqualTo("Geschäftsleitung"))
        ' Get_Dokumenttypen lists six types.
        Assert.That(New clsDok().Get_Dokumenttypen().Rows.Count, [Is].EqualTo(6))

        ' StopPlayer restores the global connection string after the test, so the failure stays
        ' inside this test.
        TalbeRix.Globals.sConnectionString = Unreachable
        Assert.That(Sub() Call New clsStammdaten().Get_Gremium(1, 2), Throws.Exception)
    End Sub

    <Test>
    Public Sub Data_classes_insert_select_update_and_delete_their_rows()
        Roundtrip(New clsLC_Dokument, "iDokumentNr", "sBezeichnung")
        Roundtrip(New clsLC_Dokumenttyp, "iDokumenttypnr", "sBezeichnung")
        Roundtrip(New clsLC_DokumentAblageort, "iDokumentablageortNr", "sAblageort")
        Roundtrip(New clsLC_DokumentAblageTyp, "iDokumentAblageTypNr", "sBezeichnung")
    End Sub

    ''' <summary>
    ''' Properties are set and read by name; their first letter is a type prefix, so Substring(1)
    ''' gives the column, e.g. "iDokumentNr" becomes "DokumentNr".
    ''' </summary>
    Private Sub Roundtrip(ByVal Daten As clsDBInteractionBase, ByVal sKey As String, ByVal sText As String)
        ' The Delete at the end removes the row again, so later runs can insert this key.
        Const iKey As Integer = 900001
        ' A second instance of the same class, set only with the key, so what it loads comes from
        ' the database and not from Daten.
        Dim Geladen As clsDBInteractionBase = CType(Activator.CreateInstance(Daten.GetType()), clsDBInteractionBase)
        For Each Instanz As clsDBInteractionBase In {Daten, Geladen}
            Instanz.cpMainConnectionProvider = TalbeRix.Globals.conn
            CallByName(Instanz, sKey, CallType.Let, New SqlInt32(iKey))
        Next
        CallByName(Daten, sText, CallType.Let, New SqlString("eingefügt"))

        Assert.That(Daten.Insert(), [Is].True, Daten.GetType().Name)
        Assert.That(Geladen.SelectOne().Rows.Count, [Is].EqualTo(1))
        Assert.That(CallByName(Geladen, sText, CallType.Get).Value, [Is].EqualTo("eingefügt"))
        CallByName(Daten, sText, CallType.Let, New SqlString("geändert"))
        Assert.That(Daten.Update(), [Is].True)
        ' SelectAll returns every row, and Select filters it, e.g. "DokumentNr = 900001".
        Assert.That(Daten.SelectAll().Select(sKey.Substring(1) & " = " & iKey)(0)(sText.Substring(1)), [Is].EqualTo("geändert"))
        Assert.That(Daten.Delete(), [Is].True)
        ' After Delete, a select by the key finds no row.
        Assert.That(Geladen.SelectOne().Rows.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub Keys_count_up_per_table_with_the_connection_open_or_closed()
        Dim Key As New clsMyKey_Tabelle With {.cpMainConnectionProvider = TalbeRix.Globals.conn}
        ' Each name keeps its own counter, which rises by one per call.
        Assert.That(Key.get_dbkey("Zaehler_A"), [Is].EqualTo(1))
        TalbeRix.Globals.conn.OpenConnection()
        Assert.That(Key.get_dbkey("Zaehler_A"), [Is].EqualTo(2))
        ' A connection opened by the caller stays open after the call.
        Assert.That(TalbeRix.Globals.conn.scoDBConnection.State, [Is].EqualTo(ConnectionState.Open))
        TalbeRix.Globals.conn.CloseConnection(True)
        Assert.That(Key.get_dbkey("Zaehler_B"), [Is].EqualTo(1))
        ' A closed connection is closed again after the call.
        Assert.That(TalbeRix.Globals.conn.scoDBConnection.State, [Is].EqualTo(ConnectionState.Closed))
    End Sub

    <Test>
    Public Sub SelectOne_turns_NULL_columns_into_Null_values()
        ' The version fields are never set, so their columns stay NULL.
        Dim n As Integer = AddDocument(NewProduktNr(), 1, "Ohne Datum", "")
        Dim Dokument As New clsDok
        ' Values set beforehand show that Get_Dokument overwrites them with Null instead of
        ' keeping them.
        Dokument.daVersionsdatum = Now
        Dokument.sVersionsNr = "alt"

        Dokument.Get_Dokument(n)

        Assert.That(Dokument.daVersionsdatum.IsNull, [Is].True)
        Assert.That(Dokument.sVersionsNr.IsNull, [Is].True)
        Assert.That(Dokument.sBezeichnung.Value, [Is].EqualTo("Ohne Datum"))
    End Sub
End Class
