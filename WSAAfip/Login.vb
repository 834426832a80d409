''' <summary>
''' Access ticket of the authentication service (WSAA) for one business service. The ticket is kept
''' as TA.XML in the folder given to the constructor and reused until it expires.
''' </summary>
Public Class Login
    Private m_PATH_TAXML As String
    Private m_Token As String
    Private m_Sign As String

    Public Property UbicacionCertificado As String
    Public Property UrlWebServices As String
    Public Property IdServicioNegocio As String

    Public Sub New(ByVal p_PATH_TAXML As String)
        m_PATH_TAXML = p_PATH_TAXML
    End Sub

    Public ReadOnly Property Token() As String
        Get
            Return m_Token
        End Get
    End Property

    Public ReadOnly Property Sign() As String
        Get
            Return m_Sign
        End Get
    End Property

    ''' <summary>
    ''' Takes Token and Sign from TA.XML while it has not expired; else asks the service for a new
    ''' ticket with a request signed by the certificate, and saves the answer as TA.XML.
    ''' </summary>
    Public Sub ObtenerTicketAcceso()
        Dim ArchivoTA As String = Path.Combine(m_PATH_TAXML, "TA.XML")
        If File.Exists(ArchivoTA) AndAlso LeerTicket(File.ReadAllText(ArchivoTA)) Then Return

        If Not File.Exists(UbicacionCertificado) Then Throw New Exception("No existe el certificado " & UbicacionCertificado)
        Dim Ahora As DateTime = DateTime.Now
        Dim Pedido As XElement = _
            <loginTicketRequest version="1.0">
                <header>
                    <uniqueId><%= CUInt(Ahora.Ticks Mod UInteger.MaxValue) %></uniqueId>
                    <generationTime><%= Ahora.AddMinutes(-10).ToString("yyyy-MM-ddTHH:mm:sszzz") %></generationTime>
                    <expirationTime><%= Ahora.AddMinutes(10).ToString("yyyy-MM-ddTHH:mm:sszzz") %></expirationTime>
                </header>
                <service><%= IdServicioNegocio %></service>
            </loginTicketRequest>

        Dim RespuestaTA As String
        Try
            Dim Certificado As New X509Certificate2(File.ReadAllBytes(UbicacionCertificado), "", X509KeyStorageFlags.Exportable)
            Dim Cms As New SignedCms(New ContentInfo(Text.Encoding.UTF8.GetBytes(Pedido.ToString())), False)
            Cms.ComputeSignature(New CmsSigner(Certificado))
            Dim Servicio As New LoginCMSService
            Servicio.Url = UrlWebServices
            RespuestaTA = Servicio.loginCms(Convert.ToBase64String(Cms.Encode()))
        Catch ex As Exception
            Throw New Exception("Error al pedir el ticket de acceso a " & UrlWebServices & ": " & ex.Message, ex)
        End Try

        If Not LeerTicket(RespuestaTA) Then Throw New Exception("La respuesta del servicio de autenticación no trae un ticket vigente")
        Directory.CreateDirectory(m_PATH_TAXML)
        File.WriteAllText(ArchivoTA, RespuestaTA)
    End Sub

    ''' <summary>
    ''' Sets Token and Sign from a loginTicketResponse; False when it can't be read or has expired.
    ''' </summary>
    Private Function LeerTicket(ByVal p_XML As String) As Boolean
        Try
            Dim TA As XElement = XElement.Parse(p_XML)
            If DateTime.Parse(TA.<header>.<expirationTime>.Value) <= DateTime.Now Then Return False
            m_Token = TA.<credentials>.<token>.Value
            m_Sign = TA.<credentials>.<sign>.Value
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
