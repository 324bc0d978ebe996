' Business layer over UpdateLibraryRateDL for material and labour library rates; every method
' creates its own DL object, so no state is shared between calls. The two paged loaders fetch a
' page of library items, work on a copy, and add LatestRate, LowestRate, HighestRate and
' SelectedRate columns. Each loader also adds an empty key column of the other kind and renames
' its name and price columns, so material and labour pages share one column layout. Per row,
' material rates are derived from price, discount, tax and conversion factor, while labour rates
' are read as stored. SelectedRate is then filled from a dropdown value. The remaining methods
' pass their arguments straight to the DL.
Imports DataAccessLayer
Imports System.Data

Public Class UpdateLibraryRateBL

    ''' <summary>
    ''' Returns the DL table unchanged; intLibType is only forwarded.
    ''' </summary>
    Public Function GetLabourMasterRate(ByVal intLibType As Integer) As DataTable
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        Return objUpdateLibraryRateDL.GetLabourMasterRate(intLibType)
    End Function

    Public Function GetMaterialMasterRate(ByVal intLibType As Integer) As DataTable
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        Return objUpdateLibraryRateDL.GetMaterialMasterRate(intLibType)
    End Function

    ''' <summary>
    ''' Paging uses only strTreeId, intpageindex and intpagesize, while the date range and intRMId
    ''' feed the per-row rate lookups. intddlVal picks SelectedRate: 2 latest, 3 lowest, 4 highest,
    ''' 1 or any other non-zero value 0, and 0 leaves it DBNull.
    ''' </summary>
    Public Function GetMaterialLibraryRate(ByVal strTreeId As String, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer, ByVal intddlVal As Integer, ByVal intpageindex As Integer, ByVal intpagesize As Integer) As DataSet


        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        Dim dsMaterialLibraryRate = New DataSet()
        dsMaterialLibraryRate = objUpdateLibraryRateDL.GetMaterialLibraryRate(strTreeId, intpageindex, intpagesize)

        ' Copy duplicates both schema and rows, so the extra columns and renames below do not
        ' touch the set the DL returned.
        Dim dsRates = dsMaterialLibraryRate.Copy()
        dsRates.Tables(0).Columns.Add(New DataColumn("LatestRate", Type.GetType("System.Decimal")))
        dsRates.Tables(0).Columns.Add(New DataColumn("LowestRate", Type.GetType("System.Decimal")))
        dsRates.Tables(0).Columns.Add(New DataColumn("HighestRate", Type.GetType("System.Decimal")))
        dsRates.Tables(0).Columns.Add(New DataColumn("SelectedRate", Type.GetType("System.Decimal")))

        ' Labour_No stays DBNull for material rows; it exists only so this table has the same
        ' columns as the labour page, which adds Material_No instead.
        dsRates.Tables(0).Columns.Add(New DataColumn("Labour_No", Type.GetType("System.Int32")))
        dsRates.AcceptChanges()

        ' The DL result must contain material_name and price columns, because a missing name makes
        ' Columns(...) return Nothing and the rename then throws.
        dsRates.Tables(0).Columns("material_name").ColumnName = "MaterialLabourName"
        dsRates.Tables(0).Columns("price").ColumnName = "LibraryRate"

        ' Each row costs three rate queries, with type 1 for latest, 2 for lowest and 3 for
        ' highest, plus a tax query when a rate is found. A page of 20 rows therefore makes up to
        ' 120 DL calls.
        For Each row In dsRates.Tables(0).Rows
            row("LatestRate") = GetMaterialRate(row("Material_No"), 1, dtFromDate, dtToDate, intRMId)
            row("LowestRate") = GetMaterialRate(row("Material_No"), 2, dtFromDate, dtToDate, intRMId)
            row("HighestRate") = GetMaterialRate(row("Material_No"), 3, dtFromDate, dtToDate, intRMId)
        Next
        dsRates.AcceptChanges()

        ''''''''''''''''' get selected rate '''''''

        If (intddlVal <> 0) Then

            For Each sdr As DataRow In dsRates.Tables(0).Rows
                Select Case intddlVal
                    Case 1
                        sdr("SelectedRate") = 0
                    Case 2
                        sdr("SelectedRate") = sdr("LatestRate")
                    Case 3
                        sdr("SelectedRate") = sdr("LowestRate")
                    Case 4
                        sdr("SelectedRate") = sdr("HighestRate")
                    Case Else
                        sdr("SelectedRate") = 0

                End Select
            Next

        End If
        dsRates.AcceptChanges()
        Return dsRates
    End Function

    ''' <summary>
    ''' This single-argument overload never calls the DL and always returns a new table with no
    ''' columns or rows.
    ''' </summary>
    Public Function GetLabourLibraryRate(ByVal strTreeId As String) As DataTable
        Dim dtLabourLibraryRate As New DataTable()
        Return dtLabourLibraryRate
    End Function

    ''' <summary>
    ''' Reads only the first row of the DL result, and returns 0 when there is no row or Rmdetail_id
    ''' is DBNull. Otherwise the discount percentage is taken off Net_Rate, the tax amount is added,
    ''' and the sum is divided by conversion_factor. Example: rate 200, discount 10 and tax 18 give
    ''' 200 - 20 + 18 = 198, and a factor of 4 gives 49.5. A factor of 0 throws
    ''' DivideByZeroException, because the division is done in Decimal.
    ''' </summary>
    Private Function GetMaterialRate(ByVal intMaterialNo As Integer, ByVal intType As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer) As Decimal
        Dim dblNetRate, dblDiscount, dblTax, dblConversion_Factor, dblRate As Decimal
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()

        Dim dt As New DataTable()
        dt = objUpdateLibraryRateDL.GetRateMaterialMasterDetails(intMaterialNo, intType, dtFromDate, dtToDate, intRMId)
        If (dt.Rows.Count > 0) Then
            If (IsDBNull(dt.Rows(0).Item("Rmdetail_id"))) Then
                dblNetRate = 0
            Else
                dblDiscount = dt.Rows(0).Item("Discount")
                dblRate = dt.Rows(0).Item("Net_Rate")
                dblConversion_Factor = dt.Rows(0).Item("conversion_factor")
                ' Tax is looked up by the row's Rmdetail_id with a second argument of 0, and is
                ' added as an amount, not as a percentage.
                dblTax = Convert.ToDecimal(objUpdateLibraryRateDL.CalculateMaterialRateTax(dt.Rows(0).Item("Rmdetail_id"), 0))
                ' Math.Round on a Decimal rounds halves to even by default, so 12.345 becomes
                ' 12.34.
                dblNetRate = Math.Round(((dblRate - ((dblRate * dblDiscount) / 100)) + dblTax) / dblConversion_Factor, 2)
            End If
        Else
            dblNetRate = 0
        End If
        Return dblNetRate

    End Function

    ''' <summary>
    ''' Works like the material loader, but the DL page must contain Labour_name, Labour_Rate and
    ''' Labour_No, and each rate comes from its own helper instead of a type code.
    ''' </summary>
    Public Function GetLabourLibraryRate(ByVal strTreeId As String, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer, ByVal intddlVal As Integer, ByVal intpageindex As Integer, ByVal intpagesize As Integer) As DataSet

        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        Dim dsLabourLibraryRate As DataSet
        dsLabourLibraryRate = objUpdateLibraryRateDL.GetLabourLibraryRate(strTreeId, intpageindex, intpagesize)

        Dim dsRates = dsLabourLibraryRate.Copy()
        dsRates.Tables(0).Columns.Add(New DataColumn("LatestRate", Type.GetType("System.Decimal")))
        dsRates.Tables(0).Columns.Add(New DataColumn("LowestRate", Type.GetType("System.Decimal")))
        dsRates.Tables(0).Columns.Add(New DataColumn("HighestRate", Type.GetType("System.Decimal")))
        dsRates.Tables(0).Columns.Add(New DataColumn("SelectedRate", Type.GetType("System.Decimal")))

        ' Material_No stays DBNull for labour rows and keeps the column layout equal to the
        ' material page.
        dsRates.Tables(0).Columns.Add(New DataColumn("Material_No", Type.GetType("System.Int32")))
        dsRates.Tables(0).AcceptChanges()

        dsRates.Tables(0).Columns("Labour_name").ColumnName = "MaterialLabourName"
        dsRates.Tables(0).Columns("Labour_Rate").ColumnName = "LibraryRate"

        ' Each row costs three DL queries, one each for the latest, lowest and highest labour rate
        ' within the date range and intRMId.
        For Each row In dsRates.Tables(0).Rows
            row("LatestRate") = GetLabourLatestRate(row("Labour_No"), dtFromDate, dtToDate, intRMId)
            row("LowestRate") = GetLabourLowestRate(row("Labour_No"), dtFromDate, dtToDate, intRMId)
            row("HighestRate") = GetLabourHighestRate(row("Labour_No"), dtFromDate, dtToDate, intRMId)
        Next
        dsRates.Tables(0).AcceptChanges()

        ''''''''''''''''' get selected rate '''''''

        If (intddlVal <> 0) Then

            For Each sdr As DataRow In dsRates.Tables(0).Rows
                Select Case intddlVal
                    Case 1
                        sdr("SelectedRate") = 0
                    Case 2
                        sdr("SelectedRate") = sdr("LatestRate")
                    Case 3
                        sdr("SelectedRate") = sdr("LowestRate")
                    Case 4
                        sdr("SelectedRate") = sdr("HighestRate")
                    Case Else
                        sdr("SelectedRate") = 0

                End Select
            Next

        End If
        dsRates.AcceptChanges()
        Return dsRates

    End Function

    ''' <summary>
    ''' Returns Net_Rate from the first result row as stored, with no discount, tax or conversion
    ''' applied. Both an empty result and a DBNull rate give 0.
    ''' </summary>
    Private Function GetLabourLatestRate(ByVal intLabourNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer) As Decimal

        Dim dblLatrate As Decimal
        Dim dt As DataTable
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        dt = objUpdateLibraryRateDL.GetLatestLabourRate(intLabourNo, dtFromDate, dtToDate, intRMId)
        If (dt.Rows.Count > 0) Then
            If (IsDBNull(dt.Rows(0).Item("Net_Rate"))) Then
                dblLatrate = 0
            Else
                dblLatrate = dt.Rows(0).Item("Net_Rate")
            End If
        Else
            dblLatrate = 0
        End If
        Return dblLatrate

    End Function

    ''' <summary>
    ''' Same first-row rule as the latest rate, but it reads from the DL's lowest-rate query, so 0
    ''' also stands for "no rate found".
    ''' </summary>
    Private Function GetLabourLowestRate(ByVal intLabourNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer) As Decimal
        Dim dblLowestrate As Decimal
        Dim dt As DataTable
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        dt = objUpdateLibraryRateDL.GetLowestLabourRate(intLabourNo, dtFromDate, dtToDate, intRMId)
        If (dt.Rows.Count > 0) Then
            If (IsDBNull(dt.Rows(0).Item("Net_Rate"))) Then
                dblLowestrate = 0
            Else
                dblLowestrate = dt.Rows(0).Item("Net_Rate")
            End If
        Else
            dblLowestrate = 0
        End If
        Return dblLowestrate
    End Function

    ''' <summary>
    ''' Same first-row rule again, reading from the highest-rate query. A missing row and a DBNull
    ''' Net_Rate both give 0.
    ''' </summary>
    Private Function GetLabourHighestRate(ByVal intLabourNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer) As Decimal
        Dim dblHighestrate As Decimal
        Dim dt As DataTable
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        dt = objUpdateLibraryRateDL.GetHighestLabourRate(intLabourNo, dtFromDate, dtToDate, intRMId)
        If (dt.Rows.Count > 0) Then
            If (IsDBNull(dt.Rows(0).Item("Net_Rate"))) Then
                dblHighestrate = 0
            Else
                dblHighestrate = dt.Rows(0).Item("Net_Rate")
            End If
        Else
            dblHighestrate = 0
        End If
        Return dblHighestrate
    End Function

    ''' <summary>
    ''' Returns whatever integer the DL update yields, and checks nothing about the rate or labour
    ''' number first.
    ''' </summary>
    Public Function UpdateLabourRateMaster(ByVal decLabourRate As Decimal, ByVal intLabourNo As Integer) As Integer
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        Return objUpdateLibraryRateDL.UpdateLabourRateMaster(decLabourRate, intLabourNo)
    End Function

    Public Function UpdateMaterialRateMaster(ByVal decMaterialRate As Decimal, ByVal intMaterialNo As Integer) As Integer
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        Return objUpdateLibraryRateDL.UpdateMaterialRateMaster(decMaterialRate, intMaterialNo)
    End Function

    ''' <summary>
    ''' Forwards User_Name and Comp_Name unchanged to the DL delete and returns its integer result.
    ''' </summary>
    Public Function MatLabLibRateDelete(ByVal User_Name As String, ByVal Comp_Name As String) As Integer
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        Return objUpdateLibraryRateDL.MatLabLibRateDelete(User_Name, Comp_Name)

    End Function

    ''' <summary>
    ''' The ArrayList is passed as it is, so the layout of its items is whatever the DL insert
    ''' expects.
    ''' </summary>
    Public Function MatLabLibRateInsert(ByVal arrList As ArrayList) As Integer
        Dim objUpdateLibraryRateDL As New UpdateLibraryRateDL()
        Return objUpdateLibraryRateDL.MatLabLibRateInsert(arrList)

    End Function

End Class
