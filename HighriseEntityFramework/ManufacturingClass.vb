''' <summary>
''' Defines the reply types and rows used for material and task data. Manufacturing carries a
''' success value, a message, a text Data payload and a record count, and MaterialList and
''' MaterialGridData inherit those and add a list of Material or MaterialGrid rows. SearchResult
''' groups task rows with four lookup lists of groups, categories, units and stores, each a small
''' id-and-name class, while material_Details keeps category, rate and unit as strings. Every list
''' is Nothing until a caller assigns it, and no type here computes, validates or links values.
''' </summary>
Public Class Manufacturing


    ''' <summary>
    ''' IsSuccess is a String here, unlike the Boolean of the same name in ExportExcelResponse.
    ''' Callers compare text rather than test a flag, and must agree on the exact value used.
    ''' </summary>
    Private _IsSuccess As String
    Public Property IsSuccess() As String
        Get
            Return _IsSuccess
        End Get
        Set(ByVal value As String)
            _IsSuccess = value
        End Set
    End Property
    Private _ClientMessage As String
    Public Property ClientMessage() As String
        Get
            Return _ClientMessage
        End Get
        Set(ByVal value As String)
            _ClientMessage = value
        End Set
    End Property
    ''' <summary>
    ''' Data holds a single string payload; this class does not fix its format.
    ''' </summary>
    Private _Data As String
    Public Property Data() As String
        Get
            Return _Data
        End Get
        Set(ByVal value As String)
            _Data = value
        End Set
    End Property
    ''' <summary>
    ''' TotalRecordCount is set independently of any list, so it can differ from the number of rows
    ''' in a derived class's lstmaterial.
    ''' </summary>
    Private _TotalRecordCount As Integer
    Public Property TotalRecordCount() As Integer
        Get
            Return _TotalRecordCount
        End Get
        Set(ByVal value As Integer)
            _TotalRecordCount = value
        End Set
    End Property

End Class
Public Class MaterialList
    Inherits Manufacturing
    ''' <summary>
    ''' Auto-property with no initializer, so it is Nothing on a new MaterialList. MaterialGridData
    ''' uses the same property name for MaterialGrid rows, so code handling both must check which
    ''' type it has.
    ''' </summary>
    Public Property lstmaterial As List(Of Material)

End Class
Public Class material_Details
    ''' <summary>
    ''' Every field of material_Details is a String, including txtRate. The rate must be parsed
    ''' before arithmetic, and category and unit must be converted before matching the Integer ids
    ''' in DDl_MatCat_Data and DDl_MatUnit_Data.
    ''' </summary>
    Private _ddlmaterialcategory As String
    Public Property ddlmaterialcategory() As String
        Get
            Return _ddlmaterialcategory
        End Get
        Set(ByVal value As String)
            _ddlmaterialcategory = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal.Parse throws on Nothing or an empty string, so test txtRate first or use
    ''' Decimal.TryParse.
    ''' </summary>
    Private _txtRate As String
    Public Property txtRate() As String
        Get
            Return _txtRate
        End Get
        Set(ByVal value As String)
            _txtRate = value
        End Set
    End Property

    Private _ddlunit As String
    Public Property ddlunit() As String
        Get
            Return _ddlunit
        End Get
        Set(ByVal value As String)
            _ddlunit = value
        End Set
    End Property
End Class
Public Class MaterialGridData
    Inherits Manufacturing
    ''' <summary>
    ''' Nothing on a new MaterialGridData until assigned.
    ''' </summary>
    Public Property lstmaterial As List(Of MaterialGrid)

