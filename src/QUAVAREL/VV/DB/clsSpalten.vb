Namespace QUAVAREL.VV.DB
    ''' <summary>
    ''' The stored grid column settings (table Spalten).
    ''' </summary>
    Public Class clsSpalten
        Inherits clsDBInteractionBase

        ''' <summary>
        ''' The active settings rows, all columns in the order of the table, which MySpaltenTitel
        ''' reads by position.
        ''' </summary>
        Public Function Select_All_Aktiv() As DataTable
            Dim dtToReturn As New DataTable("Spalten")
            Execute_Procedure("pr_Spalten_SelectAllAktiv", dtToReturn)
            Return dtToReturn
        End Function

    End Class
End Namespace
