' Makes the inherited clsSpalten available in Utils without adding any members.
Imports TalbeRix.QUAVAREL.VV.DB

Namespace Utils
Public Class clsSpalten
    Inherits TalbeRix.QUAVAREL.VV.DB.clsSpalten


End Class
End Namespace
