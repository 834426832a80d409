''' <summary>
''' Drives the Service proxy directly against the local WSFE endpoint, bypassing FacturaElectronica
''' for the calls under test, with credentials obtained through WSAAfip.Login. Synchronous queries
''' are checked against an invoice registered through FacturaElectronica, and the event-based
''' asynchronous calls are checked on both the success path and the error path.
''' </summary>
Public Class ServiceTests

    ''' <summary>
    ''' Fetches a fresh ticket for service wsfe in a new folder and packs token, sign and CUIT into
    ''' the header every proxy call takes.
    ''' </summary>
    Private Function Autenticacion() As FEAuthRequest
        Dim login As New WSAAfip.Login(NuevaCarpeta()) With {.UbicacionCertificado = Certificado, .UrlWebServices = Direccion() & "/wsaa", .IdServicioNegocio = "wsfe"}
        login.ObtenerTicketAcceso()
        Return New FEAuthRequest With {.Token = login.Token, .Sign = login.Sign, .cuit = CLng(CUIT)}
    End Function

    <Fact>
    Public Sub Consultas_DevuelvenLoQueGuardaElServicio()
        Dim servicio As New Service With {.Url = Direccion() & "/wsfe"}
        Dim auth As FEAuthRequest = Autenticacion()
        Assert.Equal(AfipStub.AfipStub.CANTIDAD_MAXIMA, servicio.FERecuperaQTYRequest(auth).qty.value)

        Dim factura As FacturaElectronica = NuevaFactura(NuevaCarpeta())
        Dim nro As Long = factura.ObtenerUltimoNroFacturaRegistrado(enmTipo_Comprobante.FacturaA, 1) + 1
        Dim registro As RespuestaRegistroFactura = Registrar(factura, factura.ObtenerUltimoIDProceso() + 1, nro)
        ' The query matches the registered invoice field by field, so Resultado 1 confirms it;
        ' replacing only the CAE with zeros must give 0.
        Dim consulta As New FEConsultaCAEReq With {.cuit_emisor = CLng(CUIT), .tipo_cbte = 1, .punto_vta = 1, .cbt_nro = nro,
                                                   .imp_total = 121, .cae = registro.CAE, .fecha_cbte = "20260305"}
        Assert.Equal(1, servicio.FEConsultaCAERequest(auth, consulta).Resultado)
        consulta.cae = "00000000000000"
        Assert.Equal(0, servicio.FEConsultaCAERequest(auth, consulta).Resultado)
    End Sub

    <Fact>
    Public Async Function Asincronicas_DevuelvenElResultadoOElError() As Task
        Dim servicio As New Service With {.Url = Direccion() & "/wsfe"}
        Dim auth As FEAuthRequest = Autenticacion()
        Dim tipo As New FELastCMPtype With {.PtoVta = 1, .TipoCbte = 1}
        Dim ultimo As New TaskCompletionSource(Of FERecuperaLastCMPRequestCompletedEventArgs)
        ' The TaskCompletionSource turns the Completed event into an awaitable task, and racing it
        ' against a 30-second delay keeps the test from hanging.
        AddHandler servicio.FERecuperaLastCMPRequestCompleted, Sub(sender, e) ultimo.SetResult(e)
        servicio.FERecuperaLastCMPRequestAsync(auth, tipo)
        Assert.Same(ultimo.Task, Await Task.WhenAny(ultimo.Task, Task.Delay(30000)))
        Assert.Equal(servicio.FERecuperaLastCMPRequest(auth, tipo).cbte_nro, ultimo.Task.Result.Result.cbte_nro)

        ' Loopback port 1 is expected to have nothing listening, so the asynchronous call must
        ' complete with Error set, carry the user state through, and throw when Result is read.
        Dim sinServidor As New Service With {.Url = "http://127.0.0.1:1/wsfe"}
        Dim estado As New TaskCompletionSource(Of FEDummyCompletedEventArgs)
        AddHandler sinServidor.FEDummyCompleted, Sub(sender, e) estado.SetResult(e)
        sinServidor.FEDummyAsync("estado")
        Assert.Same(estado.Task, Await Task.WhenAny(estado.Task, Task.Delay(30000)))
        Assert.NotNull(estado.Task.Result.Error)
        Assert.Equal("estado", estado.Task.Result.UserState)
        Assert.ThrowsAny(Of Exception)(Function() estado.Task.Result.Result)
    End Function
End Class
