Imports TalbeRix.QUAVAREL.VV.DB

''' <summary>
''' State shared by the control, the dialog and the data classes. Dokumente copies its
''' ConnectionString, Mitarbeiternr and TempFilePath properties here.
''' </summary>
Public Module Globals
    Public conn As New clsConnectionProvider
    Public sConnectionString As String
    Public Mitarbeiternr As Integer
    Public TmpFilepath As String
    ''' <summary>
    ''' The active grid column settings; MySpaltenTitel loads them once while the table is empty.
    ''' </summary>
    Public spaltendaten As New DataTable
End Module
