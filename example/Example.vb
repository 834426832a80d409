''' <summary>
''' What a caller of the library does: authenticate, look up the last numbers, authorize the next
''' invoice A and look up that operation again. Argument: the address of the stand-in of stubs/.
''' </summary>
Module Example
    Sub Main(ByVal args() As String)
        Dim url As String = If(args.Length > 0, args(0), "http://127.0.0.1:8080").TrimEnd("/"c)
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), "wsfe-example")

        ' The certificate path is relative, so it is resolved against the current working
        ' directory, not the folder of the executable.
        Dim factura As New FacturaElectronica("20123456789", 1, Path.Combine("stubs", "prueba.pfx"), url & "/wsaa", url & "/wsfe",
                                              Path.Combine(carpeta, "ta"), Path.Combine(carpeta, "log") & "/")
        Console.WriteLine("Servidor de aplicacion: " & factura.VerEstadodelSistema(enmSERVICIOSAFIP.APPSERVER))
        Console.WriteLine("Base de datos: " & factura.VerEstadodelSistema(enmSERVICIOSAFIP.DBSERVER))
        Console.WriteLine("Autenticacion: " & factura.VerEstadodelSistema(enmSERVICIOSAFIP.AUTHSERVER))

        ' Both numbers are read before registering so that the next ones can be derived: with a
        ' last invoice of 41 and a last process id of 7, the call below sends id 8 and invoice 42.
        Dim ultimaFactura As Integer = factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1)
        Dim ultimoId As Long = factura.ObtenerUltimoIDProceso()
        Console.WriteLine("Ultima factura A: " & ultimaFactura & ", ultimo id de proceso: " & ultimoId)

        ' The id must be above the last one and the invoice number must come right after the last
        ' one; reusing either value from a previous run gives a rejected invoice instead of a new
        ' CAE.
        Dim registro As RespuestaRegistroFactura = factura.RegistrarFactura(ultimoId + 1, enmTipo_Comprobante.FacturaA, ultimaFactura + 1,
            Date.Today.ToString(), "", "", "", 100, 0, 0, 21, 0, 121, enmTipo_DOC.CUIT, "20987654321")
        Console.WriteLine("Factura " & registro.NroFactura & ": Resultado " & registro.Resultado & ", CAE " & registro.CAE &
                          ", vence " & registro.VencimientoAutorizacion & ", Motivo " & registro.Motivo)

        ' ultimoId + 1 is the id sent in the registration above, so this reads back that same
        ' operation.
        Dim operacion As RespuestaRegistroFactura = factura.ObtenerDatosOperacion(ultimoId + 1)
        Console.WriteLine("Operacion " & operacion.PROCESOID & ": factura " & operacion.NroFactura & ", Resultado " & operacion.Resultado &
                          ", CAE " & operacion.CAE & ", Reproceso " & operacion.Reproceso)
    End Sub
End Module