End Class
Public Class MaterialGrid
    Private _Material_No As Integer
    Public Property Material_No() As Integer
        Get
            Return _Material_No
        End Get
        Set(ByVal value As Integer)
            _Material_No = value
        End Set
    End Property

    Private _Mat_Name As String
    Public Property Mat_Name() As String
        Get
            Return _Mat_Name
        End Get
        Set(ByVal value As String)
            _Mat_Name = value
        End Set
    End Property
    ''' <summary>
    ''' Qty and Rate are Decimal, and MaterialGrid holds no total. A line total, for example Qty 4
    ''' times Rate 12.5 giving 50, has to be computed from the two.
    ''' </summary>
    Private _Qty As Decimal
    Public Property Qty() As Decimal
        Get
            Return _Qty
        End Get
        Set(ByVal value As Decimal)
            _Qty = value
        End Set
    End Property
    Private _Rate As Decimal
    Public Property Rate() As Decimal
        Get
            Return _Rate
        End Get
        Set(ByVal value As Decimal)
            _Rate = value
        End Set
    End Property
    ''' <summary>
    ''' Unit_Name and MCat_Name carry names, not the Integer ids held in DDl_MatUnit_Data or
    ''' DDl_MatCat_Data.
    ''' </summary>
    Private _Unit_Name As String
    Public Property Unit_Name() As String
        Get
            Return _Unit_Name
        End Get
        Set(ByVal value As String)
            _Unit_Name = value
        End Set
    End Property
    Private _MCat_Name As String
    Public Property MCat_Name() As String
        Get
            Return _MCat_Name
        End Get
        Set(ByVal value As String)
            _MCat_Name = value
        End Set
    End Property

