Imports TalbeRix
Imports TalbeRix.DMS

''' <summary>
''' The document dialog on its own and the rules of saving and closing.
''' </summary>
Public Class DialogTests
    Inherits TestBase

    ''' <summary>
    ''' Shown without being modal and pumped, so the form has loaded before fields are read; Player
    ''' only answers message boxes for it.
    ''' </summary>
    Private Function Open(ByVal frm As frmDokument) As frmDokument
        frm.Show()
        Pump()
        Return frm
    End Function

    <Test>
    Public Sub Copy_and_new_record_then_quit_removes_only_the_unsaved_new_record()
        Dim P As Integer = NewProduktNr()
        Dim n As Integer = AddDocument(P, 1, "Vorlage", "vorlage.pdf")
        Dim frm As frmDokument = Open(New frmDokument(n, 1, P, False, False))

        ' Copy stores the copy at once: n+1 can be loaded before any save.
        Item(frm, "TSBtnCopy").PerformClick()
        Assert.That(LoadDocument(n + 1).sBezeichnung.Value, [Is].EqualTo("Vorlage"))
        Assert.That(LoadDocument(n + 1).sFilename.Value, [Is].EqualTo("vorlage.pdf"))
        Item(frm, "TSBtnSave").PerformClick()

        ' New empties the fields and already inserts n+2 for the product.
        Item(frm, "TSBtnNew").PerformClick()
        Assert.That(Field(Of TextBox)(frm, "txtBezeichnung").Text, [Is].EqualTo(""))
        Assert.That(LoadDocument(n + 2).iKeyValue.Value, [Is].EqualTo(P))

        ' Quitting with no typed changes removes the unsaved new record, while the saved copy
        ' remains.
        Item(frm, "TSBtnQuit").PerformClick()
        Assert.That(frm.Visible, [Is].False)
        Assert.That(LoadDocument(n + 2).iKeyValue.IsNull, [Is].True)
        Assert.That(LoadDocument(n + 1).sBezeichnung.Value, [Is].EqualTo("Vorlage"))
        ' With no changes typed, nothing is asked.
        Assert.That(Questions, [Is].Empty)
    End Sub

    <Test>
    Public Sub Closing_with_changes_asks_and_Cancel_keeps_No_drops_Yes_saves()
        Dim P As Integer = NewProduktNr()
        ' Number 0 with True opens the dialog on a new record that is already stored; its number
        ' is read from the list, where it is the product's only row.
        Dim frm As frmDokument = Open(New frmDokument(0, 1, P, False, True))
        Dim nNew As Integer = CInt(New Dokumente With {.ConnectionString = ConnectionString, .Doktype = 1}.Get_Dokumente(P).Rows(0)("Dokumentnr"))
        Field(Of TextBox)(frm, "txtBezeichnung").Text = "Entwurf"

        ' Cancel to the save question keeps the form open.
        Answers.Enqueue(DialogResult.Cancel)
        Item(frm, "TSBtnQuit").PerformClick()
        Assert.That(frm.Visible, [Is].True)
        ' No closes the form and removes the new record.
        Answers.Enqueue(DialogResult.No)
        Item(frm, "TSBtnQuit").PerformClick()
        Assert.That(frm.Visible, [Is].False)
        Assert.That(LoadDocument(nNew).iKeyValue.IsNull, [Is].True)

        ' The second new record gets the next number, nNew + 1.
        frm = Open(New frmDokument(0, 1, P, False, True))
        Field(Of TextBox)(frm, "txtBezeichnung").Text = "Gespeichert"
        Answers.Enqueue(DialogResult.Yes)
        Item(frm, "TSBtnQuit").PerformClick()
        Assert.That(LoadDocument(nNew + 1).sBezeichnung.Value, [Is].EqualTo("Gespeichert"))
        ' One save question per quit, three quits in all.
        Assert.That(Questions, [Is].EqualTo(Enumerable.Repeat("Möchten Sie die Änderungen speichern?", 3)))
    End Sub

    <Test>
    Public Sub Type_Hyperlink_switches_the_panel_and_the_date_picker_fills_the_version_date()
        Dim P As Integer = NewProduktNr()
        Dim n As Integer = AddDocument(P, 1, "Datiert", "")
        Dim frm As frmDokument = Open(New frmDokument(n, 1, P, False, False))
        Dim cboTyp As ComboBox = Field(Of ComboBox)(frm, "cboxDokumenttyp")

        ' Choosing type 6 switches the panels at once, and choosing 1 switches them back.
        cboTyp.SelectedValue = 6
        Assert.That(Field(Of Panel)(frm, "pnlHyperlink").Visible And Not Field(Of Panel)(frm, "pnlDokument").Visible, [Is].True)
        cboTyp.SelectedValue = 1
        Assert.That(Field(Of Panel)(frm, "pnlDokument").Visible And Not Field(Of Panel)(frm, "pnlHyperlink").Visible, [Is].True)

        Field(Of DateTimePicker)(frm, "dtPickerVersionsdatum").Value = New Date(2026, 3, 14)
        ' The picker writes into the masked box; StartPlayer sets the invariant culture, which
        ' gives this month-first form.
        Assert.That(Field(Of MaskedTextBox)(frm, "txtVersionsdatum").Text, [Is].EqualTo("03/14/2026"))
        Item(frm, "TSBtnSave").PerformClick()
        ' Saving reads the masked text back into the version date.
        Assert.That(LoadDocument(n).daVersionsdatum.Value, [Is].EqualTo(New Date(2026, 3, 14)))
        Item(frm, "TSBtnQuit").PerformClick()
    End Sub

    <Test>
    Public Sub Saving_with_a_missing_file_warns_writes_nothing_and_keeps_the_changes_unsaved()
        Dim P As Integer = NewProduktNr()
        Dim n As Integer = AddDocument(P, 1, "Ohne Datei", "")
        Dim frm As frmDokument = Open(New frmDokument(n, 1, P, False, False))
        Field(Of TextBox)(frm, "txtBezeichnung").Text = "Geändert"
        ' A path under TempPath that is never written.
        Field(Of TextBox)(frm, "txtFilename").Text = IO.Path.Combine(TempPath, "fehlt.pdf")

        ' OK closes the warning.
        Answers.Enqueue(DialogResult.OK)
        Item(frm, "TSBtnSave").PerformClick()

        Assert.That(Questions, [Is].EqualTo({"Die gewählte Datei ist nicth vorhanden."}))
        ' Nothing was written, not even the changed name.
        Assert.That(LoadDocument(n).sBezeichnung.Value, [Is].EqualTo("Ohne Datei"))

        ' Closing asks to save; Yes fails the same way and the form stays open, No closes it.
        Answers.Enqueue(DialogResult.Yes)
        Answers.Enqueue(DialogResult.OK)
        Item(frm, "TSBtnQuit").PerformClick()
        Assert.That(frm.Visible, [Is].True)
        Answers.Enqueue(DialogResult.No)
        Item(frm, "TSBtnQuit").PerformClick()
        Assert.That(frm.Visible, [Is].False)
        Assert.That(Questions, [Is].EqualTo({"Die gewählte Datei ist nicth vorhanden.", "Möchten Sie die Änderungen speichern?",
                                             "Die gewählte Datei ist nicth vorhanden.", "Möchten Sie die Änderungen speichern?"}))
        ' Neither save attempt wrote the name.
        Assert.That(LoadDocument(n).sBezeichnung.Value, [Is].EqualTo("Ohne Datei"))
    End Sub

    <Test>
    Public Sub Editing_a_hyperlink_document_shows_its_link_saving_keeps_it_and_unchanged_it_closes_without_a_question()
        Dim P As Integer = NewProduktNr()
        Dim sLink As String = "http://example.org/link/" & P
        Dim n As Integer = AddDocument(P, 1, "Link", sLink)
        Dim Dokument As clsDok = LoadDocument(n)
        ' The record is made a hyperlink, with the link as both file name and original path.
        Dokument.iDokumenttypNr = 6
        Dokument.sOriginalFilename_incl_Path = sLink
        Dokument.Save_Data()
        Dim frm As frmDokument = Open(New frmDokument(n, 1, P, False, False))

        ' The link box is filled from the stored link.
        Assert.That(Field(Of TextBox)(frm, "txtHyperlink").Text, [Is].EqualTo(sLink))
        ' Closing without changes asks nothing.
        Item(frm, "TSBtnQuit").PerformClick()
        Assert.That(frm.Visible, [Is].False)
        Assert.That(Questions, [Is].Empty)

        frm = Open(New frmDokument(n, 1, P, False, False))
        Field(Of TextBox)(frm, "txtBeschreibung").Text = "neue Beschreibung"
        ' Saving other fields must leave both link fields unchanged.
        SaveAndQuit(frm)

        Dokument = LoadDocument(n)
        Assert.That(Dokument.sBeschreibung.Value, [Is].EqualTo("neue Beschreibung"))
        Assert.That(Dokument.sFilename.Value, [Is].EqualTo(sLink))
        Assert.That(Dokument.sOriginalFilename_incl_Path.Value, [Is].EqualTo(sLink))

        frm = Open(New frmDokument(n, 1, P, False, False))
        ' Only one question is expected, so only one of the two queued answers is used.
        Answers.Enqueue(DialogResult.Yes)
        Answers.Enqueue(DialogResult.Yes)
        Item(frm, "TSBtnDelete").PerformClick()
        ' Deleting from the dialog also closes it.
        Assert.That(frm.Visible, [Is].False)
        Assert.That(LoadDocument(n).bAktiv.Value, [Is].False)
        Assert.That(Questions, [Is].EqualTo({"Das Dokument wirklich löschen?"}))
    End Sub
End Class
