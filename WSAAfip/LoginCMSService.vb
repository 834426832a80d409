'''<summary>
''' Client of the authentication service (WSAA): its one operation, loginCms, takes the signed
''' ticket request in Base64 and returns the loginTicketResponse XML as text.
'''</summary>
<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="LoginCmsSoapBinding", [Namespace]:="http://wsaa.view.sua.dvadac.desein.afip.gov")> _
Public Class LoginCMSService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://wsaa.view.sua.dvadac.desein.afip.gov", ResponseNamespace:="http://wsaa.view.sua.dvadac.desein.afip.gov", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function loginCms(ByVal in0 As String) As <System.Xml.Serialization.XmlElementAttribute("loginCmsReturn")> String
        Dim results() As Object = Me.Invoke("loginCms", New Object() {in0})
        Return CType(results(0), String)
    End Function
End Class
