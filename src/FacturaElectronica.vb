' Wraps the electronic-invoice web service proxy. The constructor stores the taxpayer id and point
' of sale, points the proxy at the given URL and obtains an access ticket through Login. The query
' methods refresh the ticket, copy its Token and Sign into the shared auth request, call the
' service and throw on a nonzero error code. RegistrarFactura and ObtenerDatosOperacion build a
' one-detail request on the shared header and turn the response, or any exception, into a
' RespuestaRegistroFactura. Both then log the request and response as XML under year and month
' folders. RegistrarFactura reuses whatever credentials the last refreshing call left in the auth
' request, so one of those calls must run before it.
Imports WSAAfip
Imports System.IO
Imports System.Xml.Serialization

Public Class FacturaElectronica
    ''' <summary>
    ''' Root folder for the XML logs. The year text is appended to it directly, so it needs a
    ''' trailing path separator.
    ''' </summary>
    Private m_PATH_LOG_SERVER As String

    Private m_CUIT As String
    Private m_PuntoVenta As Long
    ''' <summary>
    ''' Service proxy shared by every call. The constructor replaces its Url with p_URL_WS_FACTU.
    ''' </summary>
    Private objWSFE As New ar.gov.afip.wswhomo.Service
    Private m_URL_WS_FACTU As String
    ''' <summary>
    ''' Business service name handed to Login when the access ticket is requested.
    ''' </summary>
    Private m_IdServicioNegocio As String = "wsfe"

    ''' <summary>
    ''' Shared credentials. The three methods that refresh the ticket write CUIT, Token and Sign
    ''' here, and RegistrarFactura sends them as they were left.
    ''' </summary>
    Private objFEAuthRequest As New ar.gov.afip.wswhomo.FEAuthRequest
    ''' <summary>
    ''' Shared header. presta_serv carries over between calls, while id and cantidadreg are
    ''' overwritten on each request.
    ''' </summary>
    Private objFECabeceraRequest As New ar.gov.afip.wswhomo.FECabeceraRequest
    Private objFEDetalleRequest As New ar.gov.afip.wswhomo.FEDetalleRequest
    Private ArrayOfFEDetalleRequest(0) As ar.gov.afip.wswhomo.FEDetalleRequest
    Private objFERequest As New ar.gov.afip.wswhomo.FERequest
    Private objFEResponse As New ar.gov.afip.wswhomo.FEResponse

    ''' <summary>
    ''' Created once in Cargar_Pedir_Autenticacion. ObtenerTicketAcceso is called on it again before
    ''' each query to get the current Token and Sign.
    ''' </summary>
    Private objAutenticacion As Login

    Public Sub New(ByVal p_CUIT As String, ByVal p_Punto_Venta As Long, _
                   ByVal p_CERTIF_PATH As String, _
                   ByVal p_URL_WS_AUT As String, ByVal p_URL_WS_FACTU As String, _
                   ByVal p_PATH_TAXML As String, _
                   ByVal p_PATH_LOG_SERVER As String)

        m_CUIT = p_CUIT
        m_PuntoVenta = p_Punto_Venta
        ' Every request carries a single invoice detail. RegistrarFactura and
        ' ObtenerDatosOperacion set this again themselves. Invoices are for services until
        ' Tipo_Servicio_de_Factura says otherwise.
        objFECabeceraRequest.cantidadreg = 1
        objFECabeceraRequest.presta_serv = enmTipoPresta_Serv.Servicios

        m_URL_WS_FACTU = p_URL_WS_FACTU
        objWSFE.Url = m_URL_WS_FACTU

        'Si no existe el path no puede almacenar TA.XML
        If p_PATH_TAXML = "" Then Throw New Exception("Falta enviar el directorio del TA.XML")
        ' Both path checks run after the proxy URL is set but before authentication, so a missing
        ' folder makes construction fail without asking for a ticket.
        If p_PATH_LOG_SERVER = "" Then Throw New Exception("Falta enviar el directorio de LOG's")
        m_PATH_LOG_SERVER = p_PATH_LOG_SERVER

        'VALIDAMOS TICKET DE AUTENTICACION
        Cargar_Pedir_Autenticacion(p_CERTIF_PATH, p_URL_WS_AUT, p_PATH_TAXML)
    End Sub

    Private Sub Cargar_Pedir_Autenticacion(ByVal p_CERTIF_PATH As String, _
                                           ByVal p_URL_WS_AUT As String, ByVal p_PATH_TAXML As String)
        ' Required inputs are checked before Login is built. Any failure inside the Try, including
        ' the ticket request, is rethrown as a new Exception with its message plus the section
        ' name, so the original exception type is not kept.
        If p_CERTIF_PATH = "" Or p_URL_WS_AUT = "" Then Throw New Exception("Falta Ubicación del Certificado o URL de WebServices CERTIF_PATH / URL_WS_AUT")


        Try
            objAutenticacion = New Login(p_PATH_TAXML)
            objAutenticacion.UbicacionCertificado = p_CERTIF_PATH
            objAutenticacion.UrlWebServices = p_URL_WS_AUT
            objAutenticacion.IdServicioNegocio = m_IdServicioNegocio
            ' Fetching the ticket here means a bad certificate or URL makes New fail, rather than
            ' the first later call.
            objAutenticacion.ObtenerTicketAcceso()
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "seccion (Cargar_Pedir_Autenticacion)")
        End Try

    End Sub

    ''' <summary>
    ''' Reads and writes presta_serv on the shared header, so the value applies to every later
    ''' RegistrarFactura and ObtenerDatosOperacion call until it is changed again.
    ''' </summary>
    Public Property Tipo_Servicio_de_Factura() As enmTipoPresta_Serv
        Get
            Return objFECabeceraRequest.presta_serv
        End Get
        Set(ByVal Value As enmTipoPresta_Serv)
            objFECabeceraRequest.presta_serv = Value
            'en esta instancia ya sabe si es factura de producto u servicio.
        End Set
    End Property
    ''' <summary>
    ''' Asks the service for the last authorized voucher number for the given type and point of
    ''' sale. It uses this p_Punto_Venta argument, not m_PuntoVenta. A nonzero percode becomes an
    ''' exception carrying both the code and the message.
    ''' </summary>
    Public Function ObtenerUltimoNroFacturaRegistrado(ByVal p_TipoComprobante As enmTipo_Comprobante, _
                                                        ByVal p_Punto_Venta As Long) As Integer

        Dim objLastCMPRequest As New ar.gov.afip.wswhomo.FELastCMPtype
        Dim objFERecuperaLastCMPResponse As New ar.gov.afip.wswhomo.FERecuperaLastCMPResponse

        ' Refreshing first keeps Token and Sign current, and also leaves them in objFEAuthRequest
        ' for RegistrarFactura to use.
        objAutenticacion.ObtenerTicketAcceso()

        objFEAuthRequest.cuit = m_CUIT
        objFEAuthRequest.Sign = objAutenticacion.Sign
        objFEAuthRequest.Token = objAutenticacion.Token

        objLastCMPRequest.PtoVta = p_Punto_Venta
        objLastCMPRequest.TipoCbte = p_TipoComprobante

        objFERecuperaLastCMPResponse = objWSFE.FERecuperaLastCMPRequest(objFEAuthRequest, objLastCMPRequest)
        If (Not objFERecuperaLastCMPResponse.RError.percode = 0) Then
            Throw New Exception("ERROR: " & objFERecuperaLastCMPResponse.RError.percode & " - " & objFERecuperaLastCMPResponse.RError.perrmsg & vbCrLf & "seccion ObtenerUltimoNroFacturaRegistrado")
        Else
            Return objFERecuperaLastCMPResponse.cbte_nro
        End If

    End Function
    ''' <summary>
    ''' Returns the last process id the service holds for this CUIT, and throws on a nonzero
    ''' percode. Callers pass a process id into RegistrarFactura themselves.
    ''' </summary>
    Public Function ObtenerUltimoIDProceso() As Long
        Dim objFEUltNroResponse As New ar.gov.afip.wswhomo.FEUltNroResponse

        objAutenticacion.ObtenerTicketAcceso()

        objFEAuthRequest.cuit = m_CUIT
        objFEAuthRequest.Sign = objAutenticacion.Sign
        objFEAuthRequest.Token = objAutenticacion.Token

        objFEUltNroResponse = objWSFE.FEUltNroRequest(objFEAuthRequest)

        If (Not objFEUltNroResponse.RError.percode = 0) Then
            Throw New Exception("ERROR: " & objFEUltNroResponse.RError.percode & " - " & objFEUltNroResponse.RError.perrmsg & vbCrLf & "seccion: ObtenerUltimoIdProcesoByCUIT")
        Else
            Return objFEUltNroResponse.nro.value
        End If

    End Function
    ''' <summary>
    ''' Sends one invoice for authorization. Service and transport errors do not throw; they come
    ''' back as Resultado "R" with CodigoError -1. It does not refresh the ticket and sends
    ''' objFEAuthRequest as an earlier query call left it. If p_FECHA_FACTURA cannot be parsed,
    ''' CDate throws before the Try, so that exception reaches the caller without being logged.
    ''' </summary>
    Public Function RegistrarFactura(ByVal p_PROCESO_ID As Long, ByVal p_Tipo_cbte As enmTipo_Comprobante, _
                                     ByVal p_NRO_FACTURA As Long, ByVal p_FECHA_FACTURA As String, _
                                     ByVal p_Fecha_serv_desde As String, ByVal p_Fecha_serv_hasta As String, _
                                     ByVal p_Fecha_venc_pago As String, _
                                     ByVal p_Imp_neto As Double, ByVal p_Imp_op_ex As Double, _
                                     ByVal p_Imp_tot_conc As Double, ByVal p_Impto_liq As Double, _
                                     ByVal p_Impto_liq_rni As Double, ByVal p_Imp_total As Double, _
                                     ByVal p_TIPO_DOC As enmTipo_DOC, ByVal p_NRO_DOC As String) As RespuestaRegistroFactura
        ' These locals hide the same-named fields, so each call builds a fresh request and a fresh
        ' response.
        Dim ArrayOfFEDetalleRequest(0) As ar.gov.afip.wswhomo.FEDetalleRequest
        Dim objFEDetalleRequest As New ar.gov.afip.wswhomo.FEDetalleRequest
        Dim objFERequest As New ar.gov.afip.wswhomo.FERequest
        Dim objFEResponse As New ar.gov.afip.wswhomo.FEResponse

        Dim objRespuestaRegistroFactura As New RespuestaRegistroFactura

        objFECabeceraRequest.id = p_PROCESO_ID
        objFECabeceraRequest.cantidadreg = 1

        With objFEDetalleRequest
            .tipo_cbte = p_Tipo_cbte

            ' A single voucher is sent, so the start and end of the range are both the given
            ' number.
            .cbt_desde = p_NRO_FACTURA
            .cbt_hasta = p_NRO_FACTURA
            ' Dates go to the service as yyyyMMdd text. The service-period and due dates go
            ' through FormatearFecha, so an empty or unparseable one is sent as an empty string
            ' instead of failing.
            .fecha_cbte = Format(CDate(p_FECHA_FACTURA), "yyyyMMdd")

            .fecha_serv_desde = FormatearFecha(p_Fecha_serv_desde)
            .fecha_serv_hasta = FormatearFecha(p_Fecha_serv_hasta)
            .fecha_venc_pago = FormatearFecha(p_Fecha_venc_pago)

            .imp_neto = p_Imp_neto
            .imp_op_ex = p_Imp_op_ex
            .imp_tot_conc = p_Imp_tot_conc
            .impto_liq = p_Impto_liq
            .impto_liq_rni = p_Impto_liq_rni
            .imp_total = p_Imp_total

            .tipo_doc = p_TIPO_DOC
            Try
                ' A document number that CLng cannot convert, such as one containing letters, is
                ' sent as 0.
                .nro_doc = CLng(p_NRO_DOC)
            Catch ex As Exception
                .nro_doc = 0
            End Try
            ' The point of sale comes from the constructor, not from a parameter.
            .punto_vta = m_PuntoVenta
        End With

        objFERequest.Fecr = objFECabeceraRequest
        ArrayOfFEDetalleRequest(0) = objFEDetalleRequest
        objFERequest.Fedr = ArrayOfFEDetalleRequest
        Try
            objFEResponse = objWSFE.FEAutRequest(objFEAuthRequest, objFERequest)
            ' When the response has no header, the code and message come from RError and no
            ' process id is reported.
            If objFEResponse.FecResp Is Nothing Then
                objRespuestaRegistroFactura.PROCESOID = Nothing
                objRespuestaRegistroFactura.CAE = 0
                objRespuestaRegistroFactura.CodigoError = objFEResponse.RError.percode
                objRespuestaRegistroFactura.MensajeError = objFEResponse.RError.perrmsg
                If objRespuestaRegistroFactura.CodigoError = 0 Then
                    objRespuestaRegistroFactura.Resultado = objFEResponse.FecResp?.resultado
                    objRespuestaRegistroFactura.Motivo = objFEResponse.FecResp?.motivo
                End If
            Else
                ' When the header result is "R", that result is reported. Its motivo is taken from
                ' the first detail when the header's motivo is "00", and from the header
                ' otherwise.
                If objFEResponse.FecResp.resultado = "R" Then
                    objRespuestaRegistroFactura.Resultado = objFEResponse.FecResp.resultado
                    If objFEResponse.FecResp.motivo = "00" Then
                        objRespuestaRegistroFactura.Motivo = objFEResponse.FedResp(0).motivo
                    Else
                        objRespuestaRegistroFactura.Motivo = objFEResponse.FecResp.motivo
                    End If
                Else
                    ' Any other header result defers to the result and motivo of the first detail.
                    objRespuestaRegistroFactura.Resultado = objFEResponse.FedResp(0).resultado
                    objRespuestaRegistroFactura.Motivo = objFEResponse.FedResp(0).motivo
                End If

                ' The process id, the reprocess flag, and the first detail's number, CAE and
                ' expiry are copied whatever the result is.
                objRespuestaRegistroFactura.PROCESOID = objFEResponse.FecResp.id
                objRespuestaRegistroFactura.NroFactura = objFEResponse.FedResp(0).cbt_desde
                objRespuestaRegistroFactura.CAE = objFEResponse.FedResp(0).cae
                objRespuestaRegistroFactura.VencimientoAutorizacion = objFEResponse.FedResp(0).fecha_vto
                objRespuestaRegistroFactura.Reproceso = objFEResponse.FecResp.reproceso
            End If
        Catch ex As Exception

            ' Any exception, including one raised by reading an empty FedResp, becomes a
            ' rejection. It echoes the input id and number, with an empty CAE and expiry.
            objRespuestaRegistroFactura.CodigoError = -1
            objRespuestaRegistroFactura.MensajeError = ex.Message

            objRespuestaRegistroFactura.PROCESOID = p_PROCESO_ID
            objRespuestaRegistroFactura.NroFactura = p_NRO_FACTURA
            objRespuestaRegistroFactura.Resultado = "R"
            objRespuestaRegistroFactura.Motivo = "ERROR: " & ex.Message & " - en metodo RegistrarFactura"
            objRespuestaRegistroFactura.CAE = ""
            objRespuestaRegistroFactura.VencimientoAutorizacion = ""

        Finally
            ' Runs on both success and failure. If the service call threw, the response logged is
            ' the empty one created above.
            LogProcesos(p_PROCESO_ID, objFERequest, objFEResponse, objRespuestaRegistroFactura.Resultado)
        End Try


        Return objRespuestaRegistroFactura
    End Function
    ''' <summary>
    ''' Resends the header with the given process id and one empty detail through the same
    ''' authorization call. The reply is mapped as in RegistrarFactura, and the voucher type is
    ''' returned as well. On an exception, both number and type are -1. Unlike RegistrarFactura,
    ''' this method refreshes the ticket first.
    ''' </summary>
    Public Function ObtenerDatosOperacion(ByVal p_PROCESO_ID As Long) As RespuestaRegistroFactura
        Dim ArrayOfFEDetalleRequest(0) As ar.gov.afip.wswhomo.FEDetalleRequest
        Dim objFEDetalleRequest As New ar.gov.afip.wswhomo.FEDetalleRequest
        Dim objFERequest As New ar.gov.afip.wswhomo.FERequest
        Dim objFEResponse As New ar.gov.afip.wswhomo.FEResponse
        Dim objRespuestaRegistroFactura As New RespuestaRegistroFactura

        objAutenticacion.ObtenerTicketAcceso()

        ' CLng needs m_CUIT to be numeric text; otherwise this line throws before the Try and
        ' nothing is logged.
        objFEAuthRequest.cuit = CLng(m_CUIT)
        objFEAuthRequest.Sign = objAutenticacion.Sign
        objFEAuthRequest.Token = objAutenticacion.Token


        objFECabeceraRequest.id = p_PROCESO_ID
        objFECabeceraRequest.cantidadreg = 1

        objFERequest.Fecr = objFECabeceraRequest
        ArrayOfFEDetalleRequest(0) = objFEDetalleRequest
        objFERequest.Fedr = ArrayOfFEDetalleRequest

        Try
            objFEResponse = objWSFE.FEAutRequest(objFEAuthRequest, objFERequest)

            If objFEResponse.FecResp Is Nothing Then
                objRespuestaRegistroFactura.PROCESOID = Nothing
                objRespuestaRegistroFactura.CAE = 0
                objRespuestaRegistroFactura.CodigoError = objFEResponse.RError.percode
                objRespuestaRegistroFactura.MensajeError = objFEResponse.RError.perrmsg
                If objRespuestaRegistroFactura.CodigoError = 0 Then
                    objRespuestaRegistroFactura.Resultado = objFEResponse.FecResp?.resultado
                    objRespuestaRegistroFactura.Motivo = objFEResponse.FecResp?.motivo
                End If
            Else
                If objFEResponse.FecResp.resultado = "R" Then
                    objRespuestaRegistroFactura.Resultado = objFEResponse.FecResp.resultado
                    If objFEResponse.FecResp.motivo = "00" Then
                        objRespuestaRegistroFactura.Motivo = objFEResponse.FedResp(0).motivo
                    Else
                        objRespuestaRegistroFactura.Motivo = objFEResponse.FecResp.motivo
                    End If
                Else
                    objRespuestaRegistroFactura.Resultado = objFEResponse.FedResp(0).resultado
                    objRespuestaRegistroFactura.Motivo = objFEResponse.FedResp(0).motivo
                End If

                objRespuestaRegistroFactura.PROCESOID = objFEResponse.FecResp.id
                objRespuestaRegistroFactura.TipoCbte = objFEResponse.FedResp(0).tipo_cbte
                objRespuestaRegistroFactura.NroFactura = objFEResponse.FedResp(0).cbt_desde
                objRespuestaRegistroFactura.CAE = objFEResponse.FedResp(0).cae
                objRespuestaRegistroFactura.VencimientoAutorizacion = objFEResponse.FedResp(0).fecha_vto
                objRespuestaRegistroFactura.Reproceso = objFEResponse.FecResp.reproceso
            End If
        Catch ex As Exception

            objRespuestaRegistroFactura.CodigoError = -1
            objRespuestaRegistroFactura.MensajeError = ex.Message

            objRespuestaRegistroFactura.PROCESOID = p_PROCESO_ID
            objRespuestaRegistroFactura.NroFactura = -1
            objRespuestaRegistroFactura.TipoCbte = -1
            objRespuestaRegistroFactura.Resultado = "R"
            objRespuestaRegistroFactura.Motivo = "ERROR: " & ex.Message & " - en metodo RegistrarFactura"
            objRespuestaRegistroFactura.CAE = ""
            objRespuestaRegistroFactura.VencimientoAutorizacion = ""

        Finally
            LogProcesos(p_PROCESO_ID, objFERequest, objFEResponse, objRespuestaRegistroFactura.Resultado)
        End Try


        Return objRespuestaRegistroFactura
    End Function

    ''' <summary>
    ''' Serializes the request and response into two XML files under root, year and month folders,
    ''' creating the folders when they are missing. The month has no leading zero, so March goes to
    ''' folder "3". Files are named by process id: id 57 gives 57_Pedido.xml, plus 57_Respuesta.xml
    ''' when p_Respuesta is "A" or 57_RespuestaERROR.xml otherwise. A repeated id overwrites the
    ''' earlier files. Failures are written to an ERRORES text file instead of being thrown.
    ''' </summary>
    Public Sub LogProcesos(ByVal ProcesoID As Long, _
                           ByVal p_objFERequest As ar.gov.afip.wswhomo.FERequest, _
                           ByVal p_objFEResponse As ar.gov.afip.wswhomo.FEResponse, _
                           ByVal p_Respuesta As String)

        Dim Anio As String = Date.Now.Year
        Dim Mes As String = Date.Now.Month

        Dim nombre_archivo_request As String
        Dim nombre_archivo_response As String
        Dim nombre_directorio As String
        Try

            If System.IO.Directory.Exists(m_PATH_LOG_SERVER & Anio) = False Then
                System.IO.Directory.CreateDirectory(m_PATH_LOG_SERVER & Anio)
            End If

            If System.IO.Directory.Exists(m_PATH_LOG_SERVER & Anio & "\" & Mes) = False Then
                System.IO.Directory.CreateDirectory(m_PATH_LOG_SERVER & Anio & "\" & Mes)
            End If


            nombre_directorio = m_PATH_LOG_SERVER & Anio & "\" & Mes & "\"
            nombre_archivo_request = nombre_directorio & ProcesoID & "_Pedido.xml"

            If p_Respuesta = "A" Then
                nombre_archivo_response = nombre_directorio & ProcesoID & "_Respuesta.xml"
            Else
                nombre_archivo_response = nombre_directorio & ProcesoID & "_RespuestaERROR.xml"
            End If

            Dim m_XMLSerializerRequest As New XmlSerializer(GetType(ar.gov.afip.wswhomo.FERequest))
            Dim m_StreamWriterRequest As New StreamWriter(nombre_archivo_request)

            m_XMLSerializerRequest.Serialize(m_StreamWriterRequest, p_objFERequest)
            m_StreamWriterRequest.Close()

            Dim m_XMLSerializerResponse As New XmlSerializer(GetType(ar.gov.afip.wswhomo.FEResponse))
            Dim m_StreamWriterResponse As New StreamWriter(nombre_archivo_response)

            m_XMLSerializerResponse.Serialize(m_StreamWriterResponse, p_objFEResponse)

            m_StreamWriterResponse.Close()
        Catch ex As Exception
            ' The error file name appends "\ERRORES" and a timestamp on a 12-hour clock to the
            ' root. If this write also fails, the exception leaves LogProcesos, and since the
            ' callers run it from Finally, it replaces their return value.
            Dim SWTA As New StreamWriter(m_PATH_LOG_SERVER & "\ERRORES" & Format(Now, "yyyyMMddhhmmss") & ".txt")
            SWTA.Write("error GENERAR LOG: " & Now & " " & ex.Message)
            SWTA.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the date as yyyyMMdd when Date.TryParse accepts it under the current culture, and an
    ''' empty string otherwise. CDate then parses the same text a second time to do the formatting.
    ''' </summary>
    Public Function FormatearFecha(ByVal p_Value As String) As String
        Dim fecha_OK As Date

        If Date.TryParse(p_Value, fecha_OK) Then
            Return Format(CDate(p_Value), "yyyyMMdd")
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Calls the service's FEDummy status check and returns the status text for the requested
    ''' server. An enum value outside the three cases returns 0, which the String return type turns
    ''' into "0". Failures are rethrown with the section name added.
    ''' </summary>
    Public Function VerEstadodelSistema(ByVal p_Servicio As enmSERVICIOSAFIP) As String
        Dim objDummy As New ar.gov.afip.wswhomo.DummyResponse
        Try
            objDummy = objWSFE.FEDummy
            Select Case p_Servicio
                Case enmSERVICIOSAFIP.APPSERVER
                    Return objDummy.appserver
                Case enmSERVICIOSAFIP.AUTHSERVER
                    Return objDummy.authserver
                Case enmSERVICIOSAFIP.DBSERVER
                    Return objDummy.dbserver
                Case Else
                    Return 0
            End Select
        Catch ex As Exception
            Throw New Exception("ERROR " & ex.Message & vbCrLf & " seccion VerEstadodelSistema")
        End Try
    End Function
End Class
