''' <summary>
''' Holds one material record as auto-implemented properties with no behavior, so any loading or
''' validation happens in whatever code fills it. The fields cover identity and classification
''' (LibraryNo, MaterialNo, TypeNo, MCat1Id through Mcat5Id, TreeId), units and ConversionFactor,
''' pricing and tax, and stock limits such as MaxStock, SafetyStock and ReorderStock. Money is split
''' across types: Price and TransportCharges are Decimal, while Price_Basic and Tax_Amt are Double.
''' LotControl, QACertRequired, InspectionRequired and IsHazardous are Strings, not Booleans, so
''' their allowed values depend on the code that fills them. UnitName, TaskNo and QuantityRequired
''' also sit on the same object.
''' </summary>
Public Class MaterialLibrary
    Public Property LibraryNo() As Integer
    Public Property MaterialNo() As Integer
    Public Property MaterialName() As String
    Public Property TypeNo() As Integer
    Public Property Librarychildpresent() As Integer
    Public Property UnitCommercial() As Integer
    Public Property UnitTechnical() As Integer
    Public Property ConversionFactor() As Double
    Public Property SeasonalMapping() As String
    Public Property Price() As Decimal
    Public Property TransportCharges() As Decimal
    Public Property SmallOrdQty() As Double
    Public Property PayPeriod() As Integer
    Public Property MCat1Id() As Integer
    Public Property MCat2Id() As Integer
    Public Property TreeId() As String
    Public Property MasterNo() As Integer
    Public Property MaterialStatus() As Integer
    Public Property MaterialRecordStatus() As Integer
    Public Property MaxIssueQty() As Double
    Public Property MaxStock() As Double
    Public Property SafetyStock() As Double
    Public Property ReorderStock() As Double
    Public Property InspectionLeadTime() As Integer
    Public Property DefaultStockingLoc() As Integer
    Public Property Mode() As Integer
    Public Property Price_Basic() As Double
    Public Property Tax_Scheme_Id() As Integer
    Public Property Tax_Amt() As Double
    Public Property Mcat3Id() As Integer
    Public Property Mcat4Id() As Integer
    Public Property Mcat5Id() As Integer
    Public Property MaterialLife() As Integer
    Public Property LotControl() As String
    Public Property CompetitiveBids() As Integer
    Public Property ReconciliationFreq() As Integer
    Public Property QACertRequired() As String
    Public Property InspectionRequired() As String
    Public Property QAProcedures() As Integer
    Public Property IsHazardous() As String
    Public Property UnitName() As String
    Public Property TaskNo() As Integer
    Public Property QuantityRequired() As Double
End Class
