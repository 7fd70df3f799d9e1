Imports System.Data.SqlClient

Namespace QUAVAREL.VV.DB
    ''' <summary>
    ''' Hands out new keys from the table Key_Tabelle, one counter per table name.
    ''' </summary>
    Public Class clsKey_tabelle
        Inherits clsDBInteractionBase

        ''' <summary>
        ''' Raises the counter of sTabelle and returns it. Works with the provider's connection
        ''' open or closed.
        ''' </summary>
        Public Function get_dbkey(ByVal sTabelle As String) As Integer
            Dim dtKey As New DataTable
            Dim prmTabelle As New SqlParameter("@sTabelle", SqlDbType.VarChar, 255)
            prmTabelle.Value = sTabelle
            Execute_Procedure("pr_Key_Tabelle_get_dbkey", dtKey, prmTabelle)
            Return CInt(dtKey.Rows(0)(0))
        End Function

    End Class
End Namespace
