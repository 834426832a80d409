''' <summary>
''' Stand-in for the tax agency's two web services, so that the library, its example and its tests
''' run on this machine. It serves http://127.0.0.1:PORT/ (PORT, its first argument, by default 8080):
''' /wsaa answers loginCms as the authentication service does, /wsfe answers the six operations of
''' the invoicing service from a state kept in memory, per CUIT. Requests are served one at a time.
''' </summary>
Public Module AfipStub
    Private ReadOnly SOAP As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly FE As XNamespace = "http://ar.gov.afip.dif.facturaelectronica/"
    Private ReadOnly WSAA As XNamespace = "http://wsaa.view.sua.dvadac.desein.afip.gov"

    ''' <summary>The most details that one FEAutRequest takes.</summary>
    Public Const CANTIDAD_MAXIMA As Integer = 250

    Private Class Ticket
        Public Sign As String
        Public Cuit As Long
        Public Vence As DateTime
    End Class

    Private ReadOnly Tickets As New Dictionary(Of String, Ticket)
    ' The last process id by CUIT, the last number by "cuit|punto_vta|tipo_cbte", and each answer
    ' of FEAutRequest by "cuit|id"; the invoices it accepted are looked up in those answers.
    Private ReadOnly UltimoId As New Dictionary(Of String, Long)
    Private ReadOnly UltimoNro As New Dictionary(Of String, Long)
    Private ReadOnly Procesados As New Dictionary(Of String, XElement)
    Private ReadOnly Azar As New Random()

    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8080)
        Iniciar(port)
        Console.WriteLine("AfipStub: http://127.0.0.1:" & port & "/wsaa y /wsfe")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts listening on the port and serves in a background thread.</summary>
    Public Sub Iniciar(ByVal port As Integer)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim hilo As New Threading.Thread(Sub()
                                             While True
                                                 Atender(listener.GetContext())
                                             End While
                                         End Sub)
        hilo.IsBackground = True
        hilo.Start()
    End Sub

    Private Sub Atender(ByVal contexto As HttpListenerContext)
        Dim respuesta As XElement
        Try
            Dim operacion As XElement = XElement.Load(contexto.Request.InputStream).Element(SOAP + "Body").Elements().First()
            Dim nombre As String = operacion.Name.LocalName
            If contexto.Request.Url.AbsolutePath.EndsWith("/wsaa") Then
                respuesta = New XElement(WSAA + "loginCmsResponse", New XElement(WSAA + "loginCmsReturn", LoginCms(V(operacion, "in0"))))
            Else
                respuesta = E(nombre & "Response", E(nombre & "Result", Facturacion(operacion)))
            End If
        Catch ex As Exception
            contexto.Response.StatusCode = 500
            respuesta = New XElement(SOAP + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", ex.Message))
        End Try
        Dim sobre As New XElement(SOAP + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", SOAP.NamespaceName), New XElement(SOAP + "Body", respuesta))
        Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(sobre.ToString(SaveOptions.DisableFormatting))
        contexto.Response.ContentType = "text/xml; charset=utf-8"
        contexto.Response.OutputStream.Write(bytes, 0, bytes.Length)
        contexto.Response.Close()
    End Sub

    ''' <summary>
    ''' Checks the signature of the ticket request and gives a ticket for 12 hours to the CUIT of the
    ''' signer's certificate (subject SERIALNUMBER=CUIT nnnnnnnnnnn).
    ''' </summary>
    Private Function LoginCms(ByVal in0 As String) As String
        Dim cms As New SignedCms()
        cms.Decode(Convert.FromBase64String(in0))
        ' CheckSignature(True) verifies only the signature, not the certificate chain, so any
        ' self-made certificate with a CUIT in its subject is accepted; the real authentication
        ' service accepts only certificates issued by the tax agency's own certification
        ' authority.
        cms.CheckSignature(True)
        Dim pedido As XElement = XElement.Parse(Text.Encoding.UTF8.GetString(cms.ContentInfo.Content))
        Dim certificado As String = cms.SignerInfos(0).Certificate.Subject
        Dim cuit As String = Text.RegularExpressions.Regex.Match(certificado, "CUIT (\d{11})").Groups(1).Value
        If cuit = "" Then Throw New Exception("El certificado no tiene CUIT: " & certificado)
        ' A new ticket is issued on every call, and the service, generationTime and expirationTime
        ' in the request are not checked; the real service refuses a request whose times are out
        ' of range and refuses a new ticket while the same certificate still holds a valid one for
        ' that service.
        Dim ticket As New Ticket With {.Sign = Clave(), .Cuit = CLng(cuit), .Vence = DateTime.Now.AddHours(12)}
        Dim token As String = Clave()
        Tickets(token) = ticket
        Return (<loginTicketResponse version="1.0">
                    <header>
                        <destination><%= certificado %></destination>
                        <uniqueId><%= pedido.<header>.<uniqueId>.Value %></uniqueId>
                        <generationTime><%= DateTime.Now.ToString("yyyy-MM-ddTHH:mm:sszzz") %></generationTime>
                        <expirationTime><%= ticket.Vence.ToString("yyyy-MM-ddTHH:mm:sszzz") %></expirationTime>
                    </header>
                    <credentials>
                        <token><%= token %></token>
                        <sign><%= ticket.Sign %></sign>
                    </credentials>
                </loginTicketResponse>).ToString()
    End Function

    Private Function Facturacion(ByVal operacion As XElement) As Object
        If operacion.Name.LocalName = "FEDummy" Then Return {E("appserver", "OK"), E("dbserver", "OK"), E("authserver", "OK")}

        Dim auth As XElement = Hijo(operacion, "argAuth")
        Dim cuit As String = V(auth, "cuit")
        Dim ticket As Ticket = Nothing
        If Not Tickets.TryGetValue(V(auth, "Token"), ticket) OrElse ticket.Sign <> V(auth, "Sign") Then Return RError(1000, "Token o Sign no emitidos por el servicio de autenticacion")
        If ticket.Vence <= DateTime.Now Then Return RError(1001, "El ticket de acceso vencio")
        If CStr(ticket.Cuit) <> cuit Then Return RError(1002, "La CUIT " & cuit & " no es la del ticket de acceso")

        Select Case operacion.Name.LocalName
            Case "FEUltNroRequest"
                Return {E("nro", E("value", Ultimo(UltimoId, cuit))), RError(0, "")}
            Case "FERecuperaLastCMPRequest"
                Dim tipo As XElement = Hijo(operacion, "argTCMP")
                Return {E("cbte_nro", Ultimo(UltimoNro, cuit & "|" & V(tipo, "PtoVta") & "|" & V(tipo, "TipoCbte"))), RError(0, "")}
            Case "FERecuperaQTYRequest"
                Return {E("qty", E("value", CANTIDAD_MAXIMA)), RError(0, "")}
            Case "FEAutRequest"
                Return Autorizar(cuit, Hijo(operacion, "Fer"))
            Case "FEConsultaCAERequest"
                Dim pedido As XElement = Hijo(operacion, "argCAERequest")
                Dim nro As Long = CLng(V(pedido, "cbt_nro"))
                Dim valido As Boolean = Procesados.Where(Function(p) p.Key.StartsWith(V(pedido, "cuit_emisor") & "|")) _
                    .SelectMany(Function(p) p.Value.Descendants(FE + "FEDetalleResponse")) _
                    .Any(Function(d) V(d, "resultado") = "A" AndAlso V(d, "tipo_cbte") = V(pedido, "tipo_cbte") AndAlso _
                             V(d, "punto_vta") = V(pedido, "punto_vta") AndAlso CLng(V(d, "cbt_desde")) <= nro AndAlso _
                             nro <= CLng(V(d, "cbt_hasta")) AndAlso V(d, "cae") = V(pedido, "cae") AndAlso _
                             V(d, "fecha_cbte") = V(pedido, "fecha_cbte") AndAlso _
                             Xml.XmlConvert.ToDouble(V(d, "imp_total")) = Xml.XmlConvert.ToDouble(V(pedido, "imp_total")))
                Return {E("Resultado", If(valido, 1, 0)), RError(0, "")}
            Case Else
                Throw New Exception("Operacion desconocida: " & operacion.Name.LocalName)
        End Select
    End Function

    ''' <summary>
    ''' Motivos of the stand-in: 01 id not above the last one, 02 cantidadreg does not match the
    ''' details or exceeds CANTIDAD_MAXIMA; by detail, 11 cbt_desde is not the next number, 12
    ''' cbt_hasta is below cbt_desde, 13 fecha_cbte is not a date yyyyMMdd.
    ''' </summary>
    Private Function Autorizar(ByVal cuit As String, ByVal fer As XElement) As Object
        Dim id As String = V(fer, "id")
        Dim guardada As XElement = Nothing
        If Procesados.TryGetValue(cuit & "|" & id, guardada) Then
            Dim otra As New XElement(guardada)
            otra.Descendants(FE + "reproceso").First().Value = "S"
            Return otra.Elements()
        End If

        Dim detalles As List(Of XElement) = fer.Descendants(FE + "FEDetalleRequest").ToList()
        Dim motivoCabecera As String = Nothing
        If CLng(id) <= Ultimo(UltimoId, cuit) Then
            motivoCabecera = "01"
        ElseIf CInt(V(fer, "cantidadreg")) <> detalles.Count OrElse detalles.Count > CANTIDAD_MAXIMA Then
            motivoCabecera = "02"
        End If

        Dim respuestas As New List(Of XElement)
        Dim aceptados As Integer = 0
        For Each d As XElement In detalles
            Dim resultado As String = "R", motivo As String = motivoCabecera, cae As String = "", vto As String = ""
            Dim numerador As String = cuit & "|" & V(d, "punto_vta") & "|" & V(d, "tipo_cbte")
            Dim desde As Long = CLng(V(d, "cbt_desde")), hasta As Long = CLng(V(d, "cbt_hasta"))
            Dim fecha As DateTime
            If motivoCabecera IsNot Nothing Then
            ElseIf desde <> Ultimo(UltimoNro, numerador) + 1 Then
                motivo = "11"
            ElseIf hasta < desde Then
                motivo = "12"
            ElseIf Not DateTime.TryParseExact(V(d, "fecha_cbte"), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, fecha) Then
                motivo = "13"
            Else
                resultado = "A"
                motivo = "00"
                cae = Azar.Next(1000000, 10000000).ToString() & Azar.Next(1000000, 10000000).ToString()
                vto = fecha.AddDays(10).ToString("yyyyMMdd")
                UltimoNro(numerador) = hasta
                aceptados += 1
            End If
            respuestas.Add(E("FEDetalleResponse", E("tipo_cbte", V(d, "tipo_cbte")), E("punto_vta", V(d, "punto_vta")),
                             E("cbt_desde", desde), E("cbt_hasta", hasta), E("imp_total", V(d, "imp_total")),
                             E("fecha_cbte", V(d, "fecha_cbte")), E("cae", cae), E("resultado", resultado),
                             E("motivo", motivo), E("fecha_vto", vto)))
        Next

        Dim resultadoCabecera As String = If(aceptados = 0, "R", If(aceptados = detalles.Count, "A", "P"))
        Dim cabecera As XElement = E("FecResp", E("id", id), E("resultado", resultadoCabecera), E("motivo", If(motivoCabecera, "00")), E("reproceso", "N"))
        Dim respuesta As New XElement("respuesta", cabecera, E("FedResp", respuestas), RError(0, ""))
        If motivoCabecera Is Nothing Then
            Procesados(cuit & "|" & id) = respuesta
            UltimoId(cuit) = CLng(id)
        End If
        Return respuesta.Elements()
    End Function

    Private Function Ultimo(ByVal tabla As Dictionary(Of String, Long), ByVal clave As String) As Long
        Dim valor As Long = 0
        tabla.TryGetValue(clave, valor)
        Return valor
    End Function

    Private Function RError(ByVal percode As Integer, ByVal perrmsg As String) As XElement
        Return E("RError", E("percode", percode), E("perrmsg", perrmsg))
    End Function

    Private Function E(ByVal nombre As String, ByVal ParamArray contenido() As Object) As XElement
        Return New XElement(FE + nombre, contenido)
    End Function

    Private Function Hijo(ByVal padre As XElement, ByVal nombre As String) As XElement
        Return padre.Descendants().First(Function(x) x.Name.LocalName = nombre)
    End Function

    Private Function V(ByVal padre As XElement, ByVal nombre As String) As String
        Return padre.Descendants().Where(Function(x) x.Name.LocalName = nombre).Select(Function(x) x.Value).FirstOrDefault()
    End Function

    Private Function Clave() As String
        Dim bytes(47) As Byte
        Azar.NextBytes(bytes)
        Return Convert.ToBase64String(bytes)
    End Function
End Module
