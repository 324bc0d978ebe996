''' <summary>
''' Carries one budget transaction against a task. It holds transaction and task ids, budget type,
''' amount, remark, UserName and CompName, a reference type and id, a transaction type and a
''' valid-till value. Each member is a direct property over a private field, and nothing is computed
''' or validated.
''' </summary>
Public Class WBSBudget

    Private _WBTran_Id As Integer
    Public Property WBTran_Id() As Integer
        Get
            Return _WBTran_Id
        End Get
        Set(ByVal value As Integer)
            _WBTran_Id = value
        End Set
    End Property

    Private _TaskNo As Integer
    Public Property TaskNo() As Integer
        Get
            Return _TaskNo
        End Get
        Set(ByVal value As Integer)
            _TaskNo = value
        End Set
    End Property


    Private _Budget_Type As Integer
    Public Property Budget_Type() As Integer
        Get
            Return _Budget_Type
        End Get
        Set(ByVal value As Integer)
            _Budget_Type = value
        End Set
    End Property

    ''' <summary>
    ''' BudgAmount is a Decimal, so amounts add without binary rounding; it defaults to 0D and may
    ''' be negative.
    ''' </summary>
    Private _BudgAmount As Decimal
    Public Property BudgAmount() As Decimal
        Get
            Return _BudgAmount
        End Get
        Set(ByVal value As Decimal)
            _BudgAmount = value
        End Set
    End Property

    Private _Remark As String
    Public Property Remark() As String
        Get
            Return _Remark
        End Get
        Set(ByVal value As String)
            _Remark = value
        End Set
    End Property

    Private _UserName As String
    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property

    Private _CompName As String
    Public Property CompName() As String
        Get
            Return _CompName
        End Get
        Set(ByVal value As String)
            _CompName = value
        End Set
    End Property

    ''' <summary>
    ''' Ref_Type and Ref_Id are Strings here, while ManualQualityCheck holds a pair with the same
    ''' names as Integers; moving values between them needs explicit conversion, and a non-numeric
    ''' string fails to convert to Integer.
    ''' </summary>
    Private _Ref_Type As String
    Public Property Ref_Type() As String
        Get
            Return _Ref_Type
        End Get
        Set(ByVal value As String)
            _Ref_Type = value
        End Set
    End Property

    Private _Ref_Id As String
    Public Property Ref_Id() As String
        Get
            Return _Ref_Id
        End Get
        Set(ByVal value As String)
            _Ref_Id = value
        End Set
    End Property

    ''' <summary>
    ''' Trans_Type is free text, and no set of allowed values is enforced.
    ''' </summary>
    Private _Trans_Type As String
    Public Property Trans_Type() As String
        Get
            Return _Trans_Type
        End Get
        Set(ByVal value As String)
            _Trans_Type = value
        End Set
    End Property

    ''' <summary>
    ''' ValidTill_Date is a String, not a Date, so comparing two values compares text, not dates,
    ''' unless callers parse them first.
    ''' </summary>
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
