' Defines the data classes that XmlSerializer turns into and out of the messages of an XML web
' service, all under one XML namespace, plus the event-argument classes that deliver results of
' asynchronous calls. A request is an FERequest holding one FECabeceraRequest header and an array
' of FEDetalleRequest rows. Each response class pairs its result with an RError of type vError, so
' a caller reads both to tell success from a reported error. Each *CompletedEventArgs class keeps
' the raw results array and, when Result is read, first rethrows any stored failure and then casts
' the first element to its response type. Every property reads or writes a private backing field
' with no checks.
Imports WSFE.ar.gov.afip.wswhomo

Namespace ar.gov.afip.wswhomo
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/")> _
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class FEDetalleRequest

        ''' <summary>
        ''' Backing fields of one detail row. No setter validates or converts, so any value assigned
        ''' is stored and serialized exactly as given. An unset numeric field stays 0 and is still
        ''' written, while an unset String stays Nothing and XmlSerializer leaves its element out.
        ''' </summary>
        Private tipo_docField As Integer

        ''' <summary>
        ''' Long rather than Integer, so values above 2,147,483,647 fit here but would not fit in
        ''' tipo_doc.
        ''' </summary>
        Private nro_docField As Long

        Private tipo_cbteField As Integer

        Private punto_vtaField As Integer

        ''' <summary>
        ''' cbt_desde and cbt_hasta are stored independently; nothing checks that cbt_desde is not
        ''' greater than cbt_hasta, so for example 5 and 3 are both kept and sent as they are.
        ''' </summary>
        Private cbt_desdeField As Long

        Private cbt_hastaField As Long

        ''' <summary>
        ''' The amounts are Double, a binary floating-point type. A value such as 0.1 + 0.2 is held
        ''' as 0.30000000000000004 rather than 0.3, so totals computed from several amounts may
        ''' differ slightly from a decimal sum.
        ''' </summary>
        Private imp_totalField As Double

        Private imp_tot_concField As Double

        Private imp_netoField As Double

        Private impto_liqField As Double

        Private impto_liq_rniField As Double

        Private imp_op_exField As Double

        ''' <summary>
        ''' The date-like members are plain Strings. Nothing parses or formats them, so the text set
        ''' by the caller is what goes into the XML.
        ''' </summary>
        Private fecha_cbteField As String

        Private fecha_serv_desdeField As String

        Private fecha_serv_hastaField As String

        Private fecha_venc_pagoField As String

        '''<remarks/>
        Public Property tipo_doc() As Integer
            Get
                ' Returns the stored value unchanged. Every getter in these classes works this
                ' way, so reading a property never triggers any computation or call.
                Return Me.tipo_docField
            End Get
            Set(ByVal value As Integer)
                ' The setter only stores the value, so the object can be filled in any order
                ' before serialization.
                Me.tipo_docField = value
            End Set
        End Property

        '''<remarks/>
        Public Property nro_doc() As Long
            Get
                Return Me.nro_docField
            End Get
            Set(ByVal value As Long)
                Me.nro_docField = value
            End Set
        End Property

        '''<remarks/>
        Public Property tipo_cbte() As Integer
            Get
                Return Me.tipo_cbteField
            End Get
            Set(ByVal value As Integer)
                Me.tipo_cbteField = value
            End Set
        End Property

        '''<remarks/>
        Public Property punto_vta() As Integer
            Get
                Return Me.punto_vtaField
            End Get
            Set(ByVal value As Integer)
                Me.punto_vtaField = value
            End Set
        End Property

        '''<remarks/>
        Public Property cbt_desde() As Long
            Get
                Return Me.cbt_desdeField
            End Get
            Set(ByVal value As Long)
                Me.cbt_desdeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property cbt_hasta() As Long
            Get
                Return Me.cbt_hastaField
            End Get
            Set(ByVal value As Long)
                Me.cbt_hastaField = value
            End Set
        End Property

        '''<remarks/>
        Public Property imp_total() As Double
            Get
                Return Me.imp_totalField
            End Get
            Set(ByVal value As Double)
                Me.imp_totalField = value
            End Set
        End Property

        '''<remarks/>
        Public Property imp_tot_conc() As Double
            Get
                Return Me.imp_tot_concField
            End Get
            Set(ByVal value As Double)
                Me.imp_tot_concField = value
            End Set
        End Property

        '''<remarks/>
        Public Property imp_neto() As Double
            Get
                Return Me.imp_netoField
            End Get
            Set(ByVal value As Double)
                Me.imp_netoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property impto_liq() As Double
            Get
                Return Me.impto_liqField
            End Get
            Set(ByVal value As Double)
                Me.impto_liqField = value
            End Set
        End Property

        '''<remarks/>
        Public Property impto_liq_rni() As Double
            Get
                Return Me.impto_liq_rniField
            End Get
            Set(ByVal value As Double)
                Me.impto_liq_rniField = value
            End Set
        End Property

        '''<remarks/>
        Public Property imp_op_ex() As Double
            Get
                Return Me.imp_op_exField
            End Get
            Set(ByVal value As Double)
                Me.imp_op_exField = value
            End Set
        End Property

        '''<remarks/>
        Public Property fecha_cbte() As String
            Get
                Return Me.fecha_cbteField
            End Get
            Set(ByVal value As String)
                Me.fecha_cbteField = value
            End Set
        End Property

        '''<remarks/>
        Public Property fecha_serv_desde() As String
            Get
                Return Me.fecha_serv_desdeField
            End Get
            Set(ByVal value As String)
                Me.fecha_serv_desdeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property fecha_serv_hasta() As String
            Get
                Return Me.fecha_serv_hastaField
            End Get
            Set(ByVal value As String)
                Me.fecha_serv_hastaField = value
            End Set
        End Property

        '''<remarks/>
        Public Property fecha_venc_pago() As String
            Get
                Return Me.fecha_venc_pagoField
            End Get
            Set(ByVal value As String)
                Me.fecha_venc_pagoField = value
            End Set
        End Property
    End Class


    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/")> _
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class FECabeceraRequest

        ''' <summary>
        ''' Header fields. cantidadreg is not tied to the length of FERequest.Fedr: a header with
        ''' cantidadreg 2 beside an array of 3 rows is kept and serialized as set.
        ''' </summary>
        Private idField As Long

        Private cantidadregField As Integer

        ''' <summary>
        ''' presta_serv is a bare Integer. The enmTipoPresta_Serv enum has matching values (1 and
        ''' 0), but nothing here restricts this field to them.
        ''' </summary>
        Private presta_servField As Integer

        '''<remarks/>
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set(ByVal value As Long)
                ' Long, so this header field accepts values beyond the Integer range used by the
                ' other two header fields.
                Me.idField = value
            End Set
        End Property

        '''<remarks/>
        Public Property cantidadreg() As Integer
            Get
                Return Me.cantidadregField
            End Get
            Set(ByVal value As Integer)
                Me.cantidadregField = value
            End Set
        End Property

        '''<remarks/>
        Public Property presta_serv() As Integer
            Get
                Return Me.presta_servField
            End Get
            Set(ByVal value As Integer)
                Me.presta_servField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/")> _
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class FERequest

        ''' <summary>
        ''' The top-level request: one header plus the detail rows. XmlSerializer writes them in
        ''' declaration order, header first, and leaves out either one if it is Nothing.
        ''' </summary>
        Private fecrField As FECabeceraRequest

        ''' <summary>
        ''' An array is a reference type, so the setter keeps the caller's array itself. Changing
        ''' its elements after assignment changes what gets serialized later.
        ''' </summary>
        Private fedrField() As FEDetalleRequest

        '''<remarks/>
        Public Property Fecr() As FECabeceraRequest
            Get
                Return Me.fecrField
            End Get
            Set(ByVal value As FECabeceraRequest)
                Me.fecrField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Fedr() As FEDetalleRequest()
            Get
                Return Me.fedrField
            End Get
            Set(ByVal value As FEDetalleRequest())
                ' Assigning Nothing clears the rows, and the element is then absent from the XML.
                Me.fedrField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/")> _
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class UltNroResponse

        ''' <summary>
        ''' Wraps a single Long. The Set parameter shares the property's name, so inside the setter
        ''' the name value refers to the parameter.
        ''' </summary>
        Private valueField As Long

        '''<remarks/>
        Public Property value() As Long
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Long)
                Me.valueField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/")> _
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class FEUltNroResponse

        ''' <summary>
        ''' Result and error travel together. After a call either one may be Nothing, so code
        ''' reading nro.value should check nro first.
        ''' </summary>
        Private nroField As UltNroResponse

        ''' <summary>
        ''' vError is also used by the other response classes, so the same error-handling code can
        ''' read RError from any of them.
        ''' </summary>
        Private rErrorField As vError

        '''<remarks/>
        Public Property nro() As UltNroResponse
            Get
                Return Me.nroField
            End Get
            Set(ByVal value As UltNroResponse)
                Me.nroField = value
            End Set
        End Property

        '''<remarks/>
        Public Property RError() As vError
            Get
                Return Me.rErrorField
            End Get
            Set(ByVal value As vError)
                Me.rErrorField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class FERecuperaLastCMPResponse

        ''' <summary>
        ''' Integer, unlike the Long value in UltNroResponse. A number above 2,147,483,647 in the
        ''' XML makes deserialization throw instead of being stored.
        ''' </summary>
        Private cbte_nroField As Integer

        Private rErrorField As vError

        '''<remarks/>
        Public Property cbte_nro() As Integer
            Get
                Return Me.cbte_nroField
            End Get
            Set(ByVal value As Integer)
                Me.cbte_nroField = value
            End Set
        End Property

        '''<remarks/>
        Public Property RError() As vError
            Get
                Return Me.rErrorField
            End Get
            Set(ByVal value As vError)
                Me.rErrorField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/")> _
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class FELastCMPtype

        ''' <summary>
        ''' PascalCase property names become the element names PtoVta and TipoCbte. XmlSerializer
        ''' matches names case-sensitively, so renaming a property changes the XML it reads and
        ''' writes.
        ''' </summary>
        Private ptoVtaField As Integer

        Private tipoCbteField As Integer

        '''<remarks/>
        Public Property PtoVta() As Integer
            Get
                Return Me.ptoVtaField
            End Get
            Set(ByVal value As Integer)
                Me.ptoVtaField = value
            End Set
        End Property

        '''<remarks/>
        Public Property TipoCbte() As Integer
            Get
                Return Me.tipoCbteField
            End Get
            Set(ByVal value As Integer)
                Me.tipoCbteField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/")> _
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class DummyResponse

        ''' <summary>
        ''' Three free-text results, one per server. enmSERVICIOSAFIP names the same three
        ''' (APPSERVER, AUTHSERVER, DBSERVER), which is how calling code can pick one of these
        ''' properties.
        ''' </summary>
        Private appserverField As String

        Private dbserverField As String

        Private authserverField As String

        '''<remarks/>
        Public Property appserver() As String
            Get
                ' Nothing when the response lacked this element, because XmlSerializer only
                ' assigns members it finds.
                Return Me.appserverField
            End Get
            Set(ByVal value As String)
                Me.appserverField = value
            End Set
        End Property

        '''<remarks/>
        Public Property dbserver() As String
            Get
                Return Me.dbserverField
            End Get
            Set(ByVal value As String)
                Me.dbserverField = value
            End Set
        End Property

        '''<remarks/>
        Public Property authserver() As String
            Get
                Return Me.authserverField
            End Get
            Set(ByVal value As String)
                Me.authserverField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/")> _
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class FERecuperaQTY

        ''' <summary>
        ''' Wraps a single Integer so FERecuperaQTYResponse can carry it beside RError.
        ''' </summary>
        Private valueField As Integer

        '''<remarks/>
        Public Property value() As Integer
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Integer)
                Me.valueField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ar.gov.afip.dif.facturaelectronica/")> _
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"), _
     System.Serializable()> _
    Public Class FERecuperaQTYResponse

        ''' <summary>
        ''' If qty is Nothing, reading qty.value throws NullReferenceException, so check qty, and
        ''' RError, first.
        ''' </summary>
        Private qtyField As FERecuperaQTY

        Private rErrorField As vError

        '''<remarks/>
        Public Property qty() As FERecuperaQTY
            Get
                Return Me.qtyField
            End Get
            Set(ByVal value As FERecuperaQTY)
                Me.qtyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property RError() As vError
            Get
                Return Me.rErrorField
            End Get
            Set(ByVal value As vError)
                Me.rErrorField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")> _
    Public Class FERecuperaQTYRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs


        ''' <summary>
        ''' Holds the values the asynchronous call produced. Only the first element is read, by
        ''' Result.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The base AsyncCompletedEventArgs keeps exception, cancelled and userState. This
        ''' constructor adds only the results array, and it is Friend, so these objects are created
        ''' only within this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As FERecuperaQTYResponse
            Get
                ' RaiseExceptionIfNecessary throws InvalidOperationException if the call was
                ' cancelled, or TargetInvocationException wrapping Error if it failed. So Result
                ' can be read only after a successful call; check Error and Cancelled first to
                ' avoid the throw.
                Me.RaiseExceptionIfNecessary()
                ' CType fails with InvalidCastException if the first element is of another type,
                ' gives Nothing if that element is Nothing, and an empty array raises
                ' IndexOutOfRangeException.
                Return CType(Me.results(0), FERecuperaQTYResponse)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")> _
    Public Class FEDummyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs


        ''' <summary>
        ''' Same pattern as the previous event-args class: results from the asynchronous call, of
        ''' which only element 0 is used.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As DummyResponse
            Get
                ' Reading Result after a cancelled or failed call throws here instead of returning
                ' a value.
                Me.RaiseExceptionIfNecessary()
                ' Casts element 0 to DummyResponse; an element of another type throws
                ' InvalidCastException.
                Return CType(Me.results(0), DummyResponse)
            End Get
        End Property
    End Class
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")> _
    Public Class FERecuperaLastCMPRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs


        ''' <summary>
        ''' Results array for the completed call; Result reads only its first element.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As FERecuperaLastCMPResponse
            Get
                ' Rethrows a stored failure or cancellation before any cast is attempted.
                Me.RaiseExceptionIfNecessary()
                ' FERecuperaLastCMPResponse carries an Integer cbte_nro, so callers still need to
                ' check RError on the returned object.
                Return CType(Me.results(0), FERecuperaLastCMPResponse)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")> _
    Public Class FEUltNroRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs


        ''' <summary>
        ''' Results array for the completed call; only index 0 is read.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As FEUltNroResponse
            Get
                ' Same guard as the other Result getters: cancellation or a stored error throws
                ' here.
                Me.RaiseExceptionIfNecessary()
                ' The returned FEUltNroResponse may itself hold an RError, so a successful call
                ' can still report a service-side error.
                Return CType(Me.results(0), FEUltNroResponse)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")> _
    Public Class FEAutRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs


        ''' <summary>
        ''' Results array for the completed call; Result casts only element 0.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As FEResponse
            Get
                ' Throws first if the call was cancelled or failed, so the cast below runs only
                ' after success.
                Me.RaiseExceptionIfNecessary()
                ' Casts element 0 to FEResponse; a mismatched element type throws
                ' InvalidCastException.
                Return CType(Me.results(0), FEResponse)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")> _
    Public Class FEConsultaCAERequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs


        ''' <summary>
        ''' Results array for the completed call; Result reads only its first element.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As FEConsultaCAEResponse
            Get
                ' Throws for a cancelled or failed call before any result is returned.
                Me.RaiseExceptionIfNecessary()
                ' Casts element 0 to FEConsultaCAEResponse; if that element is Nothing, Nothing is
                ' returned.
                Return CType(Me.results(0), FEConsultaCAEResponse)
            End Get
        End Property
    End Class
End Namespace
