Imports C1.Win.C1TrueDBGrid
Imports TalbeRix
Imports TalbeRix.DMS

''' <summary>
''' The document list control, run in a window as a host program runs it.
''' </summary>
Public Class ControlTests
    Inherits TestBase

    <Test>
    Public Sub Load_lists_the_active_documents_of_product_and_kind_with_the_column_settings()
        ' NewProduktNr raises a shared counter on each call, so the product has no documents from
        ' other tests and the list shows only what this test adds.
        Dim P As Integer = NewProduktNr()
        Dim nPdf As Integer = AddDocument(P, 1, "Plan", "plan.pdf")
        Dim nWord As Integer = AddDocument(P, 1, "Brief", "brief.docx")
        ' With Aktiv False, AddDocument saves the record and then deactivates it with
        ' Delete_Dokument, so the row exists but must not be listed.
        AddDocument(P, 1, "Alt", "alt.pdf", False)
        ' Same product but kind 2, while Host sets Doktype 1 by default, so this row must not be
        ' listed either.
        AddDocument(P, 2, "Testdrehbuch", "test.pdf")
        ' A second new product, so this row checks that the list filters by product.
        AddDocument(NewProduktNr(), 1, "Fremd", "fremd.pdf")

        ' Host shows the control in a form and pumps messages, so the grid has loaded before it is
        ' read.
        Dim grd As C1TrueDBGrid = Grid(Host(P))

        ' ShownValues moves the bookmark 0, 1, 2 and so on until the grid refuses one, reading
        ' Dokumentnr each time; only the two active kind-1 rows of P may appear, in the order they
        ' were added.
        Assert.That(ShownValues(grd), [Is].EqualTo({nPdf, nWord}))
        Dim lstCaptions = grd.Splits(0).DisplayColumns.Cast(Of C1DisplayColumn).Select(Function(c) c.Name)
        ' The display columns carry the captions from the stored column settings, not the names of
        ' the data columns.
        Assert.That(lstCaptions, [Is].EqualTo({"Nr.", "Typ", "Bezeichnung", "Beschreibung", "Datei", "Version", "Versionsdatum", "Aktiv", "Erstellt am", "Mutiert am"}))
        ' Index 2 is "Bezeichnung" in the caption list above.
        Assert.That(grd.Splits(0).DisplayColumns(2).Width, [Is].EqualTo(180))
        Assert.That(grd.Columns("Aktiv").ValueItems.Presentation, [Is].EqualTo(PresentationEnum.CheckBox))
        ' DokIcon holds a number that value items translate into a picture, so the raw values
        ' below are icon numbers.
        Assert.That(grd.Columns("DokIcon").ValueItems.Translate, [Is].True)
        ' 0 for the .pdf row and 1 for the .docx row, the same numbers the icon test below
        ' expects.
        Assert.That(ShownValues(grd, "DokIcon"), [Is].EqualTo({0, 1}))

        ' A server that does not answer: the list says so and stays usable.
        Assert.That(Grid(Host(P, 1, Unreachable)).Enabled, [Is].True)
        ' Player records the text of each message box it answers and answers Cancel when no answer
        ' is queued, so the connection failure must leave at least one entry here.
        Assert.That(Questions, [Is].Not.Empty)
    End Sub

    <Test>
    Public Sub Icon_is_chosen_by_the_end_of_the_file_name()
        Dim P As Integer = NewProduktNr()
        ' Expected icon per file name: case does not matter (b.DOCX), .dot counts as Word, .jpg
        ' and .tif share 7, .txt and a name without a dot share 6, and a web address gets 4 like
        ' .html.
        Dim dicIcons As New Dictionary(Of String, Integer) From {
            {"a.pdf", 0}, {"b.DOCX", 1}, {"c.dot", 1}, {"d.xlsx", 2}, {"e.ppt", 3}, {"f.html", 4}, {"g.msg", 5},
            {"h.jpg", 7}, {"i.tif", 7}, {"j.txt", 6}, {"ab", 6}, {"http://example.org/x", 4}}
        For Each sName As String In dicIcons.Keys
            AddDocument(P, 1, "x", sName)
        Next
        ' A record with an empty file name; the loop below expects icon 4 for it.
        AddDocument(P, 1, "www.example.org", "")

        ' The grid's own DataTable is read instead of walking bookmarks, so every loaded row is
        ' checked.
        Dim tblShown As DataTable = CType(Grid(Host(P)).DataSource, DataTable)

        For Each drRow As DataRow In tblShown.Rows
            Dim sName As String = CStr(drRow("Filename"))
            ' The file name is the key back into dicIcons; passing sName as the message names the
            ' failing row.
            Assert.That(drRow("DokIcon"), [Is].EqualTo(If(sName = "", 4, dicIcons(sName))), sName)
        Next
    End Sub

    <Test>
    Public Sub Show_Toolbar_and_Show_Editfunctions_hide_the_toolbar_and_the_edit_commands()
        Dim ctl As Dokumente = Host(NewProduktNr())
        ' Three toolbar buttons and three context-menu items; Item looks in ToolStrip1 first and
        ' then in the grid's context menu.
        Dim sEdit() As String = {"TSBtnNew", "TSBtnDelete", "TSBtnEdit", "NeuesDokumentToolStripMenuItem",
                                 "DokumentInformationenBearbeitenToolStripMenuItem", "DokumentLöschenToolStripMenuItem"}

        ctl.Show_Editfunctions = False
        For Each sName As String In sEdit
            ' Available is checked because it reports the item's own setting, while Visible also
            ' depends on the parent being shown.
            Assert.That(Item(ctl, sName).Available, [Is].False, sName)
        Next
        ' Hiding the edit commands leaves both show commands available.
        Assert.That(Item(ctl, "TSBtnShow").Available, [Is].True)
        Assert.That(Item(ctl, "DokumentanzeigenToolStripMenuItem").Available, [Is].True)

        ctl.Show_Editfunctions = True
        ' Switching back makes all six edit commands available again.
        Assert.That(sEdit.All(Function(sName) Item(ctl, sName).Available), [Is].True)

        ctl.Show_Toolbar = False
        ' The host form is shown, so the strip's Visible follows the property.
        Assert.That(Field(Of ToolStrip)(ctl, "ToolStrip1").Visible, [Is].False)
    End Sub

    <Test>
    Public Sub New_document_inserts_a_record_that_saving_fills_with_the_file()
        Dim P As Integer = NewProduktNr()
        Dim nBefore As Integer = AddDocument(P, 1, "Vorher", "vorher.pdf")
        ' The content includes P, so the blob check at the end can only match this file.
        Dim bContent() As Byte = Text.Encoding.UTF8.GetBytes("Inhalt von " & P)
        ' TempFile writes the bytes under TempPath and returns the full path.
        Dim sFile As String = TempFile("neu" & P & ".txt", bContent)
        Dim ctl As Dokumente = Host(P)
        ' The step is queued before the click, because the click blocks in the modal dialog until
        ' Player runs the step on it through BeginInvoke.
        DialogSteps.Enqueue(Sub(frm)
                                Field(Of TextBox)(frm, "txtBezeichnung").Text = "Neu"
                                ' as the file button fills them
                                Field(Of TextBox)(frm, "txtFilename").Text = sFile
                                Field(Of TextBox)(frm, "txtOriginalFilename_incl_path").Text = sFile
                                ' The record should keep only the bare file name, as the sFilename
                                ' check below expects.
                                Field(Of TextBox)(frm, "txtDateiname").Text = IO.Path.GetFileName(sFile)
                                SaveAndQuit(frm)
                            End Sub)

        Item(ctl, "TSBtnNew").PerformClick()

        ' Numbers are expected to come one after another, so the new record follows the document
        ' added just before it.
        Dim Dokument As clsDok = LoadDocument(nBefore + 1)
        Assert.That(Dokument.sBezeichnung.Value, [Is].EqualTo("Neu"))
        ' iKeyValue holds the product number the record belongs to.
        Assert.That(Dokument.iKeyValue.Value, [Is].EqualTo(P))
        Assert.That(Dokument.sFilename.Value, [Is].EqualTo(IO.Path.GetFileName(sFile)))
        Assert.That(Dokument.blobDocImage.Value, [Is].EqualTo(bContent))
        ' The list reloads after the dialog closes and shows the new row after the old one.
        Assert.That(ShownValues(Grid(ctl)), [Is].EqualTo({nBefore, nBefore + 1}))
        ' A complete save must not open any message box.
        Assert.That(Questions, [Is].Empty)
    End Sub

    <Test>
    Public Sub Edit_loads_the_current_row_and_the_list_keeps_row_and_filter()
        Dim P As Integer = NewProduktNr()
        Dim n1 As Integer = AddDocument(P, 1, "Erstes", "a.pdf")
        Dim n2 As Integer = AddDocument(P, 1, "Zweites", "b.pdf")
        AddDocument(P, 1, "Inaktiv", "c.pdf", False)
        Dim ctl As Dokumente = Host(P)
        Dim grd As C1TrueDBGrid = Grid(ctl)
        ' Bookmark 1 is the second shown row, n2, because the inactive row is not listed.
        grd.Bookmark = 1
        ' Set inside the step, which runs on the UI thread while PerformClick waits for the modal
        ' dialog.
        Dim sLoaded As String = Nothing
        DialogSteps.Enqueue(Sub(frm)
                                sLoaded = Field(Of TextBox)(frm, "txtBezeichnung").Text
                                Field(Of TextBox)(frm, "txtBezeichnung").Text = "Geändert"
                                SaveAndQuit(frm)
                            End Sub)

        Item(ctl, "DokumentInformationenBearbeitenToolStripMenuItem").PerformClick()

        Assert.That(sLoaded, [Is].EqualTo("Zweites"))
        ' The reload after saving must keep the current row.
        Assert.That(grd.Bookmark, [Is].EqualTo(1))
        ' Column Value reads the current row, which now shows the changed name.
        Assert.That(grd.Columns("Bezeichnung").Value, [Is].EqualTo("Geändert"))
        ' The reload must still leave out the inactive row.
        Assert.That(ShownValues(grd), [Is].EqualTo({n1, n2}))
    End Sub

    <Test>
    Public Sub Deactivate_from_the_list_and_from_the_dialog_keeps_the_record_inactive()
        Dim P As Integer = NewProduktNr()
        Dim n1 As Integer = AddDocument(P, 1, "Eins", "a.pdf")
        Dim n2 As Integer = AddDocument(P, 1, "Zwei", "b.pdf")
        Dim ctl As Dokumente = Host(P)
        Dim grd As C1TrueDBGrid = Grid(ctl)
        ' The first row, n1, is the one deleted below.
        grd.Bookmark = 0

        ' No to the confirmation must leave both rows listed.
        Answers.Enqueue(DialogResult.No)
        Item(ctl, "TSBtnDelete").PerformClick()
        Assert.That(ShownValues(grd), [Is].EqualTo({n1, n2}))
        ' Yes deactivates n1 and the list drops it at once.
        Answers.Enqueue(DialogResult.Yes)
        Item(ctl, "TSBtnDelete").PerformClick()
        ' Delete keeps the record and only clears bAktiv.
        Assert.That(LoadDocument(n1).bAktiv.Value, [Is].False)
        Assert.That(ShownValues(grd), [Is].EqualTo({n2}))

        DialogSteps.Enqueue(Sub(frm)
                                ' The answer is queued before the click, which blocks on the
                                ' message box; Player still answers it because message boxes are
                                ' checked before the Busy flag.
                                Answers.Enqueue(DialogResult.Yes)
                                Item(frm, "TSBtnDelete").PerformClick()
                            End Sub)
        ' After n1 is gone the current row is n2, so the dialog opens that record; its delete
        ' button closes it, so the step needs no quit.
        Item(ctl, "TSBtnEdit").PerformClick()
        Assert.That(LoadDocument(n2).bAktiv.Value, [Is].False)
        ' Deactivating from the dialog keeps the record's other data.
        Assert.That(LoadDocument(n2).sBezeichnung.Value, [Is].EqualTo("Zwei"))
        Assert.That(ShownValues(grd), [Is].Empty)
        ' The two list questions (No, then Yes) use one wording and the dialog uses its own.
        Assert.That(Questions, [Is].EqualTo({"Dokument wirklich löschen?", "Dokument wirklich löschen?", "Das Dokument wirklich löschen?"}))
    End Sub

    <Test>
    Public Sub Open_writes_the_stored_content_under_TempFilePath()
        Dim P As Integer = NewProduktNr()
        ' Bytes include 0 and 255, so any write that is not binary would change them.
        Dim bContent() As Byte = {37, 80, 68, 70, 0, 1, 2, 255}
        Dim sName As String = "offen" & P & ".pdf"
        Dim n As Integer = AddDocument(P, 1, "Offen", sName)
        ' Save_File stores the file's bytes in record n and returns True on success.
        Assert.That(New clsDok().Save_File(n, TempFile("quelle" & P, bContent)), [Is].True)
        Dim ctl As Dokumente = Host(P)

        ' The show command writes the blob under TempPath with the record's file name, which is
        ' read back here.
        Item(ctl, "TSBtnShow").PerformClick()

        Assert.That(IO.File.ReadAllBytes(IO.Path.Combine(TempPath, sName)), [Is].EqualTo(bContent))

        ' The dialog's show button opens the record it holds, also after "new".
        Dim frm As New frmDokument(n, 1, P, False, False)
        ' Shown without being modal, so Show returns at once, the clicks below run directly and
        ' Player runs no dialog steps on it.
        frm.Show()
        ' New switches the dialog to a fresh record; the show button must then open that one, not
        ' n.
        Item(frm, "TSBtnNew").PerformClick()
        Field(Of TextBox)(frm, "txtFilename").Text = TempFile("quelle_neu" & P, {7, 8})
        Field(Of TextBox)(frm, "txtDateiname").Text = "neu" & P & ".pdf"
        Item(frm, "TSBtnSave").PerformClick()
        Field(Of Button)(frm, "btnDokumentAnzeigen").PerformClick()
        ' The bytes saved for the new record come back under its new name.
        Assert.That(IO.File.ReadAllBytes(IO.Path.Combine(TempPath, "neu" & P & ".pdf")), [Is].EqualTo({7, 8}))
        SaveAndQuit(frm)
    End Sub

    <Test>
    Public Sub Dropped_files_open_one_prefilled_dialog_each_and_are_stored()
        Dim P As Integer = NewProduktNr()
        ' Two files of different kinds, each expected to become its own record.
        Dim sFiles() As String = {TempFile("drop1_" & P & ".pdf", {1, 2, 3}), TempFile("drop2_" & P & ".xlsx", {4, 5})}
        Dim ctl As Dokumente = Host(P)
        Dim lstPrefilled As New List(Of String)
        ' One step per file, because each dropped file opens its own modal dialog, one after the
        ' other.
        For Each sFile As String In sFiles
            DialogSteps.Enqueue(Sub(frm)
                                    ' The dialog is expected to prefill Bezeichnung with the
                                    ' dropped file's name.
                                    lstPrefilled.Add(Field(Of TextBox)(frm, "txtBezeichnung").Text)
                                    SaveAndQuit(frm)
                                End Sub)
        Next

        ' Drop calls the grid's protected OnDragDrop through reflection and returns only after
        ' both dialogs have closed.
        Drop(Grid(ctl), New DataObject(DataFormats.FileDrop, sFiles))

        Assert.That(lstPrefilled, [Is].EqualTo(sFiles.Select(Function(s) IO.Path.GetFileName(s))))
        Dim tblDokumente As DataTable = ctl.Get_Dokumente(P)
        Assert.That(tblDokumente.Rows.Count, [Is].EqualTo(2))
        For Each drRow As DataRow In tblDokumente.Rows
            ' Single matches each stored file name to exactly one source path and fails when none
            ' or both match.
            Dim sSource As String = sFiles.Single(Function(s) s.EndsWith(CStr(drRow("Filename"))))
            Assert.That(LoadDocument(CInt(drRow("Dokumentnr"))).blobDocImage.Value, [Is].EqualTo(IO.File.ReadAllBytes(sSource)))
        Next
    End Sub

    <Test>
    Public Sub A_dropped_web_link_opens_the_hyperlink_dialog_and_is_stored()
        Dim P As Integer = NewProduktNr()
        ' P makes the link unique to this test's product.
        Dim sLink As String = "http://example.org/dokument/" & P
        Dim ctl As Dokumente = Host(P)
        Dim bLinkPanel As Boolean
        DialogSteps.Enqueue(Sub(frm)
                                ' Both panels are read: the hyperlink panel must be visible and
                                ' the document panel hidden.
                                bLinkPanel = Field(Of Panel)(frm, "pnlHyperlink").Visible And Not Field(Of Panel)(frm, "pnlDokument").Visible
                                Field(Of TextBox)(frm, "txtBezeichnung").Text = "Webseite"
                                SaveAndQuit(frm)
                            End Sub)

        ' Plain text dropped on the grid is taken as a web link.
        Drop(Grid(ctl), New DataObject("System.String", sLink))

        Assert.That(bLinkPanel, [Is].True)
        ' Rows(0) is the link, because the product has no other document.
        Dim nLink As Integer = CInt(ctl.Get_Dokumente(P).Rows(0)("Dokumentnr"))
        Dim Dokument As clsDok = LoadDocument(nLink)
        ' Type 6 is the hyperlink type, as the master data test reads it.
        Assert.That(Dokument.iDokumenttypNr.Value, [Is].EqualTo(6))
        Assert.That(Dokument.sFilename.Value, [Is].EqualTo(sLink))
        Assert.That(Dokument.sOriginalFilename_incl_Path.Value, [Is].EqualTo(sLink))
        Assert.That(Dokument.sBezeichnung.Value, [Is].EqualTo("Webseite"))

        ' Dragging something that is neither files nor text over the grid is refused.
        Dim deEnter As DragEventArgs = Drop(Grid(ctl), New DataObject(DataFormats.Bitmap, New Bitmap(1, 1)), "OnDragEnter")
        Assert.That(deEnter.Effect, [Is].EqualTo(DragDropEffects.None))
    End Sub

    <Test>
    Public Sub Get_Dokumente_and_Exists_Testdrehbuch_answer_callers()
        Dim P As Integer = NewProduktNr()
        Dim Dokument As New clsDok
        ' -1 means the product has no kind-2 document yet.
        Assert.That(Dokument.Exists_Testdrehbuch(P), [Is].EqualTo(-1))
        Dim nFirst As Integer = AddDocument(P, 2, "Drehbuch 1", "d1.docx")
        AddDocument(P, 2, "Drehbuch 2", "d2.docx")
        AddDocument(P, 1, "Plan", "plan.pdf", False)
        ' With two kind-2 documents, the first number added is returned.
        Assert.That(Dokument.Exists_Testdrehbuch(P), [Is].EqualTo(nFirst))

        ' A control that is never shown still answers, with only ConnectionString and Doktype set.
        Dim tblDokumente As DataTable = New Dokumente With {.ConnectionString = ConnectionString, .Doktype = 1}.Get_Dokumente(P)
        ' Unlike the grid, Get_Dokumente also returns inactive records, and it returns only the
        ' kind set in Doktype.
        Assert.That(tblDokumente.Rows.Count, [Is].EqualTo(1))
        Assert.That(tblDokumente.Rows(0)("Bezeichnung"), [Is].EqualTo("Plan"))
        Assert.That(tblDokumente.Rows(0)("Aktiv"), [Is].False)
    End Sub
End Class
