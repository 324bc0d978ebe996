Option Strict On
Option Explicit On


Public Class Project
    Implements System.IDisposable

        Private _CompanyNo As Integer
        Private _LibraryNo As Integer
        Private _ProjectNo As Integer
        Private _ProjectName As String
        Private _ProjectShortName As String
        Private _IsBudgetLock As Integer
        Private _Address As String
        Private _Startdt As DateTime
        Private _EngineerInCharge As String
        Private _ScheduleType As String
    Private _ScheduleStatus As Integer
    Private _SalesacntNo As Integer
        Private _PurchaseacntNo As Integer
        Private _ExtrasalesacntNo As Integer
        Private _PriorityNo As Integer
        Private _Complete As Integer
        Private _Dayslag As Integer
        Private _LevelCount As Integer
        Private _Architect1 As String
        Private _Architect2 As String
        Private _Structural1 As String
        Private _Structural2 As String
        Private _LegalAdv As String
        Private _ProjStatus As Integer
        Private _CostCentreNo As Integer
        Private _Builtup As Integer
        Private _MPDPath As String
        Private _LegalAddress As String
        Private _SiteContactNo As String
        Private _PlotSpecification As String
        Private _JobNo As String
        Private _CSTNo As String
        Private _VATNo As String
        Private _ECCNo As String
        Private _BuiltupArea As Decimal
        Private _SaleableArea As Decimal
        Private _CarpetArea As Decimal
        Private _TDRArea As Decimal
        Private _ProjCatId1 As Integer
        Private _ProjCatId2 As Integer
        Private _PlotArea As Decimal
        Private _FSI As Decimal
        Private _ProjSanctionDate As DateTime
        Private _ProjSanctionNo As String
        Private _FinishDate As DateTime
        Private _LocationId As Integer
        Private _StateId As Integer
        Private _RERARegNo As String
        Private _RERARegDate As DateTime



    Public Property CompanyNo() As Integer
        Get
            Return Me._CompanyNo
        End Get
        Set(ByVal value As Integer)
            Me._CompanyNo = value
        End Set
    End Property


    Public Property LibraryNo() As Integer
        Get
            Return Me._LibraryNo
        End Get
        Set(ByVal value As Integer)
            Me._LibraryNo = value
        End Set
    End Property

    Public Property ProjectNo() As Integer
        Get
            Return Me._ProjectNo
        End Get
        Set(ByVal value As Integer)
            Me._ProjectNo = value
        End Set
    End Property
    Public Property ProjectName() As String
        Get
            Return Me._ProjectName
        End Get
        Set(ByVal value As String)
            Me._ProjectName = value
        End Set
    End Property

    Public Property ProjectShortName() As String
        Get
            Return Me._ProjectShortName
        End Get
        Set(ByVal value As String)
            Me._ProjectShortName = value
        End Set
    End Property

    Public Property IsBudgetLock() As Integer
        Get
            Return Me._IsBudgetLock
        End Get
        Set(ByVal value As Integer)
            Me._IsBudgetLock = value
        End Set
    End Property

    Public Property Address() As String
        Get
            Return Me._Address
        End Get
        Set(ByVal value As String)
            Me._Address = value
        End Set
    End Property


    Public Property Startdt() As DateTime
        Get
            Return Me._Startdt
        End Get
        Set(ByVal value As DateTime)
            Me._Startdt = value
        End Set
    End Property

    Public Property EngineerInCharge() As String
        Get
            Return Me._EngineerInCharge
        End Get
        Set(ByVal value As String)
            Me._EngineerInCharge = value
        End Set
    End Property

    Public Property ScheduleType() As String
        Get
            Return Me._ScheduleType
        End Get
        Set(ByVal value As String)
            Me._ScheduleType = value
        End Set
    End Property

    Public Property ScheduleStatus() As Integer
        Get
            Return Me._ScheduleStatus
        End Get
        Set(ByVal value As Integer)
            Me._ScheduleStatus = value
        End Set
    End Property

    Public Property SalesacntNo() As Integer
        Get
            Return Me._SalesacntNo
        End Get
        Set(ByVal value As Integer)
            Me._SalesacntNo = value
        End Set
    End Property

    Public Property PurchaseacntNo() As Integer
        Get
            Return Me._PurchaseacntNo
        End Get
        Set(ByVal value As Integer)
            Me._PurchaseacntNo = value
        End Set
    End Property

    Public Property ExtrasalesacntNo() As Integer
        Get
            Return Me._ExtrasalesacntNo
        End Get
        Set(ByVal value As Integer)
            Me._ExtrasalesacntNo = value
        End Set
    End Property

    Public Property PriorityNo() As Integer
        Get
            Return Me._PriorityNo
        End Get
        Set(ByVal value As Integer)
            Me._PriorityNo = value
        End Set
    End Property

    Public Property Complete() As Integer
        Get
            Return Me._Complete
        End Get
        Set(ByVal value As Integer)
            Me._Complete = value
        End Set
    End Property

    Public Property Dayslag() As Integer
        Get
            Return Me._Dayslag
        End Get
        Set(ByVal value As Integer)
            Me._Dayslag = value
        End Set
    End Property

    Public Property LevelCount() As Integer
        Get
            Return Me._LevelCount
        End Get
        Set(ByVal value As Integer)
            Me._LevelCount = value
        End Set
    End Property

    Public Property Architect1() As String
        Get
            Return Me._Architect1
        End Get
        Set(ByVal value As String)
            Me._Architect1 = value
        End Set
    End Property

    Public Property Architect2() As String
        Get
            Return Me._Architect2
        End Get
        Set(ByVal value As String)
            Me._Architect2 = value
        End Set
    End Property

    Public Property Structural1() As String
        Get
            Return Me._Structural1
        End Get
        Set(ByVal value As String)
            Me._Structural1 = value
        End Set
    End Property

    Public Property Structural2() As String
        Get
            Return Me._Structural2
        End Get
        Set(ByVal value As String)
            Me._Structural2 = value
        End Set
    End Property

    Public Property LegalAdv() As String
        Get
            Return Me._LegalAdv
        End Get
        Set(ByVal value As String)
            Me._LegalAdv = value
        End Set
    End Property

    Public Property ProjStatus() As Integer
        Get
            Return Me._ProjStatus
        End Get
        Set(ByVal value As Integer)
            Me._ProjStatus = value
        End Set
    End Property

    Public Property CostCentreNo() As Integer
        Get
            Return Me._CostCentreNo
        End Get
        Set(ByVal value As Integer)
            Me._CostCentreNo = value
        End Set
    End Property

    Public Property Builtup() As Integer
        Get
            Return Me._Builtup
        End Get
        Set(ByVal value As Integer)
            Me._Builtup = value
        End Set
    End Property

    Public Property MPDPath() As String
        Get
            Return Me._MPDPath
        End Get
        Set(ByVal value As String)
            Me._MPDPath = value
        End Set
    End Property

    Public Property LegalAddress() As String
        Get
            Return Me._LegalAddress
        End Get
        Set(ByVal value As String)
            Me._LegalAddress = value
        End Set
    End Property

    Public Property SiteContactNo() As String
        Get
            Return Me._SiteContactNo
        End Get
        Set(ByVal value As String)
            Me._SiteContactNo = value
        End Set
    End Property

    Public Property PlotSpecification() As String
        Get
            Return Me._PlotSpecification
        End Get
        Set(ByVal value As String)
            Me._PlotSpecification = value
        End Set
    End Property

    Public Property JobNo() As String
        Get
            Return Me._JobNo
        End Get
        Set(ByVal value As String)
            Me._JobNo = value
        End Set
    End Property

    Public Property CSTNo() As String
        Get
            Return Me._CSTNo
        End Get
        Set(ByVal value As String)
            Me._CSTNo = value
        End Set
    End Property

    Public Property VATNo() As String
        Get
            Return Me._VATNo
        End Get
        Set(ByVal value As String)
            Me._VATNo = value
        End Set
    End Property

    Public Property ECCNo() As String
        Get
            Return Me._ECCNo
        End Get
        Set(ByVal value As String)
            Me._ECCNo = value
        End Set
    End Property

    Public Property BuiltupArea() As Decimal
        Get
            Return Me._BuiltupArea
        End Get
        Set(ByVal value As Decimal)
            Me._BuiltupArea = value
        End Set
    End Property

    Public Property SaleableArea() As Decimal
        Get
            Return Me._SaleableArea
        End Get
        Set(ByVal value As Decimal)
            Me._SaleableArea = value
        End Set
    End Property


    Public Property CarpetArea() As Decimal
        Get
            Return Me._CarpetArea
        End Get
        Set(ByVal value As Decimal)
            Me._CarpetArea = value
        End Set
    End Property

    Public Property TDRArea() As Decimal
        Get
            Return Me._TDRArea
        End Get
        Set(ByVal value As Decimal)
            Me._TDRArea = value
        End Set
    End Property

    Public Property ProjCatId1() As Integer
        Get
            Return Me._ProjCatId1
        End Get
        Set(ByVal value As Integer)
            Me._ProjCatId1 = value
        End Set
    End Property

    Public Property ProjCatId2() As Integer
        Get
            Return Me._ProjCatId2
        End Get
        Set(ByVal value As Integer)
            Me._ProjCatId2 = value
        End Set
    End Property

    Public Property PlotArea() As Decimal
        Get
            Return Me._PlotArea
        End Get
        Set(ByVal value As Decimal)
            Me._PlotArea = value
        End Set
    End Property

    Public Property FSI() As Decimal
        Get
            Return Me._FSI
        End Get
        Set(ByVal value As Decimal)
            Me._FSI = value
        End Set
    End Property

    Public Property ProjSanctionDate() As DateTime
        Get
            Return Me._ProjSanctionDate
        End Get
        Set(ByVal value As DateTime)
            Me._ProjSanctionDate = value
        End Set
    End Property

    Public Property ProjSanctionNo() As String
        Get
            Return Me._ProjSanctionNo
        End Get
        Set(ByVal value As String)
            Me._ProjSanctionNo = value
        End Set
    End Property

    Public Property FinishDate() As DateTime
        Get
            Return Me._FinishDate
        End Get
        Set(ByVal value As DateTime)
            Me._FinishDate = value
        End Set
    End Property

    Public Property LocationId() As Integer
        Get
            Return Me._LocationId
        End Get
        Set(ByVal value As Integer)
            Me._LocationId = value
        End Set
    End Property

    Public Property StateId() As Integer
        Get
            Return Me._StateId
        End Get
        Set(ByVal value As Integer)
            Me._StateId = value
        End Set
    End Property

    Public Property RERARegNo() As String
        Get
            Return Me._RERARegNo
        End Get
        Set(ByVal value As String)
            Me._RERARegNo = value
        End Set
    End Property

    Public Property RERARegDate() As Date
        Get
            Return Me._RERARegDate
        End Get
        Set(ByVal value As Date)
            Me._RERARegDate = value
        End Set
    End Property

    Public Sub Dispose() Implements System.IDisposable.Dispose
    End Sub

End Class
