' SOAP client for the activation service that the activation dialog calls, written like the
' generated web-reference proxies, with the two operations the dialog uses (as the dashboard's
' proxy has them). Its address is the WelvoVia_Activation_wsActivation_Activation setting.
Namespace wsActivation

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ActivationSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Activation
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New
            Me.Url = Global.WelvoVia.Activation.My.MySettings.Default.WelvoVia_Activation_wsActivation_Activation
        End Sub

        ''' <summary>
        ''' Returns the unlock code for this serial number and host name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Activate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Activate(ByVal serialNumber As String, ByVal hostName As String) As String
            Dim results() As Object = Me.Invoke("Activate", New Object() {serialNumber, hostName})
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Registers the customer's details for this serial number; False means the entries were refused.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Register1", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Register1(ByVal serialNumber As String, ByVal company As String, ByVal name As String, ByVal address1 As String, ByVal address2 As String, ByVal city As String, ByVal state As String, ByVal zip As String, ByVal phone As String, ByVal email As String) As Boolean
            Dim results() As Object = Me.Invoke("Register1", New Object() {serialNumber, company, name, address1, address2, city, state, zip, phone, email})
            Return CType(results(0),Boolean)
        End Function
    End Class
End Namespace
