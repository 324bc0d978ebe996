' Script-callable web service that asks TaxSchemeBL to compute a tax scheme's amounts on a base
' amount and returns their sum as a Decimal. The string results of the business call are held in a
' TaxSchemelist row before being converted and added.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.Web
Imports System.Collections.Generic
Imports BusinessLogicLayer
Imports System.Web.UI.WebControls


<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ScriptService()> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class TaxSchemeService
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    Public Function HelloWorld() As String
        Return "Hello World"
    End Function

    <WebMethod()>
    Public Function GetTaxSchemelist(ByVal TaxSchemeId As Integer, ByVal Amt As Decimal) As Decimal
        Dim lst As List(Of TaxSchemelist) = New List(Of TaxSchemelist)()
        Dim objTaxBL As New TaxSchemeBL()

        Dim lstTaxAmounts As List(Of String) = New List(Of String)()
        ' Only the scheme id and amount vary; the eight trailing arguments are always zero.
        lstTaxAmounts = objTaxBL.CalculatePOTax(TaxSchemeId, Amt, 0D, 0D, 0D, 0D, 0D, 0D, 0D, 0D)
        ' When the call returns Nothing, lst stays empty and lst(0) below throws
        ' ArgumentOutOfRangeException. A non-null list must hold at least eight entries.
        If lstTaxAmounts IsNot Nothing Then
            lst.Add(New TaxSchemelist() With {
                 .Tax1 = lstTaxAmounts(0),
                 .Tax2 = lstTaxAmounts(1),
                 .Tax3 = lstTaxAmounts(2),
                 .Tax4 = lstTaxAmounts(3),
                 .Tax5 = lstTaxAmounts(4),
                 .Tax6 = lstTaxAmounts(5),
                 .Tax7 = lstTaxAmounts(6),
                 .Tax8 = lstTaxAmounts(7)
            })
        End If

        ' Adds Tax1 through Tax7 only, so Tax8 is not part of the total. With amounts "18", "0",
        ' "0", "0", "0", "0", "0", "5", the method returns 18.
        Dim total = Convert.ToDecimal(lst(0).Tax1) + Convert.ToDecimal(lst(0).Tax2) + Convert.ToDecimal(lst(0).Tax3) + Convert.ToDecimal(lst(0).Tax4) + Convert.ToDecimal(lst(0).Tax5) + Convert.ToDecimal(lst(0).Tax6) + Convert.ToDecimal(lst(0).Tax7)
        Return total
    End Function

    ''' <summary>
    ''' Tax1 to Tax8 hold the business layer's amounts as strings, in list order.
    ''' </summary>
    Public Class TaxSchemelist
        Public Property Tax1 As String
        Public Property Tax2 As String
        Public Property Tax3 As String
        Public Property Tax4 As String
        Public Property Tax5 As String
        Public Property Tax6 As String
        Public Property Tax7 As String
        Public Property Tax8 As String
    End Class
End Class
