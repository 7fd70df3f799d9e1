' A user control that lists the documents of one product in a grid, shows a file-type icon per
' row, and lets the user open, add, edit and delete documents or add them by drag and drop.
' Setting the public properties either copies the value into shared settings (connection string,
' employee number, temp path) or reloads the list (product number). Refresh_Dokumente is the
' central reload path: it calls Get_Dokumente, which replaces dtDokumente, binds it to the grid
' and, through Set_Imagevalues, fills and maps the DokIcon column. Every action that changes
' documents opens a frmDokument dialog or calls the Dokument object, then reloads through
' Refresh_Dokumente.
Imports System.Data
Imports C1.Win.C1TrueDBGrid
Imports System.ComponentModel

Public Class Dokumente

    Private SpaltenTitel As New TalbeRix.Utils.Tabellenspalte
    ''' <summary>
    ''' Table currently bound to the grid. It is replaced on each load by Get_Dokumente and read by
    ''' Set_Imagevalues, so icon codes are always written into the rows of the most recent load.
    ''' </summary>
    Private dtDokumente As New DataTable
    ''' <summary>
    ''' Data access object that every load, delete and show action goes through.
    ''' </summary>
    Private Dokument As New DMS.clsDok

    Private m_ConnectionString As String
    ''' <summary>
    ''' Only a changed value is stored. It is also copied into conn.sConnectionString and
    ''' sConnectionString so that the data access code uses the same connection. The DefaultValue
    ''' attribute only informs the designer and does not initialize the field.
    ''' </summary>
    <Category("Options"), Description("ConnectionString"), DefaultValue("data source=dbserver.example;initial catalog=Vertragsverwaltung;persist security info=False;workstation id=WORKSTATION;packet size=4096;user id=sa;password=<password>")> _
    Public Property ConnectionString() As String
        Get
            ConnectionString = m_ConnectionString
        End Get
        Set(ByVal Value As String)
            If Not m_ConnectionString = Value Then
                m_ConnectionString = Value
                conn.sConnectionString = Value
                sConnectionString = Value
            End If

        End Set
    End Property

    Private m_ProduktNr As Integer
    ''' <summary>
    ''' A changed product number reloads the grid at once. Any failure during that reload is
    ''' swallowed, so assigning the property does not throw.
    ''' </summary>
    <Category("Options"), Description("ProduktNr"), DefaultValue(1)> _
    Public Property ProduktNr() As Integer
        Get
            ProduktNr = m_ProduktNr
        End Get
        Set(ByVal Value As Integer)
            If Not m_ProduktNr = Value Then
                m_ProduktNr = Value
                Try
                    Refresh_Dokumente()
                Catch

                End Try
            End If
        End Set
    End Property

    Private m_Doktype As Integer
    ''' <summary>
    ''' Unlike ProduktNr, a new type does not reload anything. It takes effect at the next
    ''' Refresh_Dokumente or when a frmDokument dialog is opened.
    ''' </summary>
    <DefaultValue(1), Description("Dokumenttype"), Category("Options")> _
    Public Property Doktype() As Integer
        Get
            Doktype = m_Doktype
        End Get
        Set(ByVal Value As Integer)
            If Not m_Doktype = Value Then m_Doktype = Value
        End Set
    End Property

    Private m_Mitarbeiternr As Integer
    ''' <summary>
    ''' A changed value is mirrored into Globals.Mitarbeiternr, where code outside this control can
    ''' read it.
    ''' </summary>
    <DefaultValue(1), Description("Mitarbeiternr"), Category("Options")> _
    Public Property Mitarbeiternr() As Integer
        Get
            Mitarbeiternr = m_Mitarbeiternr
        End Get
        Set(ByVal Value As Integer)
            If Not m_Mitarbeiternr = Value Then
                m_Mitarbeiternr = Value
                Globals.Mitarbeiternr = Value
            End If
        End Set
    End Property
    Private m_TempFilePath As String
    ''' <summary>
    ''' A changed path is copied into TmpFilepath. The DefaultValue attribute does not set the
    ''' field, so it stays Nothing until assigned.
    ''' </summary>
    <DefaultValue("h:\tssettings\themenmgmt"), Description("Temp Filepath"), Category("Options")> _
    Public Property TempFilePath() As String
        Get
            TempFilePath = m_TempFilePath
        End Get
        Set(ByVal Value As String)
            If Not m_TempFilePath = Value Then
                m_TempFilePath = Value
                TmpFilepath = Value
            End If

        End Set
    End Property

    ''' <summary>
    ''' The field initializer and the DefaultValue agree on True, so the toolbar is visible unless a
    ''' caller turns it off.
    ''' </summary>
    Private m_Show_Toolbar As Boolean = True
    <DefaultValue(True), Description("Dateimenu anzeigen"), Category("Options")> _
    Public Property Show_Toolbar() As Boolean
        Get
            Show_Toolbar = m_Show_Toolbar
        End Get
        Set(ByVal Value As Boolean)
            If Not m_Show_Toolbar = Value Then
                m_Show_Toolbar = Value
                Set_ShowToolbar()
            End If
        End Set
    End Property

    Private m_Show_Editfunctions As Boolean = True
    <Description("Editfunktionen anzeigen"), Category("Options"), DefaultValue(True)> _
    Public Property Show_Editfunctions() As Boolean
        Get

            Show_Editfunctions = m_Show_Editfunctions
        End Get
        Set(ByVal Value As Boolean)
            If Not m_Show_Editfunctions = Value Then
                m_Show_Editfunctions = Value
                Set_Editfunctions()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applies the current Show_Toolbar value to ToolStrip1. It is called from the setter and the
    ''' constructor so the UI matches the property in both cases.
    ''' </summary>
    Public Sub Set_ShowToolbar()
        If Show_Toolbar Then
            ToolStrip1.Visible = True
        Else
            ToolStrip1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the new, edit and delete actions together, as toolbar buttons and as menu
    ''' items. The show action (TSBtnShow and DokumentanzeigenToolStripMenuItem) is not touched, so
    ''' viewing stays available in both states.
    ''' </summary>
    Public Sub Set_Editfunctions()

        If Show_Editfunctions Then
            TSBtnNew.Visible = True
            TSBtnDelete.Visible = True
            TSBtnEdit.Visible = True
            NeuesDokumentToolStripMenuItem.Visible = True
            DokumentInformationenBearbeitenToolStripMenuItem.Visible = True
            DokumentLöschenToolStripMenuItem.Visible = True
        Else
            TSBtnNew.Visible = False
            TSBtnDelete.Visible = False
            TSBtnEdit.Visible = False
            NeuesDokumentToolStripMenuItem.Visible = False
            DokumentInformationenBearbeitenToolStripMenuItem.Visible = False
            DokumentLöschenToolStripMenuItem.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Runs before a hosting form assigns any property values. The copies made here are therefore
    ''' the initial field values (Nothing or 0 for fields without an initializer), and later
    ''' assignments through the setters overwrite them.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        conn.sConnectionString = ConnectionString
        sConnectionString = ConnectionString
        Globals.Mitarbeiternr = Mitarbeiternr
        TmpFilepath = TempFilePath

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Set_ShowToolbar()
        Set_Editfunctions()
    End Sub


    ''' <summary>
    ''' Reloads the grid while keeping the user's Aktiv filter and current row. Any error re-enables
    ''' the grid and is shown in a message box.
    ''' </summary>
    Private Sub Refresh_Dokumente()


        Try

            Dim RowBookmark As Integer
            ' "none" is a marker meaning no filter was read, so nothing is restored later.
            Dim FilterString As String = "none"


            Try
                ' Reading the filter can fail, for example when no Aktiv column exists yet before
                ' the first load. FilterString then keeps its marker value.
                FilterString = C1Dokumente.Columns("Aktiv").FilterText

            Catch ex As Exception

            End Try
            RowBookmark = C1Dokumente.Bookmark
            ' The grid is disabled while its data source is swapped, and it is re-enabled on both
            ' the success and error paths.
            C1Dokumente.Enabled = False
            Get_Dokumente(C1Dokumente, ImageListeDocIcon, Doktype)
            ' Re-applies the column titles to the new binding, keyed by "Dokument".
            SpaltenTitel.Spaltentitel_aktualisieren(C1Dokumente, "Dokument", dtDokumente, True)

            If FilterString <> "none" Then
                C1Dokumente.Columns("Aktiv").FilterText = FilterString
            End If

            ' The old row position may no longer exist after the reload, for example when the list
            ' got shorter. The error is ignored and the grid keeps the position rebinding gave it.
            Try
                C1Dokumente.Bookmark = RowBookmark


            Catch ex As Exception

            End Try

            C1Dokumente.Enabled = True


        Catch ex As Exception
            C1Dokumente.Enabled = True
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Main loader. It discards the previous table, loads the documents of ProduktNr with the given
    ''' type, binds the grid and sets the icons when an image list is passed. The Doktype parameter
    ''' shadows the property and defaults to 0; Refresh_Dokumente passes the property value.
    ''' </summary>
    Public Function Get_Dokumente(ByRef c1data As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Optional ByVal ImgList As ImageList = Nothing, Optional ByVal Doktype As Integer = 0)


        Try
            ' The Try covers the case where dtDokumente is already Nothing.
            dtDokumente.Dispose()
            dtDokumente = Nothing
        Catch ex As Exception
        End Try

        dtDokumente = Dokument.Get_Dokumente(ProduktNr, Doktype)

        c1data.DataSource = dtDokumente
        ' Binds the grid to the table by its name, so the table name must be set by
        ' Dokument.Get_Dokumente.
        c1data.DataMember = dtDokumente.TableName
        If Not ImgList Is Nothing Then
            Set_Imagevalues(c1data, ImgList)
        End If

    End Function

    ''' <summary>
    ''' Derives an icon code 0–7 for each row from the last four characters of its file name, writes
    ''' it into DokIcon, then maps those codes to bitmaps in the grid column. The table must contain
    ''' the Filename, Bezeichnung and DokIcon columns.
    ''' </summary>
    Private Sub Set_Imagevalues(ByRef c1data As C1.Win.C1TrueDBGrid.C1TrueDBGrid, _
        ByRef imglist As ImageList)

        Dim j As Integer
        Dim LastnameChar As String
        Dim docfilename As String




        For j = 0 To dtDokumente.Rows.Count - 1

            ' Rows without a file name use their Bezeichnung instead, which also covers links
            ' stored only by title.
            docfilename = dtDokumente.Rows(j).Item("Filename")

            If docfilename = "" Then
                docfilename = dtDokumente.Rows(j).Item("Bezeichnung")
            End If

            ' Names shorter than four characters would make Substring fail. Replacing them with
            ' ".div" sends them to Case Else, so "ab" gets code 6.
            If Len(docfilename) < 4 Then
                docfilename = ".div"
            End If

            ' Example: "Vertrag.pdf" gives ".PDF", which is code 0, and "Bericht.docx" gives
            ' "DOCX", which is code 1.
            LastnameChar = UCase(docfilename.Substring(Len(docfilename) - 4, 4))

            Select Case LastnameChar
                Case ".PDF"
                    dtDokumente.Rows(j).Item("DokIcon") = 0
                ' Four-letter extensions appear without a dot because they fill all four
                ' characters.
                Case Is = ".DOC", "DOCX", ".DOT", "DOTX"
                    dtDokumente.Rows(j).Item("DokIcon") = 1
                Case Is = ".XLS", ".XLT", "XLSX", "XLTX"
                    dtDokumente.Rows(j).Item("DokIcon") = 2
                Case Is = ".PPT", "PPTX"
                    dtDokumente.Rows(j).Item("DokIcon") = 3
                Case Is = ".HTM", "HTML", ".XML"
                    dtDokumente.Rows(j).Item("DokIcon") = 4
                Case Is = ".MSG"
                    dtDokumente.Rows(j).Item("DokIcon") = 5
                Case Is = ".JPG", ".TIF"
                    dtDokumente.Rows(j).Item("DokIcon") = 7
                Case Else
                    If InStr(UCase(docfilename), "WWW") > 0 Or InStr(UCase(docfilename), "HTTP") Then
                        dtDokumente.Rows(j).Item("DokIcon") = 4
                    Else
                        dtDokumente.Rows(j).Item("DokIcon") = 6
                    End If


            End Select

        Next


        ' The image list must hold at least eight images, and the index of each image equals its
        ' icon code.
        Dim bm As New Bitmap(imglist.Images(0))
        Dim dm As New Bitmap(imglist.Images(1))
        Dim em As New Bitmap(imglist.Images(2))
        Dim fm As New Bitmap(imglist.Images(3))
        Dim gm As New Bitmap(imglist.Images(4))
        Dim hm As New Bitmap(imglist.Images(5))
        Dim im As New Bitmap(imglist.Images(6))
        Dim jm As New Bitmap(imglist.Images(7))

        Dim myvaluepdf As New ValueItem
        Dim mywordvalue As New ValueItem
        Dim myexcelvalue As New ValueItem
        Dim mypptvalue As New ValueItem
        Dim myhtmlvalue As New ValueItem
        Dim mymsgvalue As New ValueItem
        Dim myunknownvalue As New ValueItem
        Dim myJPGvalue As New ValueItem


        myvaluepdf.DisplayValue = bm
        ' The value items hold the codes as strings "0" to "7", matched against the numbers
        ' written into DokIcon.
        myvaluepdf.Value = "0"
        mywordvalue.DisplayValue = dm
        mywordvalue.Value = "1"
        myexcelvalue.DisplayValue = em
        myexcelvalue.Value = "2"
        mypptvalue.DisplayValue = fm
        mypptvalue.Value = "3"
        myhtmlvalue.DisplayValue = gm
        myhtmlvalue.Value = "4"
        mymsgvalue.DisplayValue = hm
        mymsgvalue.Value = "5"
        myunknownvalue.DisplayValue = im
        myunknownvalue.Value = "6"
        myJPGvalue.DisplayValue = jm
        myJPGvalue.Value = "7"

        Try
            c1data.Columns("DokIcon").ValueItems.Values.Add(myvaluepdf)
            c1data.Columns("DokIcon").ValueItems.Values.Add(mywordvalue)
            c1data.Columns("DokIcon").ValueItems.Values.Add(myexcelvalue)
            c1data.Columns("DokIcon").ValueItems.Values.Add(mypptvalue)
            c1data.Columns("DokIcon").ValueItems.Values.Add(myhtmlvalue)
            c1data.Columns("DokIcon").ValueItems.Values.Add(mymsgvalue)
            c1data.Columns("DokIcon").ValueItems.Values.Add(myunknownvalue)
            c1data.Columns("DokIcon").ValueItems.Values.Add(myJPGvalue)
            ' With Translate on, the grid shows the bitmap instead of the stored number.
            c1data.Columns("DokIcon").ValueItems.Translate = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads by Vertragselementnr with the type fixed at 1, then binds the grid and sets icons
    ''' exactly like the first overload. It does not dispose the previous table first.
    ''' </summary>
    Public Function Get_Dokumente(ByRef c1data As C1.Win.C1TrueDBGrid.C1TrueDBGrid, _
        ByVal Vertragselementnr As Integer, _
        Optional ByVal ImgList As ImageList = Nothing)


        dtDokumente = Dokument.Get_Dokumente(Vertragselementnr, 1)

        c1data.DataSource = dtDokumente
        c1data.DataMember = dtDokumente.TableName
        If Not ImgList Is Nothing Then
            Set_Imagevalues(c1data, ImgList)
        End If
    End Function

    ''' <summary>
    ''' Returns the table for the given product and the current Doktype without binding the grid or
    ''' replacing dtDokumente.
    ''' </summary>
    Public Function Get_Dokumente(ByVal ProduktNr As Integer) As DataTable
        Get_Dokumente = Dokument.Get_Dokumente(ProduktNr, Doktype)
    End Function

    ''' <summary>
    ''' Handles drops onto the grid. Text starting with "http" opens a single dialog for that link.
    ''' Otherwise the drop is read as a file list.
    ''' </summary>
    Private Sub Dokumente_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles C1Dokumente.DragDrop
        Dim i As Integer
        Dim myfilename() As String
        Dim myeditdokument As TalbeRix.frmDokument

        Try
            ' If the drop has no string data, this line throws, and the empty Catch lets the code
            ' fall through to the file-list path.
            If e.Data.GetData("System.String").ToString.StartsWith("http") Then
                myeditdokument = New TalbeRix.frmDokument(ProduktNr, True, e.Data.GetData("System.String").ToString)
                myeditdokument.ShowDialog()
                Refresh_Dokumente()
                Exit Sub
            End If
        Catch
        End Try


        ' Each dropped file gets its own modal dialog, one after another, and the list reloads
        ' once after all dialogs are closed.
        myfilename = e.Data.GetData("FileDrop", False)

        For i = 0 To myfilename.Length - 1
            myeditdokument = New TalbeRix.frmDokument(0, _
                    Doktype, ProduktNr, False, True, myfilename(i))
            myeditdokument.ShowDialog()

        Next
        Refresh_Dokumente()

    End Sub
    ''' <summary>
    ''' At the control level only file drops are accepted. Link text is accepted only over the grid.
    ''' </summary>
    Private Sub Dokumente_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub Dokumente_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Refresh_Dokumente()
    End Sub

    ''' <summary>
    ''' A double click opens the document in the current row, the same as the show menu item.
    ''' </summary>
    Private Sub C1Dokumente_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1Dokumente.DoubleClick
        Try
            DokumentanzeigenToolStripMenuItem_Click(sender, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves the current row to the row under the pointer, so a following context-menu or
    ''' double-click action works on the row that was clicked.
    ''' </summary>
    Private Sub C1Dokumente_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Dokumente.MouseDown
        C1Dokumente.Bookmark = C1Dokumente.RowContaining(e.Y)
    End Sub

    ''' <summary>
    ''' Dokumentnr 0 opens the dialog for a new document of the current type and product. The list
    ''' reloads after the dialog closes.
    ''' </summary>
    Private Sub NeuesDokumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NeuesDokumentToolStripMenuItem.Click
        Try
            Dim myeditdokument As TalbeRix.frmDokument
            myeditdokument = New TalbeRix.frmDokument(0, _
                  Doktype, ProduktNr, False, True)
            myeditdokument.ShowDialog()
            Refresh_Dokumente()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only Yes deletes; No and Cancel leave the document untouched. The document number is taken
    ''' from the current row.
    ''' </summary>
    Private Sub DokumentLöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DokumentLöschenToolStripMenuItem.Click

        Try
            If MsgBox("Dokument wirklich löschen?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question) = _
                               MsgBoxResult.Yes Then
                Dokument.Delete_Dokument(CInt(C1Dokumente.Columns("Dokumentnr").Value))
                Refresh_Dokumente()
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Opens the document of the current row. Errors, such as no row being selected, are ignored.
    ''' </summary>
    Private Sub DokumentanzeigenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DokumentanzeigenToolStripMenuItem.Click
        Try
            Dokument.Show_Doc(CInt(C1Dokumente.Columns("Dokumentnr").Value))
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Opens the dialog with the current row's Dokumentnr instead of 0, then reloads so the changed
    ''' information appears.
    ''' </summary>
    Private Sub DokumentInformationenBearbeitenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DokumentInformationenBearbeitenToolStripMenuItem.Click
        Try
            Dim myeditdokument As TalbeRix.frmDokument
            myeditdokument = New TalbeRix.frmDokument(CInt(C1Dokumente.Columns("Dokumentnr").Value), _
                  Doktype, ProduktNr, False, False)
            myeditdokument.ShowDialog()
            Refresh_Dokumente()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The toolbar buttons call the menu handlers, so each action behaves the same from either
    ''' place.
    ''' </summary>
    Private Sub TSBtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnNew.Click
        NeuesDokumentToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub TSBtnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnEdit.Click
        DokumentInformationenBearbeitenToolStripMenuItem_Click(sender, e)

    End Sub

    Private Sub TSBtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnDelete.Click
        DokumentLöschenToolStripMenuItem_Click(sender, e)

    End Sub

    Private Sub TSBtnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnShow.Click
        DokumentanzeigenToolStripMenuItem_Click(sender, e)

    End Sub

    Private Sub C1Dokumente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1Dokumente.Click

    End Sub


    ''' <summary>
    ''' Files are accepted with all effects. Text starting with "http" gets the Link effect, which
    ''' matches the link branch of the drop handler. Any other data is refused.
    ''' </summary>
    Private Sub C1Dokumente_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles C1Dokumente.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        ElseIf Convert.ToString(e.Data.GetData("System.String")).StartsWith("http") Then

            e.Effect = DragDropEffects.Link
        Else
            e.Effect = DragDropEffects.None

        End If


    End Sub

    Private Sub C1Dokumente_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim myeditdokument As TalbeRix.frmDokument
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim myfilename() As String
            myfilename = e.Data.GetData(DataFormats.FileDrop)
            myeditdokument = New TalbeRix.frmDokument(0, _
                     Doktype, ProduktNr, False, True, myfilename(0))
            myeditdokument.ShowDialog()
            Refresh_Dokumente()
        End If


    End Sub

    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

    End Sub
End Class
