Imports System.Data
Imports HighriseEntityFramework

Public Class TaxSchemeDL
    Private objSQLHelper As New SQLHelper

    Public Function CalculatePOTax(ByVal intTaxSchemeId As Integer, ByVal decBasic0 As Decimal, ByVal decBasic1 As Decimal, ByVal decBasic2 As Decimal, ByVal decBasic3 As Decimal, ByVal decBasic4 As Decimal,
                                   ByVal decBasic5 As Decimal, ByVal decBasic6 As Decimal, ByVal decBasic7 As Decimal, ByVal decBasic8 As Decimal) As List(Of String)
        Dim lstTax As New List(Of String)
        Dim dt As DataTable = objSQLHelper.ExecuteDataTable("SP_Web_TaxScheme_CalculatePOTax", SQLHelper.Param("@TaxSchemeId", intTaxSchemeId), SQLHelper.Param("@Basic0", decBasic0),
                                                            SQLHelper.Param("@Basic1", decBasic1), SQLHelper.Param("@Basic2", decBasic2), SQLHelper.Param("@Basic3", decBasic3),
                                                            SQLHelper.Param("@Basic4", decBasic4), SQLHelper.Param("@Basic5", decBasic5), SQLHelper.Param("@Basic6", decBasic6),
                                                            SQLHelper.Param("@Basic7", decBasic7), SQLHelper.Param("@Basic8", decBasic8))
        ' Only the first result row is read. An empty result gives an empty list rather than an
        ' error.
        If dt.Rows.Count > 0 Then
            ' Each column of that row becomes one string, in column order, so list positions
            ' follow the procedure's column order. A DBNull column becomes an empty string through
            ' ToString.
            For Each objValue As Object In dt.Rows(0).ItemArray
                lstTax.Add(objValue.ToString())
            Next
        End If
        Return lstTax
    End Function

    Public Function GetTaxSchemeName(ByVal GUID As Integer) As List(Of TaxScheme)
        Dim lstTaxScheme As New List(Of TaxScheme)
        Dim dt As DataTable = objSQLHelper.ExecuteDataTable("SP_Web_TaxScheme_GetTaxSchemeName", SQLHelper.Param("@GUID", GUID))
        ' Builds one TaxScheme per returned row, in row order. No rows gives an empty list.
        For Each dr As DataRow In dt.Rows
            Dim objTaxScheme As New TaxScheme
            ' The id takes the column value as stored, while the name is turned into a string, so
            ' a null name becomes empty.
            objTaxScheme.Tax_Scheme_Id = dr("Tax_Scheme_Id")
            objTaxScheme.Tax_Scheme_Name = dr("Tax_Scheme_Name").ToString()
            lstTaxScheme.Add(objTaxScheme)
        Next
        Return lstTaxScheme
    End Function
End Class
