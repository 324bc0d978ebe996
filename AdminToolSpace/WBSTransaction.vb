''' <summary>
''' Holds one budget transaction record as a flat set of read/write properties, each backed by a
''' private field, with no checks or logic. Only WBTrans_Id is numeric. Amount, quantity, rate,
''' status code and both dates are kept as strings, so a caller must parse them with the right
''' culture before computing or comparing, and empty or non-numeric text is accepted as is.
''' Entry_Date is backed by m_Date and ValidTill_Date by _ValidTill_Date. Until they are set, the
''' strings are Nothing and the id is 0.
''' </summary>
Public Class WBSTransaction


    Private m_WBTrans_Id As Integer
    Public Property WBTrans_Id() As Integer
        Get
            Return m_WBTrans_Id
        End Get
        Set(ByVal value As Integer)
            m_WBTrans_Id = value
        End Set
    End Property

    Private m_Trans_Amt As String
    Public Property Trans_Amt() As String
        Get
            Return m_Trans_Amt
        End Get
        Set(ByVal value As String)
            m_Trans_Amt = value
        End Set
    End Property

    Private m_Status_Name As String
    Public Property Status_Name() As String
        Get
            Return m_Status_Name
        End Get
        Set(ByVal value As String)
            m_Status_Name = value
        End Set
    End Property

    Private m_Status As String
    Public Property Status() As String
        Get
            Return m_Status
        End Get
        Set(ByVal value As String)
            m_Status = value
        End Set
    End Property

    Private m_Date As String
    Public Property Entry_Date() As String
        Get
            Return m_Date
        End Get
        Set(ByVal value As String)
            m_Date = value
        End Set
    End Property
    Private m_Enter_By As String
    Public Property Enter_By() As String
        Get
            Return m_Enter_By
        End Get
        Set(ByVal value As String)
            m_Enter_By = value
        End Set
    End Property
    Private m_Approved_By As String
    Public Property Approved_By() As String
        Get
            Return m_Approved_By
        End Get
        Set(ByVal value As String)
            m_Approved_By = value
        End Set
    End Property
    Private m_Qty As String
    Public Property Qty() As String
        Get
            Return m_Qty
        End Get
        Set(ByVal value As String)
            m_Qty = value
        End Set
    End Property
    Private m_Rate As String
    Public Property Rate() As String
        Get
            Return m_Rate
        End Get
        Set(ByVal value As String)
            m_Rate = value
        End Set
    End Property
    Private m_Parent_Build_Up As String
    Public Property Parent_Build_Up() As String
        Get
            Return m_Parent_Build_Up
        End Get
        Set(ByVal value As String)
            m_Parent_Build_Up = value
        End Set
    End Property
    Private m_Remark As String
    Public Property Remark() As String
        Get
            Return m_Remark
        End Get
        Set(ByVal value As String)
            m_Remark = value
        End Set
    End Property

    Private m_Trans_Type As String
    Public Property Trans_Type() As String
        Get
            Return m_Trans_Type
        End Get
        Set(ByVal value As String)
            m_Trans_Type = value
        End Set
    End Property

    Private _ValidTill_Date As String
    Public Property ValidTill_Date() As String
        Get
            Return _ValidTill_Date
        End Get
        Set(ByVal value As String)
            _ValidTill_Date = value
        End Set
    End Property


End Class