End Class
Public Class Task_Details
    Private _TaskNo As Integer
    Public Property TaskNo() As Integer
        Get
            Return _TaskNo
        End Get
        Set(ByVal value As Integer)
            _TaskNo = value
        End Set
    End Property
    Private _TaskNm As String
    Public Property TaskNm() As String
        Get
            Return _TaskNm
        End Get
        Set(ByVal value As String)
            _TaskNm = value
        End Set
    End Property
    ''' <summary>
    ''' Visual Basic ignores case, so TreeId and TreeID elsewhere are the same name in code, but
    ''' Tree_Id differs from both by its underscore.
    ''' </summary>
    Private _Tree_Id As String
    Public Property Tree_Id() As String
        Get
            Return _Tree_Id
        End Get
        Set(ByVal value As String)
            _Tree_Id = value
        End Set
    End Property
    Private _Item_No As Integer
    Public Property Item_No() As Integer
        Get
            Return _Item_No
        End Get
        Set(ByVal value As Integer)
            _Item_No = value
        End Set
    End Property
    Private _Item_Name As String
    Public Property Item_Name() As String
        Get
            Return _Item_Name
        End Get
        Set(ByVal value As String)
            _Item_Name = value
        End Set
    End Property
    ''' <summary>
    ''' Item_Type is free text, and no set of allowed values is checked here.
    ''' </summary>
    Private _Item_Type As String
    Public Property Item_Type() As String
        Get
            Return _Item_Type
        End Get
        Set(ByVal value As String)
            _Item_Type = value
        End Set
    End Property
    Private _Qty_Required As Decimal
    Public Property Qty_Required() As Decimal
        Get
            Return _Qty_Required
        End Get
        Set(ByVal value As Decimal)
            _Qty_Required = value
        End Set
    End Property
    Private _Price_Expected As Decimal
    Public Property Price_Expected() As Decimal
        Get
            Return _Price_Expected
        End Get
        Set(ByVal value As Decimal)
            _Price_Expected = value
        End Set
    End Property
    ''' <summary>
    ''' Amount is stored, not computed. Setting Qty_Required to 3 and Price_Expected to 2.5 leaves
    ''' Amount at 0 until it is assigned, so code that changes either input sets Amount too.
    ''' </summary>
    Private _Amount As Decimal
    Public Property Amount() As Decimal
        Get
            Return _Amount
        End Get
        Set(ByVal value As Decimal)
            _Amount = value
        End Set
    End Property

End Class
Public Class DDl_MatUnit_Data
    Private _Unit_No As Integer
    Public Property Unit_No() As Integer
        Get
            Return _Unit_No
        End Get
        Set(ByVal value As Integer)
            _Unit_No = value
        End Set
    End Property
    Private _Unit_Name As String
    Public Property Unit_Name() As String
        Get
            Return _Unit_Name
        End Get
        Set(ByVal value As String)
            _Unit_Name = value
        End Set
    End Property
End Class

Public Class DDl_MatStore_Data
    Private _Storeid As Integer
    Public Property Storeid() As Integer
        Get
            Return _Storeid
        End Get
        Set(ByVal value As Integer)
            _Storeid = value
        End Set
    End Property
    Private _StoreName As String
    Public Property StoreName() As String
        Get
            Return _StoreName
        End Get
        Set(ByVal value As String)
            _StoreName = value
        End Set
    End Property
End Class
Public Class DDl_MatCat_Data
    Private _MCat_Id As Integer
    Public Property MCat_Id() As Integer
        Get
            Return _MCat_Id
        End Get
        Set(ByVal value As Integer)
            _MCat_Id = value
        End Set
    End Property
    Private _MCat_Name As String
    Public Property MCat_Name() As String
        Get
            Return _MCat_Name
        End Get
        Set(ByVal value As String)
            _MCat_Name = value
        End Set
    End Property
End Class
''' <summary>
''' Each list in SearchResult is set independently, so a caller may fill only some of them and must
''' test the rest for Nothing.
''' </summary>
Public Class SearchResult
    Private _lst_Task_Details As List(Of Task_Details)
    Public Property lst_Task_Details() As List(Of Task_Details)
        Get
            Return _lst_Task_Details
        End Get
        Set(ByVal value As List(Of Task_Details))
            _lst_Task_Details = value
        End Set
    End Property
    Private _lst_Mat_group As List(Of DDl_MatGroup_Data)
    Public Property lst_Mat_group() As List(Of DDl_MatGroup_Data)
        Get
            Return _lst_Mat_group
        End Get
        Set(ByVal value As List(Of DDl_MatGroup_Data))
            _lst_Mat_group = value
        End Set
    End Property
    Private _lst_Mat_category As List(Of DDl_MatCat_Data)
    Public Property lst_Mat_category() As List(Of DDl_MatCat_Data)
        Get
            Return _lst_Mat_category
        End Get
        Set(ByVal value As List(Of DDl_MatCat_Data))
            _lst_Mat_category = value
        End Set
    End Property
    Private _lst_Mat_unit As List(Of DDl_MatUnit_Data)
    Public Property lst_Mat_unit() As List(Of DDl_MatUnit_Data)
        Get
            Return _lst_Mat_unit
        End Get
        Set(ByVal value As List(Of DDl_MatUnit_Data))
            _lst_Mat_unit = value
        End Set
    End Property
    Private _lst_Mat_store As List(Of DDl_MatStore_Data)
    Public Property lst_Mat_store() As List(Of DDl_MatStore_Data)
        Get
            Return _lst_Mat_store
        End Get
        Set(ByVal value As List(Of DDl_MatStore_Data))
            _lst_Mat_store = value
        End Set
    End Property
End Class
''' <summary>
''' Material id and name pair, the rows of MaterialList.lstmaterial.
''' </summary>
Public Class Material
    ''' <summary>
    ''' Reads 0 until set, like the Material_No of MaterialGrid, with which this class shares both
    ''' of its property names.
    ''' </summary>
    Public Property Material_No As Integer
    Public Property Mat_Name As String
End Class
''' <summary>
''' Material group id and name pair, the rows of SearchResult.lst_Mat_group.
''' </summary>
Public Class DDl_MatGroup_Data
    ''' <summary>
    ''' MatGroup_No reads 0 and MatGroup_Name is Nothing until set.
    ''' </summary>
    Public Property MatGroup_No As Integer
    Public Property MatGroup_Name As String
End Class
