' Selects the encryption cipher; COM-visible, so Aes is 0 and RC4 is 1.
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Security
    <ComVisible(True)>
    Public Enum EncryptionAlgorithm
        Aes
        RC4
    End Enum
End Namespace
