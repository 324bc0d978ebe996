#pragma warning disable 1591

namespace AlertService {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class Contactchecklist : Pagination {
        
        private string alertResponseRemarkField;
        
        private int alertResponseStatusField;
        
        private bool alertResponseStatusFieldSpecified;
        
        private string alert_BCCField;
        
        private string alert_CCField;
        
        private string alert_FromField;
        
        private string alert_ToField;
        
        private int alert_TypeField;
        
        private bool alert_TypeFieldSpecified;
        
        private string attacheFileNameField;
        
        private int brokerField;
        
        private bool brokerFieldSpecified;
        
        private int categoryField;
        
        private bool categoryFieldSpecified;
        
        private string categoryList1Field;
        
        private string categoryList2Field;
        
        private string categoryList3Field;
        
        private string categoryList4Field;
        
        private string categoryList5Field;
        
        private string creation_DateField;
        
        private string enquieriesField;
        
        private int eventIdField;
        
        private bool eventIdFieldSpecified;
        
        private string fromDateField;
        
        private int gUIDField;
        
        private bool gUIDFieldSpecified;
        
        private int iSBrokerField;
        
        private bool iSBrokerFieldSpecified;
        
        private int iSContractorField;
        
        private bool iSContractorFieldSpecified;
        
        private int iSCustomerField;
        
        private bool iSCustomerFieldSpecified;
        
        private int iSDatabaseField;
        
        private bool iSDatabaseFieldSpecified;
        
        private int iSDemandLetterField;
        
        private bool iSDemandLetterFieldSpecified;
        
        private int iSEmployeesField;
        
        private bool iSEmployeesFieldSpecified;
        
        private int iSEnquiresField;
        
        private bool iSEnquiresFieldSpecified;
        
        private int iSStampDutyLetterField;
        
        private bool iSStampDutyLetterFieldSpecified;
        
        private int iSSupplierField;
        
        private bool iSSupplierFieldSpecified;
        
        private bool isBulkMailField;
        
        private bool isBulkMailFieldSpecified;
        
        private string locationListField;
        
        private string messageField;
        
        private int module_idField;
        
        private bool module_idFieldSpecified;
        
        private int priorityField;
        
        private bool priorityFieldSpecified;
        
        private int projNoField;
        
        private bool projNoFieldSpecified;
        
        private int receptionTypeField;
        
        private bool receptionTypeFieldSpecified;
        
        private int ref_Id1Field;
        
        private bool ref_Id1FieldSpecified;
        
        private string ref_Id2Field;
        
        private string remarkField;
        
        private string returnValueField;
        
        private string schedule_DateField;
        
        private string sent_DateField;
        
        private string sourceinfolistField;
        
        private int statusField;
        
        private bool statusFieldSpecified;
        
        private string subjectField;
        
        private int template_IdField;
        
        private bool template_IdFieldSpecified;
        
        private string toDateField;
        
        private int transaction_IdField;
        
        private bool transaction_IdFieldSpecified;
        
        private int trayIdField;
        
        private bool trayIdFieldSpecified;
        
        private string trayNameField;
        
        private string user_NameField;
        
        private int contactTypeField;
        
        private bool contactTypeFieldSpecified;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AlertResponseRemark {
            get {
                return this.alertResponseRemarkField;
            }
            set {
                this.alertResponseRemarkField = value;
            }
        }
        
