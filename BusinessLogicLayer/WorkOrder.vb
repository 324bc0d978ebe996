' Plain data holder for a work order line, with one private field behind each read-write property
' and no validation or logic. It links a work order number and serial number to a task, a labour
' number and a tree id, together with date, quantity, conversion factor, contractor, status and
' name. Unset values keep the language defaults: 0 for numbers, Nothing for strings and
' Date.MinValue for the date.
Imports System.Data.SqlClient
Imports HighriseEntityFramework
Imports DataAccessLayer

Public Class WorkOrder
    Private _WONo As Integer
    Private _WODetailDate As Date
    ''' <summary>
    ''' Held as Double, unlike the Decimal rates in the business classes, so mixing the two needs an
    ''' explicit conversion.
    ''' </summary>
    Private _Quantity As Double
    Private _ContractorName As String
    Private _WOSRNo As Integer
    ''' <summary>
    ''' Any value is accepted, including 0, so code that divides by this factor must check it first.
    ''' </summary>
    Private _ConversionFactor As Double
    ''' <summary>
    ''' Free text with no fixed set of allowed values enforced here.
    ''' </summary>
    Private _WOStatus As String
    Private _WorkOrderName As String
    Private _TaskNo As Integer
    Private _LabourNo As Integer
    ''' <summary>
    ''' A string key, unlike the integer task and labour numbers, and it stays Nothing until
    ''' assigned.
    ''' </summary>
    Private _TreeID As String

    ''' <summary>
    ''' Each property below only reads or writes its field, so setting one never changes another.
    ''' </summary>
    Public Property WONo() As Integer
        Get
            Return _WONo
        End Get
        Set(ByVal value As Integer)
            _WONo = value
        End Set
    End Property
    Public Property WODetailDate() As Date
        Get
            Return _WODetailDate
        End Get
        Set(ByVal value As Date)
            _WODetailDate = value
        End Set
    End Property
    Public Property Quantity() As Double
        Get
            Return _Quantity
        End Get
        Set(ByVal value As Double)
            _Quantity = value
        End Set
    End Property

    Public Property ContractorName() As String
        Get
            Return _ContractorName
        End Get
        Set(ByVal value As String)
            _ContractorName = value
        End Set
    End Property
    Public Property WOSRNo() As Integer
        Get
            Return _WOSRNo
        End Get
        Set(ByVal value As Integer)
            _WOSRNo = value
        End Set
    End Property
    Public Property ConversionFactor() As Double
        Get
            Return _ConversionFactor
        End Get
        Set(ByVal value As Double)
            _ConversionFactor = value
        End Set
    End Property
    Public Property WOStatus() As String
        Get
            Return _WOStatus
        End Get
        Set(ByVal value As String)
            _WOStatus = value
        End Set
    End Property
    Public Property WorkOrderName() As String
        Get
            Return _WorkOrderName
        End Get
        Set(ByVal value As String)
            _WorkOrderName = value
        End Set
    End Property
    Public Property TaskNo() As Integer
        Get
            Return _TaskNo
        End Get
        Set(ByVal value As Integer)
            _TaskNo = value
        End Set
    End Property
    Public Property LabourNo() As Integer
        Get
            Return _LabourNo
        End Get
        Set(ByVal value As Integer)
            _LabourNo = value
        End Set
    End Property
    Public Property TreeID() As String
        Get
            Return _TreeID
        End Get
        Set(ByVal value As String)
            _TreeID = value
        End Set
    End Property

End Class
