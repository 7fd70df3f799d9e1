' Empty subclass of clsKey_tabelle; clsDok calls its inherited get_dbkey.
Imports TalbeRix.QUAVAREL.VV.DB

Namespace QUAVAREL.VV.DB

    Public Class clsMyKey_Tabelle
        Inherits clsKey_tabelle

    End Class
End Namespace
