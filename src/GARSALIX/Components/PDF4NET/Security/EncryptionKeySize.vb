' Selects the key length; COM clients see Use40BitKey as 0 and Use128BitKey as 1.
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Security
    <ComVisible(True)>
    Public Enum EncryptionKeySize
        Use40BitKey
        Use128BitKey
    End Enum
End Namespace
