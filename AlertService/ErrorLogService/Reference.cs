using System;
using System.Web.Services;
using System.Diagnostics;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Data;
namespace ErrorLogService {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="ErrorLogServiceSoap", Namespace="http://tempuri.org/")]
    public class ErrorLogService : System.Web.Services.Protocols.SoapHttpClientProtocol {

        private System.Threading.SendOrPostCallback WriteErrorLogOperationCompleted;

        private System.Threading.SendOrPostCallback GetErrorLogDetailsOperationCompleted;

        public ErrorLogService() {
            string urlSetting = System.Configuration.ConfigurationManager.AppSettings["ErrorLogService.ErrorLogService"];
            if ((urlSetting != null)) {
                this.Url = urlSetting;
            }
            else {
                this.Url = "http://203.0.113.10/AppServices/ErrorLogService.asmx";
            }
        }

        public event WriteErrorLogCompletedEventHandler WriteErrorLogCompleted;

        public event GetErrorLogDetailsCompletedEventHandler GetErrorLogDetailsCompleted;

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WriteErrorLog", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool WriteErrorLog(ErrorMessage objErrorDetails, object userState) {
            object[] results = this.Invoke("WriteErrorLog", new object[] {
                        objErrorDetails,
                        userState});
            return ((bool)(results[0]));
        }

        public System.IAsyncResult BeginWriteErrorLog(ErrorMessage objErrorDetails, object userState, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("WriteErrorLog", new object[] {
                        objErrorDetails,
                        userState}, callback, asyncState);
        }

        public bool EndWriteErrorLog(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }

        public void WriteErrorLogAsync(ErrorMessage objErrorDetails, object userState) {
            this.WriteErrorLogAsync(objErrorDetails, userState, null);
        }

        public void WriteErrorLogAsync(ErrorMessage objErrorDetails, object userState, object userState1) {
            if ((this.WriteErrorLogOperationCompleted == null)) {
                this.WriteErrorLogOperationCompleted = new System.Threading.SendOrPostCallback(this.OnWriteErrorLogOperationCompleted);
            }
            this.InvokeAsync("WriteErrorLog", new object[] {
                        objErrorDetails,
                        userState}, this.WriteErrorLogOperationCompleted, userState1);
        }

        private void OnWriteErrorLogOperationCompleted(object arg) {
            if ((this.WriteErrorLogCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.WriteErrorLogCompleted(this, new WriteErrorLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetErrorLogDetails", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataTable GetErrorLogDetails(string moduleName, System.DateTime fromdate, System.DateTime todate, string moduleVersion, string ErrorMessage) {
            object[] results = this.Invoke("GetErrorLogDetails", new object[] {
                        moduleName,
                        fromdate,
                        todate,
                        moduleVersion,
                        ErrorMessage});
            return ((System.Data.DataTable)(results[0]));
        }

        public System.IAsyncResult BeginGetErrorLogDetails(string moduleName, System.DateTime fromdate, System.DateTime todate, string moduleVersion, string ErrorMessage, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetErrorLogDetails", new object[] {
                        moduleName,
                        fromdate,
                        todate,
                        moduleVersion,
                        ErrorMessage}, callback, asyncState);
        }

        public System.Data.DataTable EndGetErrorLogDetails(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((System.Data.DataTable)(results[0]));
        }

        public void GetErrorLogDetailsAsync(string moduleName, System.DateTime fromdate, System.DateTime todate, string moduleVersion, string ErrorMessage) {
            this.GetErrorLogDetailsAsync(moduleName, fromdate, todate, moduleVersion, ErrorMessage, null);
        }

        public void GetErrorLogDetailsAsync(string moduleName, System.DateTime fromdate, System.DateTime todate, string moduleVersion, string ErrorMessage, object userState) {
            if ((this.GetErrorLogDetailsOperationCompleted == null)) {
                this.GetErrorLogDetailsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetErrorLogDetailsOperationCompleted);
            }
            this.InvokeAsync("GetErrorLogDetails", new object[] {
                        moduleName,
                        fromdate,
                        todate,
                        moduleVersion,
                        ErrorMessage}, this.GetErrorLogDetailsOperationCompleted, userState);
        }

        private void OnGetErrorLogDetailsOperationCompleted(object arg) {
            if ((this.GetErrorLogDetailsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetErrorLogDetailsCompleted(this, new GetErrorLogDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class ErrorMessage {
       
        private int errorMessageIDField;
        
        private string errorMessageDescriptionField;
        
        private string productNameField;
        
        private string productVersionField;
        
        private string moduleNameField;
        
        private string moduleVersionField;
        
        private System.DateTime errorMessageDateField;
        
        private string errorHostAddressField;
        
        public int ErrorMessageID {
            get {
                return this.errorMessageIDField;
            }
            set {
                this.errorMessageIDField = value;
            }
        }
        
        public string ErrorMessageDescription {
            get {
                return this.errorMessageDescriptionField;
            }
            set {
                this.errorMessageDescriptionField = value;
            }
        }
        
        public string ProductName {
            get {
                return this.productNameField;
            }
            set {
                this.productNameField = value;
            }
        }
        
        public string ProductVersion {
            get {
                return this.productVersionField;
            }
            set {
                this.productVersionField = value;
            }
        }
        
        public string ModuleName {
            get {
                return this.moduleNameField;
            }
            set {
                this.moduleNameField = value;
            }
        }
        
        public string ModuleVersion {
            get {
                return this.moduleVersionField;
            }
            set {
                this.moduleVersionField = value;
            }
        }
        
        public System.DateTime ErrorMessageDate {
            get {
                return this.errorMessageDateField;
            }
            set {
                this.errorMessageDateField = value;
            }
        }
        
        public string ErrorHostAddress {
            get {
                return this.errorHostAddressField;
            }
            set {
                this.errorHostAddressField = value;
            }
        }
    }
}
