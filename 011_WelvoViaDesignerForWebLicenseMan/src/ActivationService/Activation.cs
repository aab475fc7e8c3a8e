// SOAP client for the licence activation service, written like the generated web-reference
// proxies, with the operation the licence manager calls (ActivateProduct). Its address is the
// WelvoVia_DesignerForWeb_LicenseManager_ActivationService_Activation setting.
namespace WelvoVia.DesignerForWeb.LicenseManager.ActivationService {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1434")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="Service1Soap", Namespace="http://tempuri.org/Activation/Service1")]
    public partial class Activation : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public Activation() {
            this.Url = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Settings.Default.WelvoVia_DesignerForWeb_LicenseManager_ActivationService_Activation;
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Activation/Service1/ActivateProduct", RequestNamespace="http://tempuri.org/Activation/Service1", ResponseNamespace="http://tempuri.org/Activation/Service1", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LicenseResponse ActivateProduct(LicenseRequest request) {
            object[] results = this.Invoke("ActivateProduct", new object[] {
                        request});
            return ((LicenseResponse)(results[0]));
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/Activation/Service1")]
    public class LicenseRequest {
        
        /// <remarks/>
        public string SerialNumber { get; set; }
        
        /// <remarks/>
        public string ComputerName { get; set; }
        
        /// <remarks/>
        public string ProductName { get; set; }
    }
    
    // The completion arguments of the asynchronous calls that the delegates in Reference.cs name
    // (the licence manager calls the service synchronously).
    public partial class ActivateCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal ActivateCompletedEventArgs() : base(null, false, null) { }
    }
    
    public partial class ActivateProductCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal ActivateProductCompletedEventArgs() : base(null, false, null) { }
    }
    
    public partial class Register1CompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal Register1CompletedEventArgs() : base(null, false, null) { }
    }
    
    public partial class RegisterCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal RegisterCompletedEventArgs() : base(null, false, null) { }
    }
}
