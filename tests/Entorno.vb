<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the stand-in of stubs/ once, on a free port of this machine, and creates
''' FacturaElectronica against it as a caller does, with folders of its own.
''' </summary>
Public Module Entorno
    Public Const CUIT As String = "20123456789"
    Public ReadOnly Certificado As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "prueba.pfx")

    Private ReadOnly Servidor As New Lazy(Of String)(
        Function()
            Dim libre As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            libre.Start()
            Dim port As Integer = CType(libre.LocalEndpoint, Net.IPEndPoint).Port
            libre.Stop()
            AfipStub.AfipStub.Iniciar(port)
            Return "http://127.0.0.1:" & port
        End Function)

    Public Function Direccion() As String
        Return Servidor.Value
    End Function

    Public Function NuevaCarpeta() As String
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), "wsfe-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(carpeta)
        Return carpeta
    End Function

    Public Function NuevaFactura(ByVal carpetaTA As String, Optional ByVal carpetaLog As String = Nothing) As FacturaElectronica
        Return New FacturaElectronica(CUIT, 1, Certificado, Direccion() & "/wsaa", Direccion() & "/wsfe", carpetaTA,
                                      If(carpetaLog, NuevaCarpeta()) & Path.DirectorySeparatorChar)
    End Function

    ''' <summary>Invoice A of 121 dated 2026-03-05, at point of sale 1.</summary>
    Public Function Registrar(ByVal factura As FacturaElectronica, ByVal id As Long, ByVal nro As Long) As RespuestaRegistroFactura
        Return factura.RegistrarFactura(id, enmTipo_Comprobante.FacturaA, nro, "2026-03-05", "", "", "",
                                        100, 0, 0, 21, 0, 121, enmTipo_DOC.CUIT, "20987654321")
    End Function
End Module
