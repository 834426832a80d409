''' <summary>
''' Holds the outcome of one authorization or query call as plain get/set properties, with no
''' checks. FacturaElectronica fills it from the header and first detail of the service reply:
''' Resultado and Motivo, process id, voucher number and type, CAE and its expiry, and the reprocess
''' flag. CodigoError and MensajeError start as 0 and an empty string. They are set from the service
''' error block, or to -1 and the exception message when the call throws. VencimientoAutorizacion
''' reads and writes the _VencimientoCAE field.
''' </summary>
Public Class RespuestaRegistroFactura
    Private _Resultado As String
    Private _Motivo As String
    Private _ProcesoId As Long
    Private _CAE As String
    Private _VencimientoCAE As String
    Private _NroFactura As Long
    Private _CodigoError As Integer = 0
    Private _MensajeError As String = ""
    Private _Reproceso As String = ""
    Private _TipoCbte As Integer

    Public Property TipoCbte() As Integer
        Get
            Return _TipoCbte
        End Get
        Set(ByVal Value As Integer)
            _TipoCbte = Value
        End Set
    End Property


    Public Property Resultado() As String
        Get
            Return _Resultado
        End Get
        Set(ByVal Value As String)
            _Resultado = Value
        End Set
    End Property

    Public Property Motivo() As String
        Get
            Return _Motivo
        End Get
        Set(ByVal Value As String)
            _Motivo = Value
        End Set
    End Property

    Public Property PROCESOID() As Long
        Get
            Return _ProcesoId
        End Get
        Set(ByVal Value As Long)
            _ProcesoId = Value
        End Set
    End Property

    Public Property NroFactura() As Long
        Get
            Return _NroFactura
        End Get
        Set(ByVal Value As Long)
            _NroFactura = Value
        End Set
    End Property


    Public Property CAE() As String
        Get
            Return _CAE
        End Get
        Set(ByVal Value As String)
            _CAE = Value
        End Set
    End Property

    Public Property VencimientoAutorizacion() As String
        Get
            Return _VencimientoCAE
        End Get
        Set(ByVal Value As String)
            _VencimientoCAE = Value
        End Set
    End Property

    Public Property CodigoError() As Integer
        Get
            Return _CodigoError
        End Get
        Set(ByVal Value As Integer)
            _CodigoError = Value
        End Set
    End Property

    Public Property MensajeError() As String
        Get
            Return _MensajeError
        End Get
        Set(ByVal Value As String)
            _MensajeError = Value
        End Set
    End Property

    Public Property Reproceso() As String
        Get
            Return _Reproceso
        End Get
        Set(ByVal Value As String)
            _Reproceso = Value
        End Set
    End Property

End Class
