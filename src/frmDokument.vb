' A Windows Forms dialog shows, creates, copies, edits and deletes one document record or
' hyperlink entry through a single clsDok instance. A constructor either takes an existing
' document number or creates a record with Add_New, and Load then binds the type list, attaches
' change tracking, fills the fields with Get_Data and switches to the hyperlink layout when
' needed. Edits set FormDataChanged through ChangesMade, and Check_Changes asks whether to save
' before copying, creating or closing. Save_data writes the fields back and then stores the file.
' When the form closes and Dokument still reports Neuer_Datensatz, that record is deleted.
Imports TalbeRix.DMS
Imports TalbeRix.Utils
Imports TalbeRix.QUAVAREL.VV.DB

Public Class frmDokument

#Region "Form Variablen"
    ''' <summary>
    ''' Shared by every method here: Get_Data reloads it, Save_data writes into it, and the toolbar
    ''' actions read its current iDokumentNr.
    ''' </summary>
    Private Dokument As New clsDok
    Private DokumentAblageTyp As New clsLC_Dokumenttyp
    Private DokumentAblageTypen As New DataTable
    Private FormReadonly As Boolean = False
    ''' <summary>
    ''' Set by ChangesMade on any tracked control change and cleared by Get_Data and by a successful
    ''' save, so Check_Changes only prompts after real user edits.
    ''' </summary>
    Private FormDataChanged As Boolean = False
    Private SpaltenTitel As New Tabellenspalte
    ''' <summary>
    ''' Number of the record currently shown, replaced on each Get_Data call and passed to Show_Doc.
    ''' </summary>
    Private Aktuelles_Dokument As Integer
    ''' <summary>
    ''' Key value written to Dokument.iKeyValue on every save and used as the owner when TSBtnNew
    ''' adds a record.
    ''' </summary>
    Private Aktuelles_Element As Integer
    Private Doktype As Integer
    Private Aktueller_Doktype As Integer
    Private Anzeige As Boolean = False

    Private SaveFileName As String = ""
    ''' <summary>
    ''' Constructor-side flag only; Load copies it into Dokument.Neuer_Datensatz and clears it.
    ''' </summary>
    Private Neuer_Datensatz As Boolean = False
    Private ishyperlink As Boolean = False
    Private hyperlink As String = ""

