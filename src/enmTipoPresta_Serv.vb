''' <summary>
''' Otros is 0, the default of an unset presta_serv.
''' </summary>
Public Enum enmTipoPresta_Serv
    Servicios = 1
    Otros = 0
End Enum
Public Enum enmSERVICIOSAFIP
    APPSERVER = 1
    AUTHSERVER = 2
    DBSERVER = 3
End Enum
