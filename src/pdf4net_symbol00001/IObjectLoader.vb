' A contract that turns one byte array into another through LoadObject.
Namespace pdf4net_symbol00001
    Friend Interface IObjectLoader
        Function LoadObject(ByVal data As Byte()) As Byte()
    End Interface
End Namespace