#End Region

    ''' <summary>
    ''' Read-only forms close without any prompt; otherwise a Cancel answer or a failed save keeps
    ''' the form open.
    ''' </summary>
    Private Sub FormularClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If FormReadonly Then
            'Unbedingt ausgelassen werden muss der Fall in dem das Formular nur zum Anzeigen aufgerufen wurde.
        ElseIf Not Check_Changes() Then
            e.Cancel = True
        Else
            ' Runs after the user chose No or saved, so a record that Dokument still flags as new
            ' is removed rather than left behind.
            If Dokument.Neuer_Datensatz Then
                Dokument.Delete(Dokument.iDokumentNr.Value)
            End If
            Me.Dispose()
        End If
    End Sub

    Private Function Check_Changes() As Boolean
        ' Exit Function here leaves the Boolean result at its default False.
        If FormReadonly Then
            Exit Function
        End If
        If FormDataChanged Then
            Select Case MsgBox("Möchten Sie die Änderungen speichern?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question)

                Case MsgBoxResult.Cancel
                    Check_Changes = False
                    Exit Function

                Case MsgBoxResult.No
                    Check_Changes = True
                    Exit Function

                ' Returns False when Save_data stops at the missing-file check, so the form stays.
                Case MsgBoxResult.Yes
                    Check_Changes = Save_data()
            End Select
        Else
            Check_Changes = True
        End If
    End Function

    'kann das Form zum Anzeigen eines Dokumentes angewählt werden?
    Public Sub New(ByVal DokumentNr As Integer, ByVal Doktype As Integer, Optional ByVal Elementnr As Integer = -1, Optional ByVal Anzeige As Boolean = False, Optional ByVal CreateNew As Boolean = False)


        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' With CreateNew the record exists in the store before the form is shown, and Add_New's
        ' return value becomes the number that Load passes to Get_Data.
        If CreateNew Then

            Aktuelles_Dokument = Dokument.Add_New(Elementnr, Doktype)
            Neuer_Datensatz = True
        Else
            Aktuelles_Dokument = DokumentNr
        End If

        Me.Anzeige = Anzeige

        Aktuelles_Element = Elementnr

        Me.Doktype = Doktype

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    'kann zum Erfassen eines Hyperlinks aufgerufen werden.
    Public Sub New(ByVal Produktnr As Integer, ByVal Hyperlink As Boolean, ByVal Link As String)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Hyperlink entries are created with document type 1 for the given product; the link is
        ' kept in the hyperlink field because Get_Data in Load overwrites the text boxes.
        Aktuelles_Dokument = Dokument.Add_New(Produktnr, 1)
        Neuer_Datensatz = True

        Me.Anzeige = Anzeige

        Aktuelles_Element = Produktnr

        Me.Doktype = 1
        ishyperlink = True
        txtOriginalFilename_incl_path.Text = Link
        txtHyperlink.Text = Link
        Me.hyperlink = Link
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    'kann zum Erfassen eines Dokumentes aufgerufen werden.
    Public Sub New(ByVal DokumentNr As Integer, ByVal Doktype As Integer, Optional ByVal Elementnr As Integer = -1, Optional ByVal Anzeige As Boolean = False, Optional ByVal CreateNew As Boolean = False, Optional ByVal Filename As String = "")


        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Creates the record and saves the file name fields at once, e.g. a Filename of
        ' D:\x\Plan.pdf gives a Bezeichnung and sFilename of Plan.pdf and keeps the full path as
        ' the original name.
        If CreateNew Then

            Aktuelles_Dokument = Dokument.Add_New(Elementnr, Doktype)
            Neuer_Datensatz = True
            Dokument.sBezeichnung = System.IO.Path.GetFileName(Filename)
            Dokument.sFilename = System.IO.Path.GetFileName(Filename)
            Dokument.sOriginalFilename_incl_Path = Filename
            Dokument.Save_Data()
            txtDateiname.Text = System.IO.Path.GetFileName(Filename)
            txtFilename.Text = Filename
        Else
            Aktuelles_Dokument = DokumentNr
        End If

        Me.Anzeige = Anzeige

        Aktuelles_Element = Elementnr

        Me.Doktype = Doktype

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Private Sub frmDokument_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In display mode both search and save are disabled, and the disabled save button then
        ' makes the form read-only below.
        If Anzeige Then
            TSBtnSuche.Enabled = False
            TSBtnSave.Enabled = False
        Else
            TSBtnSuche.Enabled = True
        End If

        ' Read-only also applies when the save button was made unavailable, so copy, new and
        ' delete are switched off for either reason.
        If Not TSBtnSave.Enabled Or Not TSBtnSave.Available Then
            FormReadonly = True
            TSBtnCopy.Enabled = False
            TSBtnNew.Enabled = False
            TSBtnDelete.Enabled = False
        Else
            FormReadonly = False
        End If

        Dokument.Get_Dokumenttypen()
        cboxDokumenttyp.DataSource = Dokument.Dokumenttypdaten
        cboxDokumenttyp.DisplayMember = "Bezeichnung"
        cboxDokumenttyp.ValueMember = "Dokumenttypnr"
        ' Handlers are attached before Get_Data, so loading fires them; Get_Data resets
        ' FormDataChanged afterwards, and so does showing the stored link.
        AddChanges(Me)
        Get_Data(Aktuelles_Dokument)
        ' For type value 6 the stored original path is shown as the link, and the flag is cleared
        ' again because that assignment fires ChangesMade.
        If cboxDokumenttyp.SelectedValue = 6 Then
            txtHyperlink.Text = txtOriginalFilename_incl_path.Text
            FormDataChanged = False
        End If
        If Neuer_Datensatz Then
            Dokument.Neuer_Datensatz = True
            Neuer_Datensatz = False
        End If
        txtBezeichnung.Focus()


        ' Runs after Get_Data, so the link passed to the hyperlink constructor replaces whatever
        ' was loaded, and the height is recomputed for the hyperlink panel.
        If ishyperlink Then
            cboxDokumenttyp.Text = "Hyperlink"
            txtHyperlink.Text = hyperlink
            cboxDokumenttyp.SelectedValue = 6
            Me.pnlDokument.Visible = False
            Me.pnlHyperlink.Visible = True
            Me.Height = ToolStrip1.Height + Panel1.Height + pnlHyperlink.Height + MenuStrip1.Height + 20
        End If
    End Sub

#Region "Toolstrip"
    Private Sub TSBtnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnQuit.Click
        Me.Close()
    End Sub

    Private Sub TSBtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnSave.Click
        If Not Save_data() Then
            Exit Sub
        End If
        txtMutiert_am.Text = Dokument.daMutiert_am.ToString
        FormDataChanged = False
    End Sub

    Private Sub TSBtnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnCopy.Click
        If Not Check_Changes() Then
            Exit Sub
        End If
        ' Create_Copy returns the new record's number, which is loaded at once and flagged as new
        ' so closing without keeping it deletes the copy.
        Get_Data(Dokument.Create_Copy(Dokument.iDokumentNr.Value))
        Dokument.Neuer_Datensatz = True
    End Sub

    Private Sub TSBtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnNew.Click
        If Not Check_Changes() Then
            Exit Sub
        End If
        ' txtFilename is cleared because Get_Data does not touch it, and otherwise the previous
        ' record's source path would be saved with the new one.
        Get_Data(Dokument.Add_New(Aktuelles_Element, Doktype))
        txtFilename.Text = ""
        Dokument.Neuer_Datensatz = True
        txtBezeichnung.Focus()
    End Sub

    Private Sub TSBtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnDelete.Click
        If MsgBox("Das Dokument wirklich löschen?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ' The form closes right after deletion; FormClosing then runs Check_Changes as usual.
            Dokument.Delete_Dokument(Dokument.iDokumentNr.Value)
            Me.Close()
        End If
    End Sub
#End Region

#Region " Menu "

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        TSBtnQuit_Click(sender, e)
    End Sub

#End Region

    Private Sub TSBtnSuche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnSuche.Click
        If Not FormReadonly Then
            ' Only the save prompt runs here; the result is not used.
            Check_Changes()
        End If
    End Sub

    Private Sub AddChanges(ByVal Container As Control)
        Dim C As New Collections.Generic.List(Of Control)

        ' The key "*" matches every control whose name is at least one character long, searched
        ' recursively from the form rather than from Container.
        GetControl(Me, "*", C)
        Dim handler As EventHandler
        handler = AddressOf ChangesMade

        ' Each control type gets the event that marks a real value change: text for text boxes,
        ' selected value for combo boxes and checked state for check boxes.
        For Each Ctrl As Control In C
            If TypeOf Ctrl Is TextBox Then
                Dim T As TextBox = DirectCast(Ctrl, TextBox)
                AddHandler T.TextChanged, handler
            End If

            If TypeOf Ctrl Is MaskedTextBox Then
                Dim T As MaskedTextBox = DirectCast(Ctrl, MaskedTextBox)
                AddHandler T.TextChanged, handler
            End If

            If TypeOf Ctrl Is ComboBox Then
                Dim CB As ComboBox = DirectCast(Ctrl, ComboBox)
                AddHandler CB.SelectedValueChanged, handler
            End If

            If TypeOf Ctrl Is CheckBox Then
                Dim CHK As CheckBox = DirectCast(Ctrl, CheckBox)
                AddHandler CHK.CheckedChanged, handler
            End If
        Next
    End Sub

    Private Sub ChangesMade(ByVal sender As Object, ByVal e As EventArgs)
        FormDataChanged = True
        Dim senderType As Type = sender.GetType()
        If senderType.Name = "MaskedTextBox" Then
            Dim m As MaskedTextBox = CType(sender, MaskedTextBox)
            ' A date of 01.01.1900 is shown as the empty mask; setting Text raises TextChanged
            ' again, which stops because the text no longer matches.
            If m.Text = "01.01.1900" Then
                m.Text = "  .  .    "
            End If
        End If
    End Sub

    Private Function GetControl(ByVal BaseControl As Control, ByVal Key As String, ByRef L As List(Of Control), Optional ByVal ReturnAtFirstElement As Boolean = False) As Boolean
        If L Is Nothing Then
            L = New List(Of Control)
        End If
        Dim found As Boolean = False
        Dim Search As Boolean

        ' Lowercasing the key and each name makes matching case-insensitive.
        If Key IsNot Nothing Then Key = Key.ToLower()

        If BaseControl.HasChildren Then
            For Each C As Control In BaseControl.Controls
                Search = False
                If Key Is Nothing Then
                    Search = True
                ElseIf C.Name.Length >= Key.Length Then
                    Key = Key.ToLower
                    If Key.StartsWith("*") Then
                        If Key.Substring(1) = C.Name.ToLower.Substring(C.Name.Length - (Key.Length - 1), Key.Length - 1) Then
                            Search = True
                        End If
                    ElseIf Key.EndsWith("*") Then
                        If Key.Substring(0, Key.Length - 1) = C.Name.ToLower.Substring(0, Key.Length - 1) Then
                            Search = True
                        End If
                    Else
                        If Key = C.Name.ToLower Then
                            Search = True
                        End If
                    End If
                End If
                If Search Then
                    L.Add(C)
                    ' With this flag, once a match is found no further child collections are
                    ' searched, but later siblings at this level are still compared.
                    If ReturnAtFirstElement Then
                        found = True
                    End If
                End If

                If Not found Then
                    GetControl(C, Key, L)
                End If
            Next
        End If

        ' True whenever L holds any control, including ones it held before the call.
        If L.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    'Handles for DateTimePickers
    Private Sub DateTimePicker_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtPickerVersionsdatum.ValueChanged
        Dim DTP As DateTimePicker = DirectCast(sender, DateTimePicker)
        Dim Name As String = DTP.Name

        ' Maps the picker name to its text box by dropping the first eight characters, e.g.
        ' dtPickerVersionsdatum gives txtVersionsdatum.
        Name = "txt" + Name.Substring(8, Name.Length - 8)
        Dim C As New List(Of Control)
        GetControl(Me, Name, C)
        For Each CC As Control In C
            Dim M As MaskedTextBox = DirectCast(CC, MaskedTextBox)
            M.Text = DTP.Value
        Next
    End Sub

#Region "Get_Data/Save_Data"
    Private Sub Get_Data(ByVal Dokumentnr As Integer)
        Aktuelles_Dokument = Dokumentnr
        Try

            ' Reloads the type list before reading the record, so the combo box lookup below uses
            ' current type data.
            Dokument.Get_Dokumenttypen()
            Dokument.Get_Dokument(Dokumentnr)

            txtBezeichnung.Text = Dokument.sBezeichnung.Value
            cboxDokumenttyp.SelectedValue = Dokument.iDokumenttypNr.Value
            txtBeschreibung.Text = Dokument.sBeschreibung.Value

            txtVersion.Text = Dokument.sVersion.ToString
            txtVersionsdatum.Text = Dokument.daVersionsdatum.ToString
            txtDateiname.Text = Dokument.sFilename.Value

            If Not txtDateiname.Text = "" Then
                btnDokumentAnzeigen.Enabled = True
            Else
                btnDokumentAnzeigen.Enabled = False
            End If

            ' The file name is display-only; it changes only through the file dialog or the
            ' hyperlink field.
            txtDateiname.ReadOnly = True
            SaveFileName = txtDateiname.Text
            txtOriginalFilename_incl_path.Text = Dokument.sOriginalFilename_incl_Path.Value
            txtErstellt_am.Text = Dokument.daErstellt_am.ToString
            txtMutiert_am.Text = Dokument.daMutiert_am.ToString
            txtMutierer.Text = Dokument.iMutierer.Value
            ' A failed read of the active flag defaults the record to active.
            Try
                cbaktiv.Checked = Dokument.bAktiv.Value
            Catch ex As Exception
                cbaktiv.Checked = True
            End Try

            ' A successful load enables every toolbar button except in display mode; a failed load
            ' leaves only quit and search usable.
            If Not Anzeige Then
                For Each C As ToolStripButton In ToolStrip1.Items
                    C.Enabled = True
                Next
            End If
            FormDataChanged = False
        Catch ex As Exception
            For Each C As ToolStripButton In ToolStrip1.Items
                C.Enabled = False
            Next
            TSBtnQuit.Enabled = True
            TSBtnSuche.Enabled = True
        End Try
        ' Cleared again after the Try block because filling the controls fires ChangesMade on
        ' every tracked field.
        FormDataChanged = False
    End Sub

    Private Function Save_data() As Boolean
        If Not ishyperlink Then
            ' The existence check is skipped for hyperlinks and for an empty path, so saving
            ' metadata without choosing a new file does not stop here.
            If Not txtFilename.Text = "" And Not cboxDokumenttyp.Text = "Hyperlink" Then
                If Not IO.File.Exists(txtFilename.Text) Then
                    MsgBox("Die gewählte Datei ist nicth vorhanden.", MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
        End If

        Dokument.iKeyValue = Aktuelles_Element

        Dokument.iDokumenttypNr = CInt(cboxDokumenttyp.SelectedValue)
        Dokument.sBezeichnung = txtBezeichnung.Text
        Dokument.sBeschreibung = txtBeschreibung.Text
        Dokument.sVersion = txtVersion.Text

        ' Text that is not a date, such as the empty mask, is stored as a database null.
        If IsDate(txtVersionsdatum.Text) Then
            Dokument.daVersionsdatum = CType(txtVersionsdatum.Text, Date)
        Else
            Dokument.daVersionsdatum = System.Data.SqlTypes.SqlDateTime.Null
        End If
        ' For type value 6 the link becomes both the file name and the original path before they
        ' are written.
        If cboxDokumenttyp.SelectedValue = 6 Then
            txtDateiname.Text = txtHyperlink.Text
            txtOriginalFilename_incl_path.Text = txtHyperlink.Text
        End If
        Dokument.sFilename = txtDateiname.Text
        Dokument.sOriginalFilename_incl_Path = txtOriginalFilename_incl_path.Text
        Dokument.bAktiv = cbaktiv.Checked
        Dokument.Save_Data()

        ' Save_File runs after Save_Data with the same document number; a failed file save only
        ' shows a message, and the method still returns True.
        If Not cboxDokumenttyp.Text = "Hyperlink" Then
            If Not Dokument.Save_File(Dokument.iDokumentNr.Value, txtFilename.Text) Then
                MsgBox("Die Datei konnte nicht gespeichert werden.", MsgBoxStyle.Exclamation)
            End If
            SaveFileName = txtDateiname.Text
        End If
        Return True
    End Function
#End Region

    Private Sub btnFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileOpen.Click

        OpenFileDialog1.ShowDialog()
        ' When the dialog has no file name, the previous path is kept, and both derived fields
        ' below are rebuilt from txtFilename, e.g. C:\a\b.pdf gives a file name of b.pdf.
        If Not OpenFileDialog1.FileName = "" Then
            txtFilename.Text = OpenFileDialog1.FileName
        End If
        txtOriginalFilename_incl_path.Text = txtFilename.Text
        txtDateiname.Text = System.IO.Path.GetFileName(txtFilename.Text)

    End Sub

    Private Sub btnDokumentAnzeigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDokumentAnzeigen.Click
        If Trim(Aktuelles_Dokument) = "" Then
            Exit Sub
        End If
        Try
            ' Any error from opening the document is reported as a message instead of escaping the
            ' click handler.
            Dokument.Show_Doc(Aktuelles_Dokument)
        Catch ex As Exception
            MsgBox("Die Datei konnte nicht geöffnet werden.", MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub txtDateiname_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDateiname.TextChanged
        ' The view button follows whether a file name is present, including when the hyperlink
        ' field fills this box.
        If Not txtDateiname.Text = "" Then
            btnDokumentAnzeigen.Enabled = True
        Else
            btnDokumentAnzeigen.Enabled = False
        End If

        txtDateiname.ReadOnly = True
    End Sub

    Private Sub cboxDokumenttyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxDokumenttyp.SelectedIndexChanged
        Try


            ' The panels are switched by the displayed type text, and the window height is the sum
            ' of the fixed bars, the visible panel and 20; any exception here is ignored.
            If cboxDokumenttyp.Text = "Hyperlink" Then
                pnlDokument.Visible = False
                pnlHyperlink.Visible = True
                Me.Height = ToolStrip1.Height + Panel1.Height + pnlHyperlink.Height + MenuStrip1.Height + 20
            Else
                pnlDokument.Visible = True
                pnlHyperlink.Visible = False
                Me.Height = ToolStrip1.Height + Panel1.Height + pnlDokument.Height + MenuStrip1.Height + 20
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtHyperlink_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHyperlink.TextChanged
        ' Mirrors the link into all three file fields, so Save_data stores the link as the file
        ' name and the view button becomes enabled.
        txtFilename.Text = txtHyperlink.Text
        txtOriginalFilename_incl_path.Text = txtHyperlink.Text
        txtDateiname.Text = txtHyperlink.Text
    End Sub


End Class
