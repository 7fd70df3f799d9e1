' Defines four record classes over clsDBInteractionBase: one for documents, one for their storage
' locations, one for storage types and one for document types. Each class holds its columns in
' System.Data.SqlTypes fields, so a column can be SQL NULL instead of a default number or empty
' text. Every property passes its backing field straight through, except that each class rejects
' NULL for its own number field with ArgumentOutOfRangeException. The base class supplies the
' database calls; clsDok sets these properties and then calls SelectOne, Insert, Update or Delete.
' Option Strict Off permits late binding and implicit narrowing conversions in this file.
Option Strict Off
Option Explicit On
Imports TalbeRix.QUAVAREL.VV.DB
Namespace QUAVAREL.VV.DB


    ''' <summary>
    ''' Document record used by clsDok. All fields are SqlTypes structures whose default value is
    ''' Null, so on a new instance every property reads as Null until it is set or loaded. Reading
    ''' .Value of such a Null throws SqlNullValueException, and the same happens when a Null is
    ''' converted to a plain Integer, String or Date.
    ''' </summary>
    Public Class clsLC_Dokument
        Inherits clsDBInteractionBase

        ''' <summary>
        ''' Three states: True, False or Null. Add_New sets True, Delete_Dokument sets False, and a
        ''' new instance starts at Null.
        ''' </summary>
        Private m_bAktiv As System.Data.SqlTypes.SqlBoolean
        Private m_daVersionsdatum As System.Data.SqlTypes.SqlDateTime
        Private m_daMutiert_am As System.Data.SqlTypes.SqlDateTime
        Private m_daErstellt_am As System.Data.SqlTypes.SqlDateTime
        ''' <summary>
        ''' Binary document content. Add_New does not assign it, so after Add_New it keeps whatever
        ''' this instance held before, which is Null on a new instance.
        ''' </summary>
        Private m_blobDocImage As System.Data.SqlTypes.SqlBinary
        Private m_iDokumentNr As System.Data.SqlTypes.SqlInt32
        Private m_iSecurityLevelNr As System.Data.SqlTypes.SqlInt32
        Private m_iMutierer As System.Data.SqlTypes.SqlInt32
        Private m_iDokType As System.Data.SqlTypes.SqlInt32
        Private m_iDokumenttypNr As System.Data.SqlTypes.SqlInt32
        Private m_iKeyValue As System.Data.SqlTypes.SqlInt32
        Private m_sVersion As System.Data.SqlTypes.SqlString
        Private m_sBezeichnung As System.Data.SqlTypes.SqlString
        Private m_sVersionsNr As System.Data.SqlTypes.SqlString
        Private m_sOriginalFilename_incl_Path As System.Data.SqlTypes.SqlString
        Private m_sBeschreibung As System.Data.SqlTypes.SqlString
        Private m_sFilename As System.Data.SqlTypes.SqlString

        ''' <summary>
        ''' Key of the record. The getter can still return Null on a new instance, but the setter
        ''' refuses Null, so once assigned it always holds a number. clsDok assigns it from
        ''' get_dbkey before Insert and from Nr before SelectOne.
        ''' </summary>
        Public Property iDokumentNr() As System.Data.SqlTypes.SqlInt32
            Get
                iDokumentNr = m_iDokumentNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                ' A Null key is refused here with ArgumentOutOfRangeException instead of reaching
                ' the database; zero and negative numbers pass unchecked.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iDokumentNr", "iDokumentNr can't be NULL")
                End If

                m_iDokumentNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Set from Elementnr by Add_New; unlike the key, Null is accepted here.
        ''' </summary>
        Public Property iKeyValue() As System.Data.SqlTypes.SqlInt32
            Get
                iKeyValue = m_iKeyValue
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iKeyValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Document kind passed as doktype to Add_New; Exists_Testdrehbuch looks up kind 2 through
        ''' Get_Dokumente.
        ''' </summary>
        Public Property iDokType() As System.Data.SqlTypes.SqlInt32
            Get
                iDokType = m_iDokType
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iDokType = Value
            End Set
        End Property

        ''' <summary>
        ''' Add_New defaults this to 1; no range is checked, and Null is accepted.
        ''' </summary>
        Public Property iDokumenttypNr() As System.Data.SqlTypes.SqlInt32
            Get
                iDokumenttypNr = m_iDokumenttypNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iDokumenttypNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Add_New sets this and sBeschreibung to empty strings, which SqlString keeps as empty
        ''' text, not as Null.
        ''' </summary>
        Public Property sBezeichnung() As System.Data.SqlTypes.SqlString
            Get
                sBezeichnung = m_sBezeichnung
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sBezeichnung = Value
            End Set
        End Property

        Public Property sBeschreibung() As System.Data.SqlTypes.SqlString
            Get
                sBeschreibung = m_sBeschreibung
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sBeschreibung = Value
            End Set
        End Property

        ''' <summary>
        ''' sFilename and sOriginalFilename_incl_Path start empty after Add_New; the file content
        ''' itself is passed separately through clsDok.Save_File.
        ''' </summary>
        Public Property sFilename() As System.Data.SqlTypes.SqlString
            Get
                sFilename = m_sFilename
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sFilename = Value
            End Set
        End Property

        Public Property sOriginalFilename_incl_Path() As System.Data.SqlTypes.SqlString
            Get
                sOriginalFilename_incl_Path = m_sOriginalFilename_incl_Path
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sOriginalFilename_incl_Path = Value
            End Set
        End Property

        ''' <summary>
        ''' sVersion and sVersionsNr are separate columns; Add_New clears only sVersion, so
        ''' sVersionsNr keeps its previous value.
        ''' </summary>
        Public Property sVersion() As System.Data.SqlTypes.SqlString
            Get
                sVersion = m_sVersion
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sVersion = Value
            End Set
        End Property

        Public Property sVersionsNr() As System.Data.SqlTypes.SqlString
            Get
                sVersionsNr = m_sVersionsNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sVersionsNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Add_New stores SqlDateTime.Null here. Assigning a Date converts implicitly and throws
        ''' SqlTypeException when the value lies outside the range SqlDateTime supports.
        ''' </summary>
        Public Property daVersionsdatum() As System.Data.SqlTypes.SqlDateTime
            Get
                daVersionsdatum = m_daVersionsdatum
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)

                m_daVersionsdatum = Value
            End Set
        End Property

        ''' <summary>
        ''' Set to Now only when inserting through Create_Copy or Add_New; Save_Data and both delete
        ''' methods leave it as loaded.
        ''' </summary>
        Public Property daErstellt_am() As System.Data.SqlTypes.SqlDateTime
            Get
                daErstellt_am = m_daErstellt_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)

                m_daErstellt_am = Value
            End Set
        End Property

        ''' <summary>
        ''' Restamped with Now on every insert, update and soft delete that clsDok performs.
        ''' </summary>
        Public Property daMutiert_am() As System.Data.SqlTypes.SqlDateTime
            Get
                daMutiert_am = m_daMutiert_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)

                m_daMutiert_am = Value
            End Set
        End Property

        ''' <summary>
        ''' Set from Mitarbeiternr together with daMutiert_am on each of those writes.
        ''' </summary>
        Public Property iMutierer() As System.Data.SqlTypes.SqlInt32
            Get
                iMutierer = m_iMutierer
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iMutierer = Value
            End Set
        End Property

        Public Property bAktiv() As System.Data.SqlTypes.SqlBoolean
            Get
                bAktiv = m_bAktiv
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)

                m_bAktiv = Value
            End Set
        End Property

        ''' <summary>
        ''' No clsDok method assigns this, so it keeps its loaded value, or Null on a new instance.
        ''' </summary>
        Public Property iSecurityLevelNr() As System.Data.SqlTypes.SqlInt32
            Get
                iSecurityLevelNr = m_iSecurityLevelNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iSecurityLevelNr = Value
            End Set
        End Property

        Public Property blobDocImage() As System.Data.SqlTypes.SqlBinary
            Get
                blobDocImage = m_blobDocImage
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBinary)

                m_blobDocImage = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Storage location row for a document. iDokumentablageortNr is the guarded number, while
    ''' iDokumentNr here is an ordinary reference that accepts Null like every other column. All
    ''' fields start as Null.
    ''' </summary>
    Public Class clsLC_DokumentAblageort
        Inherits clsDBInteractionBase

        Private m_bAktiv As System.Data.SqlTypes.SqlBoolean
        Private m_daMutiert_am As System.Data.SqlTypes.SqlDateTime
        Private m_daErstellt_am As System.Data.SqlTypes.SqlDateTime
        Private m_iMutierer As System.Data.SqlTypes.SqlInt32
        Private m_iMandantNr As System.Data.SqlTypes.SqlInt32
        Private m_iDokumentablageortNr As System.Data.SqlTypes.SqlInt32
        Private m_iDokumentNr As System.Data.SqlTypes.SqlInt32
        Private m_iDokumentablagetypNr As System.Data.SqlTypes.SqlInt32
        Private m_sBeschreibung As System.Data.SqlTypes.SqlString
        Private m_sAblageort As System.Data.SqlTypes.SqlString

        ''' <summary>
        ''' Readable as Null before the first assignment, but the setter below never lets it be set
        ''' to Null.
        ''' </summary>
        Public Property iDokumentablageortNr() As System.Data.SqlTypes.SqlInt32
            Get
                iDokumentablageortNr = m_iDokumentablageortNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iDokumentablageortNr", "iDokumentablageortNr can't be NULL")
                End If

                m_iDokumentablageortNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds the number of a storage type and is not guarded against Null.
        ''' </summary>
        Public Property iDokumentablagetypNr() As System.Data.SqlTypes.SqlInt32
            Get
                iDokumentablagetypNr = m_iDokumentablagetypNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iDokumentablagetypNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Plain value here, without the Null guard that clsLC_Dokument puts on its own
        ''' iDokumentNr.
        ''' </summary>
        Public Property iDokumentNr() As System.Data.SqlTypes.SqlInt32
            Get
                iDokumentNr = m_iDokumentNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iDokumentNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Location text stored as given; Null and empty text are both accepted.
        ''' </summary>
        Public Property sAblageort() As System.Data.SqlTypes.SqlString
            Get
                sAblageort = m_sAblageort
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sAblageort = Value
            End Set
        End Property

        Public Property sBeschreibung() As System.Data.SqlTypes.SqlString
            Get
                sBeschreibung = m_sBeschreibung
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sBeschreibung = Value
            End Set
        End Property

        Public Property daErstellt_am() As System.Data.SqlTypes.SqlDateTime
            Get
                daErstellt_am = m_daErstellt_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)

                m_daErstellt_am = Value
            End Set
        End Property

        Public Property daMutiert_am() As System.Data.SqlTypes.SqlDateTime
            Get
                daMutiert_am = m_daMutiert_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)

                m_daMutiert_am = Value
            End Set
        End Property

        Public Property iMutierer() As System.Data.SqlTypes.SqlInt32
            Get
                iMutierer = m_iMutierer
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iMutierer = Value
            End Set
        End Property

        ''' <summary>
        ''' Three-state flag as in clsLC_Dokument: True, False or Null.
        ''' </summary>
        Public Property bAktiv() As System.Data.SqlTypes.SqlBoolean
            Get
                bAktiv = m_bAktiv
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)

                m_bAktiv = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts any value including Null, as every other column does apart from the guarded
        ''' number.
        ''' </summary>
        Public Property iMandantNr() As System.Data.SqlTypes.SqlInt32
            Get
                iMandantNr = m_iMandantNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iMandantNr = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Storage type lookup made of a number, a Bezeichnung, a Mandant number and the same audit and
    ''' active columns as the other classes.
    ''' </summary>
    Public Class clsLC_DokumentAblageTyp
        Inherits clsDBInteractionBase

        Private m_bAktiv As System.Data.SqlTypes.SqlBoolean
        Private m_daErstellt_am As System.Data.SqlTypes.SqlDateTime
        Private m_daMutiert_am As System.Data.SqlTypes.SqlDateTime
        Private m_iMandantNr As System.Data.SqlTypes.SqlInt32
        Private m_iMutierer As System.Data.SqlTypes.SqlInt32
        Private m_iDokumentAblageTypNr As System.Data.SqlTypes.SqlInt32
        Private m_sBezeichnung As System.Data.SqlTypes.SqlString

        ''' <summary>
        ''' Guarded like the other own-number properties: it can be read as Null, but can never be
        ''' set to Null.
        ''' </summary>
        Public Property iDokumentAblageTypNr() As System.Data.SqlTypes.SqlInt32
            Get
                iDokumentAblageTypNr = m_iDokumentAblageTypNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iDokumentAblageTypNr", "iDokumentAblageTypNr can't be NULL")
                End If

                m_iDokumentAblageTypNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null, so a type can exist without a name.
        ''' </summary>
        Public Property sBezeichnung() As System.Data.SqlTypes.SqlString
            Get
                sBezeichnung = m_sBezeichnung
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sBezeichnung = Value
            End Set
        End Property

        Public Property daErstellt_am() As System.Data.SqlTypes.SqlDateTime
            Get
                daErstellt_am = m_daErstellt_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)

                m_daErstellt_am = Value
            End Set
        End Property

        Public Property daMutiert_am() As System.Data.SqlTypes.SqlDateTime
            Get
                daMutiert_am = m_daMutiert_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)

                m_daMutiert_am = Value
            End Set
        End Property

        Public Property iMutierer() As System.Data.SqlTypes.SqlInt32
            Get
                iMutierer = m_iMutierer
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iMutierer = Value
            End Set
        End Property

        Public Property bAktiv() As System.Data.SqlTypes.SqlBoolean
            Get
                bAktiv = m_bAktiv
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)

                m_bAktiv = Value
            End Set
        End Property

        Public Property iMandantNr() As System.Data.SqlTypes.SqlInt32
            Get
                iMandantNr = m_iMandantNr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iMandantNr = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Document type lookup. clsDok keeps an instance of it, but fetches the list of types through
    ''' clsStammdaten.
    ''' </summary>
    Public Class clsLC_Dokumenttyp
        Inherits clsDBInteractionBase

        Private m_bAktiv As System.Data.SqlTypes.SqlBoolean
        Private m_daMutiert_am As System.Data.SqlTypes.SqlDateTime
        Private m_daErstellt_am As System.Data.SqlTypes.SqlDateTime
        Private m_iDokumenttypnr As System.Data.SqlTypes.SqlInt32
        Private m_iMutierer As System.Data.SqlTypes.SqlInt32
        Private m_sBezeichnung As System.Data.SqlTypes.SqlString

        ''' <summary>
        ''' Spelled with a lowercase "nr", unlike iDokumenttypNr in clsLC_Dokument; it carries the
        ''' same Null guard as the other own-number properties.
        ''' </summary>
        Public Property iDokumenttypnr() As System.Data.SqlTypes.SqlInt32
            Get
                iDokumenttypnr = m_iDokumenttypnr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iDokumenttypnr", "iDokumenttypnr can't be NULL")
                End If

                m_iDokumenttypnr = Value
            End Set
        End Property

        Public Property sBezeichnung() As System.Data.SqlTypes.SqlString
            Get
                sBezeichnung = m_sBezeichnung
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                m_sBezeichnung = Value
            End Set
        End Property

        Public Property daErstellt_am() As System.Data.SqlTypes.SqlDateTime
            Get
                daErstellt_am = m_daErstellt_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)

                m_daErstellt_am = Value
            End Set
        End Property

        Public Property daMutiert_am() As System.Data.SqlTypes.SqlDateTime
            Get
                daMutiert_am = m_daMutiert_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)

                m_daMutiert_am = Value
            End Set
        End Property

        Public Property iMutierer() As System.Data.SqlTypes.SqlInt32
            Get
                iMutierer = m_iMutierer
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)

                m_iMutierer = Value
            End Set
        End Property

        ''' <summary>
        ''' Three-state flag; nothing in this class filters on it.
        ''' </summary>
        Public Property bAktiv() As System.Data.SqlTypes.SqlBoolean
            Get
                bAktiv = m_bAktiv
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)

                m_bAktiv = Value
            End Set
        End Property


    End Class

End Namespace
