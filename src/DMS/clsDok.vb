' Maintains one document record through the inherited data-access base. Each persisting method
' points cpMainConnectionProvider at the shared conn, opens it, runs a single base operation
' (SelectOne, Update, Insert or Delete) and closes it again. Before each write, the audit fields
' daMutiert_am and iMutierer are stamped with Now and Mitarbeiternr. Inserts first draw a fresh
' key for "LC_Dokument" from clsMyKey_Tabelle. Neuer_Datensatz is True only after an insert.
' Document lists come from stored procedures, file content goes through MyDocMgmt, and storage
' locations are bound straight to a grid.
Imports System.Windows.Forms
Imports TalbeRix.Utils
Imports System.Data.SqlClient
Imports TalbeRix.QUAVAREL.VV
Imports TalbeRix.QUAVAREL.VV.DB

Namespace DMS
    Public Class clsDok
        Inherits DB.clsLC_Dokument

        Dim Dokumenttyp As New DB.clsLC_Dokumenttyp
        ''' <summary>
        ''' Filled and cached by Get_Dokumenttypen; stays Nothing until that method has run.
        ''' </summary>
        Public Dokumenttypdaten As DataTable
        Public Speichertypdaten As New DataTable
        Private DocMgmt As New MyDocMgmt
        Public Dokumente As New DataTable
        ''' <summary>
        ''' Set True by Create_Copy and Add_New, and reset to False by Save_Data, Delete_Dokument
        ''' and Delete.
        ''' </summary>
        Public Neuer_Datensatz As Boolean = False
        Public Stammdaten As New QUAVAREL.VV.DB.clsStammdaten
        ''' <summary>
        ''' Replaced on each Get_Ablageorte call, and the grid passed there is bound to its
        ''' Tabledata.
        ''' </summary>
        Public Dokumentablageort As Sysadmin.DomainTable


        ''' <summary>
        ''' Loads record Nr into this object's inherited properties; the key is assigned before
        ''' SelectOne runs, so the key selects the row that is read.
        ''' </summary>
        Public Function Get_Dokument(Nr As Integer)
            MyBase.cpMainConnectionProvider = conn
            iDokumentNr = Nr
            conn.OpenConnection()
            Me.SelectOne()
            conn.CloseConnection(True)

        End Function

        ''' <summary>
        ''' Writes the current property values back with Update and returns the unchanged key, so a
        ''' record must already be loaded or created through Get_Dokument, Create_Copy or Add_New.
        ''' </summary>
        Public Function Save_Data() As Integer
            MyBase.cpMainConnectionProvider = conn

            daMutiert_am = Now()
            iMutierer = Mitarbeiternr

            conn.OpenConnection()
            Me.Update()
            conn.CloseConnection(True)
            Neuer_Datensatz = False

            Return iDokumentNr

        End Function

        ''' <summary>
        ''' With a nonzero Basenr, loads that record and inserts it again under a new key, copying
        ''' every loaded field; with 0 the current in-memory values are inserted. Example:
        ''' Create_Copy(12) reads record 12, takes key k from get_dbkey, restamps both dates and
        ''' inserts row k, leaving row 12 as it was.
        ''' </summary>
        Public Function Create_Copy(Optional Basenr As Integer = 0) As Integer

            If Basenr <> 0 Then
                Me.Get_Dokument(Basenr)
            End If

            Dim key As New DB.clsMyKey_Tabelle
            key.cpMainConnectionProvider = conn
            Dim db_key As Integer = key.get_dbkey("LC_Dokument")
            key.Dispose()

            MyBase.cpMainConnectionProvider = conn

            ' Overwriting the loaded key is what makes Insert create a separate row instead of
            ' touching the source record.
            Me.iDokumentNr = db_key
            daErstellt_am = Now()
            daMutiert_am = Now()
            iMutierer = Mitarbeiternr
            conn.OpenConnection()
            Insert()
            conn.CloseConnection(True)
            Neuer_Datensatz = True
            Return db_key
        End Function

        ''' <summary>
        ''' Soft delete: the row stays in the table and is only marked inactive through bAktiv =
        ''' False followed by Update.
        ''' </summary>
        Public Function Delete_Dokument(Optional Basenr As Integer = 0) As Integer
            If Basenr <> 0 Then
                Me.Get_Dokument(Basenr)
            End If
            'Delete ausgeführt

            MyBase.cpMainConnectionProvider = conn

            bAktiv = False
            daMutiert_am = Now()
            iMutierer = Mitarbeiternr
            conn.OpenConnection()
            Update()
            conn.CloseConnection(True)
            Neuer_Datensatz = False

        End Function
        ''' <summary>
        ''' Unlike Delete_Dokument, this removes the row through MyBase.Delete; a nonzero Basenr
        ''' loads that record first, otherwise the object's current state is handed to the base.
        ''' </summary>
        Public Function Delete(Optional Basenr As Integer = 0) As Integer
            If Basenr <> 0 Then
                Me.Get_Dokument(Basenr)
            End If
            'Delete ausgeführt

            MyBase.cpMainConnectionProvider = conn

            conn.OpenConnection()
            MyBase.Delete()
            conn.CloseConnection(True)
            Neuer_Datensatz = False

        End Function
        ''' <summary>
        ''' Inserts a blank active document linked to Elementnr (stored as iKeyValue) and doktype,
        ''' with document type 1, empty texts and a SQL NULL version date, and returns the new key.
        ''' </summary>
        Public Function Add_New(Elementnr As Integer, doktype As Integer) As Integer
            Dim key As New DB.clsMyKey_Tabelle
            key.cpMainConnectionProvider = conn
            Dim db_key As Integer = key.get_dbkey("LC_Dokument")
            key.Dispose()

            Me.iDokumentNr = db_key
            iKeyValue = Elementnr
            iDokType = doktype
            iDokumenttypNr = 1
            sBezeichnung = ""
            sBeschreibung = ""
            sFilename = ""
            sOriginalFilename_incl_Path = ""
            sVersion = ""
            daVersionsdatum = System.Data.SqlTypes.SqlDateTime.Null
            bAktiv = True
            daErstellt_am = Now()
            daMutiert_am = Now()
            iMutierer = Mitarbeiternr
            MyBase.cpMainConnectionProvider = conn
            conn.OpenConnection()
            Insert()
            conn.CloseConnection(True)
            Neuer_Datensatz = True

            Return db_key


        End Function
        ''' <summary>
        ''' Reads the lc_Dokumenttyp master data ordered by Bezeichnung through clsStammdaten, which
        ''' opens its own connection, and caches the result in Dokumenttypdaten.
        ''' </summary>
        Public Function Get_Dokumenttypen() As DataTable
            Dokumenttyp.cpMainConnectionProvider = conn
            Dokumenttypdaten = Stammdaten.Get_Stammdaten("lc_Dokumenttyp", "Bezeichnung")
            Return Dokumenttypdaten


        End Function

        ''' <summary>
        ''' An empty Filename counts as success without calling DocMgmt; otherwise the result is
        ''' whatever Save_Document reports.
        ''' </summary>
        Public Function Save_File(DokumentNr As Integer, Filename As String) As Boolean
            If Filename = "" Then
                Return True
            End If
            If Not DocMgmt.Save_Document(DokumentNr, Filename) Then
                Return False
            End If
            Return True
        End Function

        Public Function Show_Doc(dokumentnr As Integer)

            DocMgmt.Show_Document(dokumentnr)


        End Function

        ''' <summary>
        ''' Runs dbo.sp_get_TalbeRix for the given key value and document type, scoped to the
        ''' current Mitarbeiternr, and returns the rows as a new DataTable owned by the caller.
        ''' </summary>
        Public Function Get_Dokumente(Keyvalue As Integer, Doktype As Integer) As DataTable

            Dim Cmd As New SqlCommand
            Dim dt As New DataTable
            Dim da As New SqlDataAdapter(Cmd)

            With Cmd
                .CommandText = "dbo.sp_get_TalbeRix"
                .CommandType = CommandType.StoredProcedure
                ' conn is not opened here; SqlDataAdapter.Fill opens a closed connection itself
                ' and closes it again afterwards.
                .Connection = conn.scoDBConnection

                Try

                    .Parameters.Add(New System.Data.SqlClient.SqlParameter("@keyvalue", System.Data.SqlDbType.VarChar, 255, System.Data.ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Keyvalue))
                    .Parameters.Add(New System.Data.SqlClient.SqlParameter("@doktype", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Doktype))
                    .Parameters.Add(New System.Data.SqlClient.SqlParameter("@mitarbeiternr", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Mitarbeiternr))

                    da.Fill(dt)
                    Return dt
                Catch e As Exception

                    ' Rethrows with the procedure name prefixed to the message and the original
                    ' exception kept as InnerException.
                    Throw New Exception("clsDok::" & .CommandText & "::Error occured." & e.Message, e)
                Finally

                    ' The command and adapter are disposed on success too; dt outlives them
                    ' because it is returned.
                    .Dispose()
                    da.Dispose()
                End Try

            End With
        End Function

        ''' <summary>
        ''' Returns the Dokumentnr of the first row that Get_Dokumente yields for this key and
        ''' document type 2, or -1 when there is none. Example: rows with Dokumentnr 57 and 60, in
        ''' that order, give 57.
        ''' </summary>
        Function Exists_Testdrehbuch(Applikationnr As Integer) As Integer
            Dim dt As DataTable = Me.Get_Dokumente(Applikationnr, 2)
            If dt.Rows.Count = 0 Then
                dt.Dispose()
                Return -1

            End If
            Return dt.Rows(0)("Dokumentnr")


        End Function

        ''' <summary>
        ''' Loads the storage locations for Dokumentnr into a DomainTable and binds the grid to the
        ''' first table of its Tabledata.
        ''' </summary>
        Public Function Get_Ablageorte(c1data As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Dokumentnr As Integer)

            ' Str adds a leading space to non-negative numbers, so 42 is passed as " 42".
            Me.Dokumentablageort = New Sysadmin.DomainTable("Dokumentablageort", Str(Dokumentnr), Mitarbeiternr)

            c1data.DataSource = Dokumentablageort.Tabledata
            c1data.DataMember = Dokumentablageort.Tabledata.Tables(0).TableName

        End Function


    End Class
End Namespace
