' Enumeration whose single member, AllOk, has the value zero.
Namespace QUAVAREL.VV.DB
Public Enum LLBLError
    AllOk = 0
End Enum
End Namespace