        /// <remarks/>
        public int AlertResponseStatus {
            get {
                return this.alertResponseStatusField;
            }
            set {
                this.alertResponseStatusField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AlertResponseStatusSpecified {
            get {
                return this.alertResponseStatusFieldSpecified;
            }
            set {
                this.alertResponseStatusFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_BCC {
            get {
                return this.alert_BCCField;
            }
            set {
                this.alert_BCCField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_CC {
            get {
                return this.alert_CCField;
            }
            set {
                this.alert_CCField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_From {
            get {
                return this.alert_FromField;
            }
            set {
                this.alert_FromField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_To {
            get {
                return this.alert_ToField;
            }
            set {
                this.alert_ToField = value;
            }
        }
        
        /// <remarks/>
        public int Alert_Type {
            get {
                return this.alert_TypeField;
            }
            set {
                this.alert_TypeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Alert_TypeSpecified {
            get {
                return this.alert_TypeFieldSpecified;
            }
            set {
                this.alert_TypeFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AttacheFileName {
            get {
                return this.attacheFileNameField;
            }
            set {
                this.attacheFileNameField = value;
            }
        }
        
        /// <remarks/>
        public int Broker {
            get {
                return this.brokerField;
            }
            set {
                this.brokerField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool BrokerSpecified {
            get {
                return this.brokerFieldSpecified;
            }
            set {
                this.brokerFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int Category {
            get {
                return this.categoryField;
            }
            set {
                this.categoryField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CategorySpecified {
            get {
                return this.categoryFieldSpecified;
            }
            set {
                this.categoryFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string CategoryList1 {
            get {
                return this.categoryList1Field;
            }
            set {
                this.categoryList1Field = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string CategoryList2 {
            get {
                return this.categoryList2Field;
            }
            set {
                this.categoryList2Field = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string CategoryList3 {
            get {
                return this.categoryList3Field;
            }
            set {
                this.categoryList3Field = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string CategoryList4 {
            get {
                return this.categoryList4Field;
            }
            set {
                this.categoryList4Field = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string CategoryList5 {
            get {
                return this.categoryList5Field;
            }
            set {
                this.categoryList5Field = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Creation_Date {
            get {
                return this.creation_DateField;
            }
            set {
                this.creation_DateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Enquieries {
            get {
                return this.enquieriesField;
            }
            set {
                this.enquieriesField = value;
            }
        }
        
        /// <remarks/>
        public int EventId {
            get {
                return this.eventIdField;
            }
            set {
                this.eventIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool EventIdSpecified {
            get {
                return this.eventIdFieldSpecified;
            }
            set {
                this.eventIdFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string FromDate {
            get {
                return this.fromDateField;
            }
            set {
                this.fromDateField = value;
            }
        }
        
        /// <remarks/>
        public int GUID {
            get {
                return this.gUIDField;
            }
            set {
                this.gUIDField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool GUIDSpecified {
            get {
                return this.gUIDFieldSpecified;
            }
            set {
                this.gUIDFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ISBroker {
            get {
                return this.iSBrokerField;
            }
            set {
                this.iSBrokerField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISBrokerSpecified {
            get {
                return this.iSBrokerFieldSpecified;
            }
            set {
                this.iSBrokerFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ISContractor {
            get {
                return this.iSContractorField;
            }
            set {
                this.iSContractorField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISContractorSpecified {
            get {
                return this.iSContractorFieldSpecified;
            }
            set {
                this.iSContractorFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ISCustomer {
            get {
                return this.iSCustomerField;
            }
            set {
                this.iSCustomerField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISCustomerSpecified {
            get {
                return this.iSCustomerFieldSpecified;
            }
            set {
                this.iSCustomerFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ISDatabase {
            get {
                return this.iSDatabaseField;
            }
            set {
                this.iSDatabaseField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISDatabaseSpecified {
            get {
                return this.iSDatabaseFieldSpecified;
            }
            set {
                this.iSDatabaseFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ISDemandLetter {
            get {
                return this.iSDemandLetterField;
            }
            set {
                this.iSDemandLetterField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISDemandLetterSpecified {
            get {
                return this.iSDemandLetterFieldSpecified;
            }
            set {
                this.iSDemandLetterFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ISEmployees {
            get {
                return this.iSEmployeesField;
            }
            set {
                this.iSEmployeesField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISEmployeesSpecified {
            get {
                return this.iSEmployeesFieldSpecified;
            }
            set {
                this.iSEmployeesFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ISEnquires {
            get {
                return this.iSEnquiresField;
            }
            set {
                this.iSEnquiresField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISEnquiresSpecified {
            get {
                return this.iSEnquiresFieldSpecified;
            }
            set {
                this.iSEnquiresFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ISStampDutyLetter {
            get {
                return this.iSStampDutyLetterField;
            }
            set {
                this.iSStampDutyLetterField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISStampDutyLetterSpecified {
            get {
                return this.iSStampDutyLetterFieldSpecified;
            }
            set {
                this.iSStampDutyLetterFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ISSupplier {
            get {
                return this.iSSupplierField;
            }
            set {
                this.iSSupplierField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISSupplierSpecified {
            get {
                return this.iSSupplierFieldSpecified;
            }
            set {
                this.iSSupplierFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public bool IsBulkMail {
            get {
                return this.isBulkMailField;
            }
            set {
                this.isBulkMailField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool IsBulkMailSpecified {
            get {
                return this.isBulkMailFieldSpecified;
            }
            set {
                this.isBulkMailFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string LocationList {
            get {
                return this.locationListField;
            }
            set {
                this.locationListField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Message {
            get {
                return this.messageField;
            }
            set {
                this.messageField = value;
            }
        }
        
        /// <remarks/>
        public int Module_id {
            get {
                return this.module_idField;
            }
            set {
                this.module_idField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Module_idSpecified {
            get {
                return this.module_idFieldSpecified;
            }
            set {
                this.module_idFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int Priority {
            get {
                return this.priorityField;
            }
            set {
                this.priorityField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PrioritySpecified {
            get {
                return this.priorityFieldSpecified;
            }
            set {
                this.priorityFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ProjNo {
            get {
                return this.projNoField;
            }
            set {
                this.projNoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ProjNoSpecified {
            get {
                return this.projNoFieldSpecified;
            }
            set {
                this.projNoFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int ReceptionType {
            get {
                return this.receptionTypeField;
            }
            set {
                this.receptionTypeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ReceptionTypeSpecified {
            get {
                return this.receptionTypeFieldSpecified;
            }
            set {
                this.receptionTypeFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int Ref_Id1 {
            get {
                return this.ref_Id1Field;
            }
            set {
                this.ref_Id1Field = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Ref_Id1Specified {
            get {
                return this.ref_Id1FieldSpecified;
            }
            set {
                this.ref_Id1FieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Ref_Id2 {
            get {
                return this.ref_Id2Field;
            }
            set {
                this.ref_Id2Field = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Remark {
            get {
                return this.remarkField;
            }
            set {
                this.remarkField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string ReturnValue {
            get {
                return this.returnValueField;
            }
            set {
                this.returnValueField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Schedule_Date {
            get {
                return this.schedule_DateField;
            }
            set {
                this.schedule_DateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Sent_Date {
            get {
                return this.sent_DateField;
            }
            set {
                this.sent_DateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Sourceinfolist {
            get {
                return this.sourceinfolistField;
            }
            set {
                this.sourceinfolistField = value;
            }
        }
        
        /// <remarks/>
        public int Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool StatusSpecified {
            get {
                return this.statusFieldSpecified;
            }
            set {
                this.statusFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Subject {
            get {
                return this.subjectField;
            }
            set {
                this.subjectField = value;
            }
        }
        
        /// <remarks/>
        public int Template_Id {
            get {
                return this.template_IdField;
            }
            set {
                this.template_IdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Template_IdSpecified {
            get {
                return this.template_IdFieldSpecified;
            }
            set {
                this.template_IdFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string ToDate {
            get {
                return this.toDateField;
            }
            set {
                this.toDateField = value;
            }
        }
        
        /// <remarks/>
        public int Transaction_Id {
            get {
                return this.transaction_IdField;
            }
            set {
                this.transaction_IdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Transaction_IdSpecified {
            get {
                return this.transaction_IdFieldSpecified;
            }
            set {
                this.transaction_IdFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public int TrayId {
            get {
                return this.trayIdField;
            }
            set {
                this.trayIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TrayIdSpecified {
            get {
                return this.trayIdFieldSpecified;
            }
            set {
                this.trayIdFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string TrayName {
            get {
                return this.trayNameField;
            }
            set {
                this.trayNameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string User_Name {
            get {
                return this.user_NameField;
            }
            set {
                this.user_NameField = value;
            }
        }
        
        /// <remarks/>
        public int contactType {
            get {
                return this.contactTypeField;
            }
            set {
                this.contactTypeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool contactTypeSpecified {
            get {
                return this.contactTypeFieldSpecified;
            }
            set {
                this.contactTypeFieldSpecified = value;
            }
        }
    }
}

#pragma warning restore 1591
