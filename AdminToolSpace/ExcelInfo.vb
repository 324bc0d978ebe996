' Carries the state of one spreadsheet import: the column list, sheet names, parsed measurement
' rows in two row shapes, and the outcome flag, file path and message for the client. The nested
' classes are plain row types with no logic, and outside code sets and reads all values.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic

Public Class ExcelInfo
  
    Public Property lstExcelColumns() As List(Of ExcelColumns)
    Public Property lstExcelSheets() As List(Of ExcelSheets)

    ''' <summary>
    ''' A list of lists, so rows can be grouped; the steel variant below uses the same nesting with
    ''' the steel row type.
    ''' </summary>
    Public Property lstExcelData() As List(Of List(Of MeasurmentList))
    Public Property lstExcelData_steel() As List(Of List(Of MeasurmentList_Steel))


    Private _isSucess As Boolean
    Private _File_Path As String
    Private _ClientMessage As String

    Public Property Task_no() As Integer
    Public Property UserName() As String
    Public Property CompName() As String
    ''' <summary>
    ''' TaskMB_Id is a String here but an Integer on MeasurmentList, so copying it between them
    ''' needs a conversion.
    ''' </summary>
    Public Property TaskMB_Id() As String

    ''' <summary>
    ''' These three properties use explicit backing fields but behave the same as the
    ''' auto-implemented ones.
    ''' </summary>
    Public Property IsSucess() As Boolean
        Get
            Return Me._isSucess
        End Get
        Set(ByVal value As Boolean)
            Me._isSucess = value
        End Set
    End Property
    Public Property File_Path() As String
        Get
            Return Me._File_Path
        End Get
        Set(ByVal value As String)
            Me._File_Path = value
        End Set
    End Property
    Public Property ClientMessage() As String
        Get
            Return Me._ClientMessage
        End Get
        Set(ByVal value As String)
            Me._ClientMessage = value
        End Set
    End Property

    Public Class ExcelColumns

        Public Property Required_Column() As String

        Public Property WorkSheet_Column() As String

        Public Property Status() As Integer

        Public Property tblFlag() As String

    End Class

    Public Class ExcelSheets
        Public Property Sheet_Name() As String
    End Class

    Public Class MeasurmentList
        Public Property TaskMB_Id() As Integer
        Public Property Description() As String

        ''' <summary>
        ''' Dimensions and quantity are Decimal, which keeps exact base-10 values when they are
        ''' summed.
        ''' </summary>
        Public Property Number() As Decimal

        Public Property Length() As Decimal

        Public Property Breadth() As Decimal

        Public Property Depth() As Decimal

        Public Property Qty() As Decimal

        Public Property Remark() As String
        Public Property ChainageFrom() As String
        Public Property ChainageTo() As String
        Public Property Side() As String
    End Class
    ''' <summary>
    ''' Has the same dimension fields as MeasurmentList, plus material identity and weight figures,
    ''' but no task id, chainage or side.
    ''' </summary>
    Public Class MeasurmentList_Steel
        Public Property Material_Id() As Integer
        Public Property Material_Name() As String
        Public Property Description() As String

        Public Property Number() As Decimal

        Public Property Length() As Decimal

        Public Property Breadth() As Decimal

        Public Property Depth() As Decimal

        Public Property Qty() As Decimal

        Public Property Remark() As String

        Public Property Wt_Per_Mtr() As Decimal
        Public Property Total_Weight_in_Kg() As Decimal
    End Class


End Class
