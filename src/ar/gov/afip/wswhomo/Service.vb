Namespace ar.gov.afip.wswhomo

    '''<summary>
    ''' Client of the invoicing service (WSFE): SOAP 1.1, document/literal. Each operation has a
    ''' synchronous form and an asynchronous one, XxxAsync, that raises XxxCompleted.
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://ar.gov.afip.dif.facturaelectronica/")> _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The address starts out as the one in the application settings; Url can be reassigned
        ''' after construction, and each later call goes to the new address.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.WSFE.My.MySettings.Default.WSFE_ar_gov_afip_wswhomo_Service
        End Sub

        ''' <summary>
        ''' The base class raises completion events for the XxxAsync methods through the
        ''' synchronization context captured when the call started, so in a UI application handlers
        ''' run on the thread that started the call.
        ''' </summary>
        Public Event FEAutRequestCompleted As FEAutRequestCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.facturaelectronica/FEAutRequest", RequestNamespace:="http://ar.gov.afip.dif.facturaelectronica/", ResponseNamespace:="http://ar.gov.afip.dif.facturaelectronica/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function FEAutRequest(ByVal argAuth As FEAuthRequest, ByVal Fer As FERequest) As FEResponse
            ' Invoke wraps argAuth and Fer as child elements of an FEAutRequest element, posts the
            ' SOAP envelope and blocks until the answer comes; a SOAP fault from the server
            ' surfaces as a SoapException thrown from here.
            Dim results() As Object = Me.Invoke("FEAutRequest", New Object() {argAuth, Fer})
            ' results(0) holds the deserialized return element; if the answer lacks it, the value
            ' is Nothing and callers get Nothing rather than an exception.
            Return CType(results(0), FEResponse)
        End Function

        '''<remarks/>
        Public Sub FEAutRequestAsync(ByVal argAuth As FEAuthRequest, ByVal Fer As FERequest, Optional ByVal userState As Object = Nothing)
            ' Returns at once; the result arrives through FEAutRequestCompleted, and distinct
            ' userState values let a handler tell apart several calls that are pending at the same
            ' time.
            Me.InvokeAsync("FEAutRequest", New Object() {argAuth, Fer}, AddressOf Me.OnFEAutRequestOperationCompleted, userState)
        End Sub

        Private Sub OnFEAutRequestOperationCompleted(ByVal arg As Object)
            ' The callback receives an InvokeCompletedEventArgs, which is cast here so that its
            ' parts can be passed on.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Error and Cancelled are handed to the event arguments instead of being thrown, so a
            ' handler must check them before it reads the result.
            RaiseEvent FEAutRequestCompleted(Me, New FEAutRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub

        Public Event FEUltNroRequestCompleted As FEUltNroRequestCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.facturaelectronica/FEUltNroRequest", RequestNamespace:="http://ar.gov.afip.dif.facturaelectronica/", ResponseNamespace:="http://ar.gov.afip.dif.facturaelectronica/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function FEUltNroRequest(ByVal argAuth As FEAuthRequest) As FEUltNroResponse
            ' The request carries only the credentials, so the answer depends solely on the ticket
            ' and the cuit inside argAuth.
            Dim results() As Object = Me.Invoke("FEUltNroRequest", New Object() {argAuth})
            Return CType(results(0), FEUltNroResponse)
        End Function

        '''<remarks/>
        Public Sub FEUltNroRequestAsync(ByVal argAuth As FEAuthRequest, Optional ByVal userState As Object = Nothing)
            ' Same pattern as FEAutRequestAsync: the call returns immediately and
            ' FEUltNroRequestCompleted reports the outcome.
            Me.InvokeAsync("FEUltNroRequest", New Object() {argAuth}, AddressOf Me.OnFEUltNroRequestOperationCompleted, userState)
        End Sub

        Private Sub OnFEUltNroRequestOperationCompleted(ByVal arg As Object)
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' As with the other operations, a failed or cancelled call still raises the event,
            ' carrying Error or Cancelled.
            RaiseEvent FEUltNroRequestCompleted(Me, New FEUltNroRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub

        Public Event FERecuperaLastCMPRequestCompleted As FERecuperaLastCMPRequestCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.facturaelectronica/FERecuperaLastCMPRequest", RequestNamespace:="http://ar.gov.afip.dif.facturaelectronica/", ResponseNamespace:="http://ar.gov.afip.dif.facturaelectronica/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function FERecuperaLastCMPRequest(ByVal argAuth As FEAuthRequest, ByVal argTCMP As FELastCMPtype) As FERecuperaLastCMPResponse
            ' argTCMP is serialized next to the credentials and selects which numbering sequence
            ' is asked about.
            Dim results() As Object = Me.Invoke("FERecuperaLastCMPRequest", New Object() {argAuth, argTCMP})
            Return CType(results(0), FERecuperaLastCMPResponse)
        End Function

        '''<remarks/>
        Public Sub FERecuperaLastCMPRequestAsync(ByVal argAuth As FEAuthRequest, ByVal argTCMP As FELastCMPtype, Optional ByVal userState As Object = Nothing)
            ' The result comes back through FERecuperaLastCMPRequestCompleted.
            Me.InvokeAsync("FERecuperaLastCMPRequest", New Object() {argAuth, argTCMP}, AddressOf Me.OnFERecuperaLastCMPRequestOperationCompleted, userState)
        End Sub

        Private Sub OnFERecuperaLastCMPRequestOperationCompleted(ByVal arg As Object)
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent FERecuperaLastCMPRequestCompleted(Me, New FERecuperaLastCMPRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub

        Public Event FERecuperaQTYRequestCompleted As FERecuperaQTYRequestCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.facturaelectronica/FERecuperaQTYRequest", RequestNamespace:="http://ar.gov.afip.dif.facturaelectronica/", ResponseNamespace:="http://ar.gov.afip.dif.facturaelectronica/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function FERecuperaQTYRequest(ByVal argAuth As FEAuthRequest) As FERecuperaQTYResponse
            ' Like FEUltNroRequest, this takes only the credentials.
            Dim results() As Object = Me.Invoke("FERecuperaQTYRequest", New Object() {argAuth})
            Return CType(results(0), FERecuperaQTYResponse)
        End Function

        '''<remarks/>
        Public Sub FERecuperaQTYRequestAsync(ByVal argAuth As FEAuthRequest, Optional ByVal userState As Object = Nothing)
            ' The result comes back through FERecuperaQTYRequestCompleted.
            Me.InvokeAsync("FERecuperaQTYRequest", New Object() {argAuth}, AddressOf Me.OnFERecuperaQTYRequestOperationCompleted, userState)
        End Sub

        Private Sub OnFERecuperaQTYRequestOperationCompleted(ByVal arg As Object)
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent FERecuperaQTYRequestCompleted(Me, New FERecuperaQTYRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub

        Public Event FEDummyCompleted As FEDummyCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.facturaelectronica/FEDummy", RequestNamespace:="http://ar.gov.afip.dif.facturaelectronica/", ResponseNamespace:="http://ar.gov.afip.dif.facturaelectronica/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function FEDummy() As DummyResponse
            ' FEDummy sends an empty element and no credentials, so it works before any access
            ' ticket has been obtained; this makes it usable for a status check.
            Dim results() As Object = Me.Invoke("FEDummy", New Object() {})
            Return CType(results(0), DummyResponse)
        End Function

        '''<remarks/>
        Public Sub FEDummyAsync(Optional ByVal userState As Object = Nothing)
            ' Passing an empty argument array still produces an FEDummy element in the body, which
            ' is what selects the operation on the server.
            Me.InvokeAsync("FEDummy", New Object() {}, AddressOf Me.OnFEDummyOperationCompleted, userState)
        End Sub

        Private Sub OnFEDummyOperationCompleted(ByVal arg As Object)
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent FEDummyCompleted(Me, New FEDummyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub

        Public Event FEConsultaCAERequestCompleted As FEConsultaCAERequestCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ar.gov.afip.dif.facturaelectronica/FEConsultaCAERequest", RequestNamespace:="http://ar.gov.afip.dif.facturaelectronica/", ResponseNamespace:="http://ar.gov.afip.dif.facturaelectronica/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function FEConsultaCAERequest(ByVal argAuth As FEAuthRequest, ByVal argCAERequest As FEConsultaCAEReq) As FEConsultaCAEResponse
            ' Besides the credentials, the request carries the invoice data in argCAERequest; all
            ' of them are serialized in this order.
            Dim results() As Object = Me.Invoke("FEConsultaCAERequest", New Object() {argAuth, argCAERequest})
            Return CType(results(0), FEConsultaCAEResponse)
        End Function

        '''<remarks/>
        Public Sub FEConsultaCAERequestAsync(ByVal argAuth As FEAuthRequest, ByVal argCAERequest As FEConsultaCAEReq, Optional ByVal userState As Object = Nothing)
            ' The result comes back through FEConsultaCAERequestCompleted.
            Me.InvokeAsync("FEConsultaCAERequest", New Object() {argAuth, argCAERequest}, AddressOf Me.OnFEConsultaCAERequestOperationCompleted, userState)
        End Sub

        Private Sub OnFEConsultaCAERequestOperationCompleted(ByVal arg As Object)
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Raised even when the call failed; Error then holds the exception.
            RaiseEvent FEConsultaCAERequestCompleted(Me, New FEConsultaCAERequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub
    End Class

    '''<remarks/>
    Public Delegate Sub FEAutRequestCompletedEventHandler(ByVal sender As Object, ByVal e As FEAutRequestCompletedEventArgs)

    '''<remarks/>
    Public Delegate Sub FEUltNroRequestCompletedEventHandler(ByVal sender As Object, ByVal e As FEUltNroRequestCompletedEventArgs)

    '''<remarks/>
    Public Delegate Sub FERecuperaLastCMPRequestCompletedEventHandler(ByVal sender As Object, ByVal e As FERecuperaLastCMPRequestCompletedEventArgs)

    '''<remarks/>
    Public Delegate Sub FERecuperaQTYRequestCompletedEventHandler(ByVal sender As Object, ByVal e As FERecuperaQTYRequestCompletedEventArgs)

    '''<remarks/>
    Public Delegate Sub FEDummyCompletedEventHandler(ByVal sender As Object, ByVal e As FEDummyCompletedEventArgs)

    '''<remarks/>
    Public Delegate Sub FEConsultaCAERequestCompletedEventHandler(ByVal sender As Object, ByVal e As FEConsultaCAERequestCompletedEventArgs)

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/"), _
     System.Serializable()> _
    Public Class FEAuthRequest
        ''' <summary>
        ''' Token and Sign are the two strings of the access ticket and must be sent together as
        ''' they were issued; a token paired with another ticket's sign does not match.
        ''' </summary>
        Public Property Token As String
        Public Property Sign As String
        ''' <summary>
        ''' The CUIT is a Long because 11 digits overflow Integer: 20123456789 is larger than
        ''' Int32.MaxValue (2147483647).
        ''' </summary>
        Public Property cuit As Long
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/"), _
     System.Serializable()> _
    Public Class FEResponse
        Public Property FecResp As FECabeceraResponse
        ''' <summary>
        ''' XmlSerializer reads an array property as a FedResp wrapper element holding one
        ''' FEDetalleResponse element per item; an absent wrapper leaves the property Nothing rather
        ''' than an empty array.
        ''' </summary>
        Public Property FedResp As FEDetalleResponse()
        ''' <summary>
        ''' Read RError together with FecResp: errors reported by the service arrive here inside a
        ''' normal answer, not as a SOAP fault.
        ''' </summary>
        Public Property RError As vError
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/"), _
     System.Serializable()> _
    Public Class FECabeceraResponse
        ''' <summary>
        ''' id is a Long like the cuit, so the process ids returned here can go past the Integer
        ''' range.
        ''' </summary>
        Public Property id As Long
        Public Property resultado As String
        Public Property motivo As String
        ''' <summary>
        ''' reproceso is kept as the text the server sent; nothing here turns it into a Boolean.
        ''' </summary>
        Public Property reproceso As String
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/"), _
     System.Serializable()> _
    Public Class FEDetalleResponse
        Public Property tipo_cbte As Integer
        ''' <summary>
        ''' Only the elements named by these properties are read; XmlSerializer silently skips other
        ''' elements in a detail, such as cbt_hasta or fecha_cbte.
        ''' </summary>
        Public Property cbt_desde As Long
        Public Property cae As String
        Public Property resultado As String
        Public Property motivo As String
        ''' <summary>
        ''' fecha_vto stays a string; callers that need a date must parse it in the format the
        ''' server uses.
        ''' </summary>
        Public Property fecha_vto As String
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/"), _
     System.Serializable()> _
    Public Class vError
        ''' <summary>
        ''' percode is an Integer, so a missing element deserializes as 0.
        ''' </summary>
        Public Property percode As Integer
        Public Property perrmsg As String
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/"), _
     System.Serializable()> _
    Public Class FEConsultaCAEReq
        Public Property cuit_emisor As Long
        Public Property tipo_cbte As Integer
        Public Property punto_vta As Integer
        Public Property cbt_nro As Long
        ''' <summary>
        ''' XmlSerializer writes a Double in invariant form, with a dot as decimal separator,
        ''' whatever the culture of the machine.
        ''' </summary>
        Public Property imp_total As Double
        Public Property cae As String
        ''' <summary>
        ''' fecha_cbte is sent as text exactly as given, so the caller must supply it in the format
        ''' the service expects.
        ''' </summary>
        Public Property fecha_cbte As String
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/"), _
     System.Serializable()> _
    Public Class FEConsultaCAEResponse
        ''' <summary>
        ''' Resultado is read as an Integer; text that is not a number makes deserialization throw
        ''' instead of returning an answer.
        ''' </summary>
        Public Property Resultado As Integer
        Public Property RError As vError
    End Class
End Namespace
