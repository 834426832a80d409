''' <summary>
''' Named integer codes that give readable names to numeric fields such as presta_serv, tipo_cbte
''' and tipo_doc; only these listed values have names.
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
Public Enum enmTipo_Comprobante
    FacturaA = 1
    NotaDebitoA = 2
    NotaCreditoA = 3
    FacturaB = 6
    NotaDebitoB = 7
    NotaCreditoB = 8
End Enum
Public Enum enmTipo_DOC
    CUIT = 80
    CUIL = 86
    DNI = 96
    Otro = 99
End Enum
