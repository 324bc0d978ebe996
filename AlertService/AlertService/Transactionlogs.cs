using System.Xml.Serialization;

namespace AlertService {

[System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34209")]
[System.SerializableAttribute()]
[System.Diagnostics.DebuggerStepThroughAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
public class Transactionlogs {
    
    private string account_IdField;
    
    private string alert_FromField;
    
    private int alert_TypeField;
    
    private bool alert_TypeFieldSpecified;
    
    private string creation_DateField;
    
    private int event_IdField;
    
    private bool event_IdFieldSpecified;
    
    private int failField;
    
    private bool failFieldSpecified;
    
    private int pendingField;
    
    private bool pendingFieldSpecified;
    
    private int recordCountField;
    
    private bool recordCountFieldSpecified;
    
    private int successField;
    
    private bool successFieldSpecified;
    
    private int totalField;
    
    private bool totalFieldSpecified;
    
    private string user_NameField;
    
    private string eventNameField;
    
    private int ref1Field;

    private bool ref1FieldSpecified;

    private int ref2Field;

    private bool ref2FieldSpecified;
    
    [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
    public string Account_Id {
        get {
            return this.account_IdField;
        }
        set {
            this.account_IdField = value;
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
    
    public int Alert_Type {
        get {
            return this.alert_TypeField;
        }
        set {
            this.alert_TypeField = value;
        }
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool Alert_TypeSpecified {
        get {
            return this.alert_TypeFieldSpecified;
        }
        set {
            this.alert_TypeFieldSpecified = value;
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
    
    public int Event_Id {
        get {
            return this.event_IdField;
        }
        set {
            this.event_IdField = value;
        }
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool Event_IdSpecified {
        get {
            return this.event_IdFieldSpecified;
        }
        set {
            this.event_IdFieldSpecified = value;
        }
    }
    
    public int Fail {
        get {
            return this.failField;
        }
        set {
            this.failField = value;
        }
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool FailSpecified {
        get {
            return this.failFieldSpecified;
        }
        set {
            this.failFieldSpecified = value;
        }
    }
    
    public int Pending {
        get {
            return this.pendingField;
        }
        set {
            this.pendingField = value;
        }
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool PendingSpecified {
        get {
            return this.pendingFieldSpecified;
        }
        set {
            this.pendingFieldSpecified = value;
        }
    }
    
    public int RecordCount {
        get {
            return this.recordCountField;
        }
        set {
            this.recordCountField = value;
        }
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool RecordCountSpecified {
        get {
            return this.recordCountFieldSpecified;
        }
        set {
            this.recordCountFieldSpecified = value;
        }
    }
    
    public int Success {
        get {
            return this.successField;
        }
        set {
            this.successField = value;
        }
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool SuccessSpecified {
        get {
            return this.successFieldSpecified;
        }
        set {
            this.successFieldSpecified = value;
        }
    }
    
    public int Total {
        get {
            return this.totalField;
        }
        set {
            this.totalField = value;
        }
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool TotalSpecified {
        get {
            return this.totalFieldSpecified;
        }
        set {
            this.totalFieldSpecified = value;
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
    
    [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
    public string eventName {
        get {
            return this.eventNameField;
        }
        set {
            this.eventNameField = value;
        }
    }
    
    public int ref1 {
        get {
            return this.ref1Field;
        }
        set {
            this.ref1Field = value;
        }
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool ref1Specified {
        get {
            return this.ref1FieldSpecified;
        }
        set {
            this.ref1FieldSpecified = value;
        }
    }
    
    public int ref2 {
        get {
            return this.ref2Field;
        }
        set {
            this.ref2Field = value;
        }
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool ref2Specified {
        get {
            return this.ref2FieldSpecified;
        }
        set {
            this.ref2FieldSpecified = value;
        }
    }
}
}
