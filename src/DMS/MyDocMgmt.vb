Imports TalbeRix.QUAVAREL.VV.DB

Namespace DMS
    ''' <summary>
    ''' Stores a document's file content in its record (DocImage) and opens it again from there.
    ''' </summary>
    Public Class MyDocMgmt

        ''' <summary>
        ''' Reads the file and stores its bytes as the content of the document. False when the
        ''' file cannot be read or the record is not found or not written.
        ''' </summary>
        Public Function Save_Document(ByVal DokumentNr As Integer, ByVal Filename As String) As Boolean
            Dim Dokument As New clsLC_Dokument
            Try
                Dokument.cpMainConnectionProvider = conn
                Dokument.iDokumentNr = DokumentNr
                If Dokument.SelectOne().Rows.Count = 0 Then Return False
                Dokument.blobDocImage = IO.File.ReadAllBytes(Filename)
                Return Dokument.Update()
            Catch ex As Exception
                Return False
            Finally
                Dokument.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Writes the stored content under TmpFilepath with the document's file name and opens it
        ''' with the system's program; a record without content, such as a hyperlink, opens its
        ''' OriginalFilename_incl_Path.
        ''' </summary>
        Public Sub Show_Document(ByVal DokumentNr As Integer)
            Dim Dokument As New clsLC_Dokument
            Dokument.cpMainConnectionProvider = conn
            Dokument.iDokumentNr = DokumentNr
            Dokument.SelectOne()
            Dokument.Dispose()
            If Dokument.blobDocImage.IsNull OrElse Dokument.blobDocImage.Length = 0 Then
                Process.Start(Dokument.sOriginalFilename_incl_Path.Value)
            Else
                Dim sFile As String = IO.Path.Combine(TmpFilepath, Dokument.sFilename.Value)
                IO.File.WriteAllBytes(sFile, Dokument.blobDocImage.Value)
                Process.Start(sFile)
            End If
        End Sub

    End Class
End Namespace
