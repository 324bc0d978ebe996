namespace AlertService {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.ComponentModel;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class EventRecipient {
        
        private string appNotification_StatusField;
        
        private string email_StatusField;
        
        private string enity_IdField;
        
        private string enity_TypeField;
        
        private bool isSucessField;
        
        private bool isSucessFieldSpecified;
        
        private string messageField;
        
        private string pOPUP_StatusField;
        
        private string recipient_IdField;
        
        private int returnValueField;
        
        private bool returnValueFieldSpecified;
        
        private string sMS_StatusField;
        
        private string template_IdField;

        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AppNotification_Status {
            get {
                return this.appNotification_StatusField;
            }
            set {
                this.appNotification_StatusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_Status {
            get {
                return this.email_StatusField;
            }
            set {
                this.email_StatusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Enity_Id {
            get {
                return this.enity_IdField;
            }
            set {
                this.enity_IdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Enity_Type {
            get {
                return this.enity_TypeField;
            }
            set {
                this.enity_TypeField = value;
            }
        }
        
        public bool IsSucess {
            get {
                return this.isSucessField;
            }
            set {
                this.isSucessField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool IsSucessSpecified {
            get {
                return this.isSucessFieldSpecified;
            }
            set {
                this.isSucessFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Message {
            get {
                return this.messageField;
            }
            set {
                this.messageField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string POPUP_Status {
            get {
                return this.pOPUP_StatusField;
            }
            set {
                this.pOPUP_StatusField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Recipient_Id {
            get {
                return this.recipient_IdField;
            }
            set {
                this.recipient_IdField = value;
            }
        }
        
        public int ReturnValue {
            get {
                return this.returnValueField;
            }
            set {
                this.returnValueField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ReturnValueSpecified {
            get {
                return this.returnValueFieldSpecified;
            }
            set {
                this.returnValueFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_Status {
            get {
                return this.sMS_StatusField;
            }
            set {
                this.sMS_StatusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Template_Id {
            get {
                return this.template_IdField;
            }
            set {
                this.template_IdField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class SendInstanceAlert {
        
        private int accountIdField;
        
        private bool accountIdFieldSpecified;
        
        private string attachmentfileField;
        
        private int gUIDField;
        
        private bool gUIDFieldSpecified;
        
        private string messageBodyField;
        
        private string subjectField;
        
        private string toSendField;
        
        public int AccountId {
            get {
                return this.accountIdField;
            }
            set {
                this.accountIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AccountIdSpecified {
            get {
                return this.accountIdFieldSpecified;
            }
            set {
                this.accountIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Attachmentfile {
            get {
                return this.attachmentfileField;
            }
            set {
                this.attachmentfileField = value;
            }
        }

        public int GUID {
            get {
                return this.gUIDField;
            }
            set {
                this.gUIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool GUIDSpecified {
            get {
                return this.gUIDFieldSpecified;
            }
            set {
                this.gUIDFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string MessageBody {
            get {
                return this.messageBodyField;
            }
            set {
                this.messageBodyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Subject {
            get {
                return this.subjectField;
            }
            set {
                this.subjectField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string ToSend {
            get {
                return this.toSendField;
            }
            set {
                this.toSendField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class Alerts {
        
        private string alert_DateField;
        
        private string alert_Log_IdField;
        
        private string eventField;
        
        private string messageField;
        
        private string notificationCountField;
        
        private string schedule_DateField;
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_Date {
            get {
                return this.alert_DateField;
            }
            set {
                this.alert_DateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_Log_Id {
            get {
                return this.alert_Log_IdField;
            }
            set {
                this.alert_Log_IdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Event {
            get {
                return this.eventField;
            }
            set {
                this.eventField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Message {
            get {
                return this.messageField;
            }
            set {
                this.messageField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string NotificationCount {
            get {
                return this.notificationCountField;
            }
            set {
                this.notificationCountField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Schedule_Date {
            get {
                return this.schedule_DateField;
            }
            set {
                this.schedule_DateField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class Alert_Log {
        
        private string alert_DateField;
        
        private string alert_FromField;
        
        private string alert_Log_IdField;
        
        private string alert_ToField;
        
        private string alert_TypeField;
        
        private string eventField;
        
        private string gUIDField;
        
        private string messageField;
        
        private string notificationCountField;
        
        private System.DateTime read_DateField;
        
        private bool read_DateFieldSpecified;
        
        private string read_StatusField;
        
        private string recordCountField;
        
        private string remarkField;
        
        private string returnValueField;
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_Date {
            get {
                return this.alert_DateField;
            }
            set {
                this.alert_DateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_From {
            get {
                return this.alert_FromField;
            }
            set {
                this.alert_FromField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_Log_Id {
            get {
                return this.alert_Log_IdField;
            }
            set {
                this.alert_Log_IdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_To {
            get {
                return this.alert_ToField;
            }
            set {
                this.alert_ToField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_Type {
            get {
                return this.alert_TypeField;
            }
            set {
                this.alert_TypeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Event {
            get {
                return this.eventField;
            }
            set {
                this.eventField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string GUID {
            get {
                return this.gUIDField;
            }
            set {
                this.gUIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Message {
            get {
                return this.messageField;
            }
            set {
                this.messageField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string NotificationCount {
            get {
                return this.notificationCountField;
            }
            set {
                this.notificationCountField = value;
            }
        }
        
        public System.DateTime Read_Date {
            get {
                return this.read_DateField;
            }
            set {
                this.read_DateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Read_DateSpecified {
            get {
                return this.read_DateFieldSpecified;
            }
            set {
                this.read_DateFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Read_Status {
            get {
                return this.read_StatusField;
            }
            set {
                this.read_StatusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string RecordCount {
            get {
                return this.recordCountField;
            }
            set {
                this.recordCountField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Remark {
            get {
                return this.remarkField;
            }
            set {
                this.remarkField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string ReturnValue {
            get {
                return this.returnValueField;
            }
            set {
                this.returnValueField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class EventReceive {
        
        private string constantsField;
        
        private string email_ListField;
        
        private string event_IdField;
        
        private string gUIDField;
        
        private string mobile_ListField;
        
        private string ref_Id1Field;
        
        private string ref_Id2Field;
        
        private string returnValueField;
        
        private string userIdField;
        
        private string user_ListField;
        
        private string user_NameField;
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Constants {
            get {
                return this.constantsField;
            }
            set {
                this.constantsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_List {
            get {
                return this.email_ListField;
            }
            set {
                this.email_ListField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Event_Id {
            get {
                return this.event_IdField;
            }
            set {
                this.event_IdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string GUID {
            get {
                return this.gUIDField;
            }
            set {
                this.gUIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Mobile_List {
            get {
                return this.mobile_ListField;
            }
            set {
                this.mobile_ListField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Ref_Id1 {
            get {
                return this.ref_Id1Field;
            }
            set {
                this.ref_Id1Field = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Ref_Id2 {
            get {
                return this.ref_Id2Field;
            }
            set {
                this.ref_Id2Field = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string ReturnValue {
            get {
                return this.returnValueField;
            }
            set {
                this.returnValueField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string UserId {
            get {
                return this.userIdField;
            }
            set {
                this.userIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string User_List {
            get {
                return this.user_ListField;
            }
            set {
                this.user_ListField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string User_Name {
            get {
                return this.user_NameField;
            }
            set {
                this.user_NameField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class EventMaster {

        private int configurationModeField;

        private bool configurationModeFieldSpecified;

        private int eventIdField;

        private bool eventIdFieldSpecified;

        private string eventNameField;

        public int ConfigurationMode {
            get {
                return this.configurationModeField;
            }
            set {
                this.configurationModeField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ConfigurationModeSpecified {
            get {
                return this.configurationModeFieldSpecified;
            }
            set {
                this.configurationModeFieldSpecified = value;
            }
        }

        public int EventId {
            get {
                return this.eventIdField;
            }
            set {
                this.eventIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool EventIdSpecified {
            get {
                return this.eventIdFieldSpecified;
            }
            set {
                this.eventIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string EventName {
            get {
                return this.eventNameField;
            }
            set {
                this.eventNameField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class CompanyList {
        
        private string nameField;
        
        private int valueField;
        
        private bool valueFieldSpecified;
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        public int value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool valueSpecified {
            get {
                return this.valueFieldSpecified;
            }
            set {
                this.valueFieldSpecified = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class ProjectList {
        
        private string nameField;
        
        private int valueField;
        
        private bool valueFieldSpecified;
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        public int value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool valueSpecified {
            get {
                return this.valueFieldSpecified;
            }
            set {
                this.valueFieldSpecified = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class EventConfiguration {
        
        private string appNotification_FrequencyField;
        
        private string appNotification_LastRunDateField;
        
        private string appNotification_StartDateField;
        
        private string appNotification_StatusField;
        
        private string appNotification_TextField;
        
        private string configuration_ForField;
        
        private string email_Account_IdField;
        
        private string email_BCCField;
        
        private string email_CCField;
        
        private string email_FrequencyField;
        
        private string email_LastRunDateField;
        
        private string email_OuboxValidityField;
        
        private string email_PriorityField;
        
        private string email_StartDateField;
        
        private string email_StatusField;
        
        private string email_SubjectField;
        
        private string email_TextField;
        
        private string email_ToField;
        
        private string event_IdField;
        
        private string gUIDField;
        
        private bool isSucessField;
        
        private bool isSucessFieldSpecified;
        
        private string messageField;
        
        private string pOPUP_FrequencyField;
        
        private string pOPUP_LastRunDateField;
        
        private string pOPUP_StartDateField;
        
        private string pOPUP_StatusField;
        
        private string pOPUP_TextField;
        
        private int returnValueField;
        
        private bool returnValueFieldSpecified;
        
        private string sMS_Account_IdField;
        
        private string sMS_DNDField;
        
        private string sMS_FrequencyField;
        
        private string sMS_LastRunDateField;
        
        private string sMS_OuboxValidityField;
        
        private string sMS_PriorityField;
        
        private string sMS_StartDateField;
        
        private string sMS_StatusField;
        
        private string sMS_TOField;
        
        private string sMS_TextField;
        
        private string template_IdField;
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AppNotification_Frequency {
            get {
                return this.appNotification_FrequencyField;
            }
            set {
                this.appNotification_FrequencyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AppNotification_LastRunDate {
            get {
                return this.appNotification_LastRunDateField;
            }
            set {
                this.appNotification_LastRunDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AppNotification_StartDate {
            get {
                return this.appNotification_StartDateField;
            }
            set {
                this.appNotification_StartDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AppNotification_Status {
            get {
                return this.appNotification_StatusField;
            }
            set {
                this.appNotification_StatusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AppNotification_Text {
            get {
                return this.appNotification_TextField;
            }
            set {
                this.appNotification_TextField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Configuration_For {
            get {
                return this.configuration_ForField;
            }
            set {
                this.configuration_ForField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_Account_Id {
            get {
                return this.email_Account_IdField;
            }
            set {
                this.email_Account_IdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_BCC {
            get {
                return this.email_BCCField;
            }
            set {
                this.email_BCCField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_CC {
            get {
                return this.email_CCField;
            }
            set {
                this.email_CCField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_Frequency {
            get {
                return this.email_FrequencyField;
            }
            set {
                this.email_FrequencyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_LastRunDate {
            get {
                return this.email_LastRunDateField;
            }
            set {
                this.email_LastRunDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_OuboxValidity {
            get {
                return this.email_OuboxValidityField;
            }
            set {
                this.email_OuboxValidityField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_Priority {
            get {
                return this.email_PriorityField;
            }
            set {
                this.email_PriorityField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_StartDate {
            get {
                return this.email_StartDateField;
            }
            set {
                this.email_StartDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_Status {
            get {
                return this.email_StatusField;
            }
            set {
                this.email_StatusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_Subject {
            get {
                return this.email_SubjectField;
            }
            set {
                this.email_SubjectField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_Text {
            get {
                return this.email_TextField;
            }
            set {
                this.email_TextField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Email_To {
            get {
                return this.email_ToField;
            }
            set {
                this.email_ToField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Event_Id {
            get {
                return this.event_IdField;
            }
            set {
                this.event_IdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string GUID {
            get {
                return this.gUIDField;
            }
            set {
                this.gUIDField = value;
            }
        }
        
        public bool IsSucess {
            get {
                return this.isSucessField;
            }
            set {
                this.isSucessField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool IsSucessSpecified {
            get {
                return this.isSucessFieldSpecified;
            }
            set {
                this.isSucessFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Message {
            get {
                return this.messageField;
            }
            set {
                this.messageField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string POPUP_Frequency {
            get {
                return this.pOPUP_FrequencyField;
            }
            set {
                this.pOPUP_FrequencyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string POPUP_LastRunDate {
            get {
                return this.pOPUP_LastRunDateField;
            }
            set {
                this.pOPUP_LastRunDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string POPUP_StartDate {
            get {
                return this.pOPUP_StartDateField;
            }
            set {
                this.pOPUP_StartDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string POPUP_Status {
            get {
                return this.pOPUP_StatusField;
            }
            set {
                this.pOPUP_StatusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string POPUP_Text {
            get {
                return this.pOPUP_TextField;
            }
            set {
                this.pOPUP_TextField = value;
            }
        }
        
        public int ReturnValue {
            get {
                return this.returnValueField;
            }
            set {
                this.returnValueField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ReturnValueSpecified {
            get {
                return this.returnValueFieldSpecified;
            }
            set {
                this.returnValueFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_Account_Id {
            get {
                return this.sMS_Account_IdField;
            }
            set {
                this.sMS_Account_IdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_DND {
            get {
                return this.sMS_DNDField;
            }
            set {
                this.sMS_DNDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_Frequency {
            get {
                return this.sMS_FrequencyField;
            }
            set {
                this.sMS_FrequencyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_LastRunDate {
            get {
                return this.sMS_LastRunDateField;
            }
            set {
                this.sMS_LastRunDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_OuboxValidity {
            get {
                return this.sMS_OuboxValidityField;
            }
            set {
                this.sMS_OuboxValidityField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_Priority {
            get {
                return this.sMS_PriorityField;
            }
            set {
                this.sMS_PriorityField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_StartDate {
            get {
                return this.sMS_StartDateField;
            }
            set {
                this.sMS_StartDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_Status {
            get {
                return this.sMS_StatusField;
            }
            set {
                this.sMS_StatusField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_TO {
            get {
                return this.sMS_TOField;
            }
            set {
                this.sMS_TOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string SMS_Text {
            get {
                return this.sMS_TextField;
            }
            set {
                this.sMS_TextField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Template_Id {
            get {
                return this.template_IdField;
            }
            set {
                this.template_IdField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class TransactionlogsDetails {
        
        private string alertSubjectField;
        
        private string alertTextField;
        
        private string alert_FromField;
        
        private string alert_ToField;
        
        private string creation_DateField;
        
        private string remarkField;
        
        private string send_DateField;
        
        private string statusDescriptionField;
        
        private string eventNameField;
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AlertSubject {
            get {
                return this.alertSubjectField;
            }
            set {
                this.alertSubjectField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string AlertText {
            get {
                return this.alertTextField;
            }
            set {
                this.alertTextField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_From {
            get {
                return this.alert_FromField;
            }
            set {
                this.alert_FromField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Alert_To {
            get {
                return this.alert_ToField;
            }
            set {
                this.alert_ToField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Creation_Date {
            get {
                return this.creation_DateField;
            }
            set {
                this.creation_DateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Remark {
            get {
                return this.remarkField;
            }
            set {
                this.remarkField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string Send_Date {
            get {
                return this.send_DateField;
            }
            set {
                this.send_DateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string StatusDescription {
            get {
                return this.statusDescriptionField;
            }
            set {
                this.statusDescriptionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public string eventName {
            get {
                return this.eventNameField;
            }
            set {
                this.eventNameField = value;
            }
        }
    }
}
