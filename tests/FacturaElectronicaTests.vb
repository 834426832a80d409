''' <summary>
''' Exercises FacturaElectronica end to end against the local server that Entorno starts, each test
''' building its own instance through NuevaFactura over fresh folders so ticket and log files do not
''' collide. Most tests first ask the server for the last invoice number and last process ID and add
''' one, so they stay valid whatever earlier tests registered on the same server. Parallel test runs
''' are turned off for the assembly, so these read-then-register sequences do not interleave.
''' Registrations go through Entorno.Registrar, a fixed invoice A of 121 at point of sale 1, so the
''' checks vary only the ID and the number.
''' </summary>
Public Class FacturaElectronicaTests

    <Fact>
    Public Sub Autenticar_GuardaElTicketLoReusaMientrasValeYLoRenueva()
        ' Constructing FacturaElectronica authenticates at once, so TA.XML must already exist in
        ' the ticket folder, holding a token, when the constructor returns.
        Dim carpeta As String = NuevaCarpeta()
        Dim ta As String = Path.Combine(carpeta, "TA.XML")
        NuevaFactura(carpeta)
        Dim primero As String = File.ReadAllText(ta)
        Assert.Contains("<token>", primero)

        ' A second instance over the same folder must leave the file unchanged, showing that a
        ' still-valid ticket is read back rather than requested again.
        NuevaFactura(carpeta)
        Assert.Equal(primero, File.ReadAllText(ta))

        ' Rewrites only the expiration time to a past instant; the next construction must then
        ' treat the ticket as expired, fetch a new one and overwrite the file.
        File.WriteAllText(ta, primero.Replace(XElement.Parse(primero).<header>.<expirationTime>.Value, "2000-01-01T00:00:00-03:00"))
        NuevaFactura(carpeta)
        Assert.DoesNotContain("2000-01-01", File.ReadAllText(ta))
        Assert.NotEqual(primero, File.ReadAllText(ta))
    End Sub

    <Fact>
    Public Sub Autenticar_FallaSinCarpetasCertificadoODireccion()
        Dim carpeta As String = NuevaCarpeta()
        Dim wsaa As String = Direccion() & "/wsaa", wsfe As String = Direccion() & "/wsfe"
        ' An empty ticket folder, an empty log folder and an empty WSAA address each throw, with
        ' messages naming TA.XML, LOG and Certificado respectively.
        Assert.Contains("TA.XML", Assert.Throws(Of Exception)(Function() New FacturaElectronica(CUIT, 1, Certificado, wsaa, wsfe, "", carpeta)).Message)
        Assert.Contains("LOG", Assert.Throws(Of Exception)(Function() New FacturaElectronica(CUIT, 1, Certificado, wsaa, wsfe, carpeta, "")).Message)
        Assert.Contains("Certificado", Assert.Throws(Of Exception)(Function() New FacturaElectronica(CUIT, 1, Certificado, "", wsfe, carpeta, carpeta)).Message)

        ' A certificate path that does not exist must fail inside Cargar_Pedir_Autenticacion, name
        ' the missing file, and leave no TA.XML behind.
        Dim sinCertificado As Exception = Assert.Throws(Of Exception)(Function() New FacturaElectronica(CUIT, 1, Path.Combine(carpeta, "falta.pfx"), wsaa, wsfe, carpeta, carpeta))
        Assert.Contains("falta.pfx", sinCertificado.Message)
        Assert.Contains("Cargar_Pedir_Autenticacion", sinCertificado.Message)
        Assert.False(File.Exists(Path.Combine(carpeta, "TA.XML")))
    End Sub

    <Fact>
    Public Sub UltimoNroFactura_EsElUltimoAutorizado()
        Dim factura As FacturaElectronica = NuevaFactura(NuevaCarpeta())
        Dim ultimo As Integer = factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1)
        ' Both the ID and the number are next in sequence, so the registration is accepted and the
        ' last number moves up by one.
        Registrar(factura, factura.ObtenerUltimoIDProceso() + 1, ultimo + 1)
        Assert.Equal(ultimo + 1, factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1))
        ' Numbers are kept per point of sale, and these tests register nothing at point of sale 2,
        ' so it must report 0.
        Assert.Equal(0, factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 2))
    End Sub

    <Fact>
    Public Sub UltimoIDProceso_EsElUltimoProcesado()
        Dim factura As FacturaElectronica = NuevaFactura(NuevaCarpeta())
        Dim id As Long = factura.ObtenerUltimoIDProceso() + 1
        Registrar(factura, id, factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1) + 1)
        ' Registering with the next ID must make that ID the last one processed.
        Assert.Equal(id, factura.ObtenerUltimoIDProceso())
    End Sub

    <Fact>
    Public Sub RegistrarFactura_DevuelveElCAEYGuardaPedidoYRespuesta()
        Dim log As String = NuevaCarpeta()
        Dim factura As FacturaElectronica = NuevaFactura(NuevaCarpeta(), log)
        Dim nro As Long = factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1) + 1
        Dim id As Long = factura.ObtenerUltimoIDProceso() + 1

        Dim registro As RespuestaRegistroFactura = Registrar(factura, id, nro)
        Assert.Equal("A", registro.Resultado)
        Assert.Equal("00", registro.Motivo)
        Assert.Matches("^\d{14}$", registro.CAE)
        ' The expected expiry, 20260315, falls ten days after the 20260305 invoice date that
        ' Registrar sends.
        Assert.Equal("20260315", registro.VencimientoAutorizacion)
        Assert.Equal(nro, registro.NroFactura)
        Assert.Equal(id, registro.PROCESOID)
        Assert.Equal("N", registro.Reproceso)

        ' Logs are filed under year and month folders of the current date, the month not
        ' zero-padded (March gives 3, not 03), and named by process ID.
        Dim mes As String = Path.Combine(log, Date.Now.Year.ToString(), Date.Now.Month.ToString())
        Assert.True(File.Exists(Path.Combine(mes, id & "_Pedido.xml")))
        Assert.Contains(registro.CAE, File.ReadAllText(Path.Combine(mes, id & "_Respuesta.xml")))
    End Sub

    <Fact>
    Public Sub RegistrarFactura_DevuelveRechazosYReprocesos()
        Dim factura As FacturaElectronica = NuevaFactura(NuevaCarpeta())
        Dim nro As Long = factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1) + 1
        Dim id As Long = factura.ObtenerUltimoIDProceso() + 1

        ' Skipping a number (nro + 1 while nro is next) is rejected with motive 11 and an empty
        ' CAE.
        Dim salto As RespuestaRegistroFactura = Registrar(factura, id, nro + 1)
        Assert.Equal("R", salto.Resultado)
        Assert.Equal("11", salto.Motivo)
        Assert.Equal("", salto.CAE)

        ' ID id + 2 with the expected number is accepted, so the skipped ID id + 1 does not block
        ' registration.
        Dim aceptada As RespuestaRegistroFactura = Registrar(factura, id + 2, nro)
        Assert.Equal("A", aceptada.Resultado)
        ' Returning to id + 1, below the last processed id + 2, is rejected with motive 01 even
        ' though nro + 1 is now the correct next number.
        Dim idViejo As RespuestaRegistroFactura = Registrar(factura, id + 1, nro + 1)
        Assert.Equal("R", idViejo.Resultado)
        Assert.Equal("01", idViejo.Motivo)

        ' Resending the accepted ID and number returns the original CAE flagged S as a reprocess
        ' instead of a new authorization.
        Dim otraVez As RespuestaRegistroFactura = Registrar(factura, id + 2, nro)
        Assert.Equal("S", otraVez.Reproceso)
        Assert.Equal(aceptada.CAE, otraVez.CAE)
    End Sub

    <Fact>
    Public Sub TicketNoEmitido_LasConsultasLanzanYElRegistroDevuelveElCodigo()
        Dim carpeta As String = NuevaCarpeta()
        ' Writes a ticket that expires an hour from now, so the constructor reuses it without
        ' contacting WSAA, but whose token and sign the server did not issue.
        File.WriteAllText(Path.Combine(carpeta, "TA.XML"),
            <loginTicketResponse>
                <header><expirationTime><%= Date.Now.AddHours(1).ToString("s") %></expirationTime></header>
                <credentials><token>ajeno</token><sign>ajeno</sign></credentials>
            </loginTicketResponse>.ToString())
        Dim factura As FacturaElectronica = NuevaFactura(carpeta)

        Dim ultimoNro As Exception = Assert.Throws(Of Exception)(Function() factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1))
        ' Errors read "ERROR: <code> - <text>"; the pattern captures a positive code, so "ERROR:
        ' 12 - text" gives 12, and an empty capture fails the test.
        Dim codigo As String = Text.RegularExpressions.Regex.Match(ultimoNro.Message, "^ERROR: ([1-9]\d*) - \S").Groups(1).Value
        Assert.NotEqual("", codigo)
        Assert.StartsWith("ERROR: " & codigo & " - ", Assert.Throws(Of Exception)(Function() factura.ObtenerUltimoIDProceso()).Message)
        ' RegistrarFactura does not throw on the same error; it returns the code in CodigoError
        ' instead.
        Assert.Equal(CInt(codigo), Registrar(factura, 1, 1).CodigoError)
    End Sub

    <Fact>
    Public Sub ObtenerDatosOperacion_DevuelveLoRegistradoComoReproceso()
        Dim factura As FacturaElectronica = NuevaFactura(NuevaCarpeta())
        Dim nro As Long = factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1) + 1
        Dim id As Long = factura.ObtenerUltimoIDProceso() + 1
        Dim registro As RespuestaRegistroFactura = Registrar(factura, id, nro)

        ' Querying an ID already processed returns its stored result marked S as a reprocess, with
        ' the same CAE, number and voucher type.
        Dim operacion As RespuestaRegistroFactura = factura.ObtenerDatosOperacion(id)
        Assert.Equal("S", operacion.Reproceso)
        Assert.Equal("A", operacion.Resultado)
        Assert.Equal(registro.CAE, operacion.CAE)
        Assert.Equal(nro, operacion.NroFactura)
        Assert.Equal(CInt(enmTipo_Comprobante.FacturaA), operacion.TipoCbte)
    End Sub

    <Fact>
    Public Sub VerEstadodelSistema_DaElEstadoDeCadaServidor()
        Dim factura As FacturaElectronica = NuevaFactura(NuevaCarpeta())
        For Each servidor As enmSERVICIOSAFIP In {enmSERVICIOSAFIP.APPSERVER, enmSERVICIOSAFIP.DBSERVER, enmSERVICIOSAFIP.AUTHSERVER}
            Assert.Equal("OK", factura.VerEstadodelSistema(servidor))
        Next
        ' Each of the three servers reports OK, while a value outside the enum, 9, yields "0"
        ' rather than an exception.
        Assert.Equal("0", factura.VerEstadodelSistema(CType(9, enmSERVICIOSAFIP)))
    End Sub

    <Fact>
    Public Sub FormatearFecha_DaAnioMesDiaOVacio()
        Dim factura As FacturaElectronica = NuevaFactura(NuevaCarpeta())
        ' Dates come back as yyyyMMdd; empty or unparsable input gives an empty string instead of
        ' throwing.
        Assert.Equal("20260305", factura.FormatearFecha("2026-03-05"))
        Assert.Equal("", factura.FormatearFecha(""))
        Assert.Equal("", factura.FormatearFecha("no es fecha"))
    End Sub

    <Fact>
    Public Sub TipoServicio_EsElPrestaServEnviado()
        Dim factura As FacturaElectronica = NuevaFactura(NuevaCarpeta())
        ' The default is Servicios; after setting Otros and registering, the property must still
        ' hold Otros.
        Assert.Equal(enmTipoPresta_Serv.Servicios, factura.Tipo_Servicio_de_Factura)
        factura.Tipo_Servicio_de_Factura = enmTipoPresta_Serv.Otros
        Registrar(factura, factura.ObtenerUltimoIDProceso() + 1, factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1) + 1)
        Assert.Equal(enmTipoPresta_Serv.Otros, factura.Tipo_Servicio_de_Factura)
    End Sub
End Class
