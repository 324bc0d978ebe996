' Forwards purchase order tax calculation and tax scheme name lookup to one TaxSchemeDL held by
' the instance.
Imports HighriseEntityFramework
Imports DataAccessLayer
Public Class TaxSchemeBL
    Dim objTaxSchemeDL As New DataAccessLayer.TaxSchemeDL

    ''' <summary>
    ''' Up to nine basic amounts are accepted; any left out default to zero and all nine are always
    ''' forwarded, so the data layer always receives the full set.
    ''' </summary>
    Public Function CalculatePOTax(intTaxSchemeId As Integer, decBasic0 As Decimal, Optional decBasic1 As Decimal = 0, Optional decBasic2 As Decimal = 0, Optional decBasic3 As Decimal = 0, Optional decBasic4 As Decimal = 0, Optional decBasic5 As Decimal = 0, Optional decBasic6 As Decimal = 0, Optional decBasic7 As Decimal = 0, Optional decBasic8 As Decimal = 0) As List(Of String)
        Return objTaxSchemeDL.CalculatePOTax(intTaxSchemeId, decBasic0, decBasic1, decBasic2, decBasic3, decBasic4, decBasic5, decBasic6, decBasic7, decBasic8)
    End Function
    Public Function GetTaxSchemeName(GUID As Integer)
        Return objTaxSchemeDL.GetTaxSchemeName(GUID)
    End Function
End Class
