' Stands in for the interop Workbook, Sheets and Worksheet: an EPPlus package with one sheet,
' "Sheet1", as a new Excel workbook has. SaveAs and Save write the package to the file (xlsx content).
Imports System.IO
Imports OfficeOpenXml

Public Class Workbook

    Private ReadOnly mobjPackage As New ExcelPackage
    Private ReadOnly mobjSheets As Sheets
    Friend ReadOnly Application As Application

    Friend Sub New(ByVal app As Application)
        Application = app
        mobjSheets = New Sheets
        mobjSheets.List.Add(New Worksheet(Me, mobjPackage.Workbook.Worksheets.Add("Sheet1")))
    End Sub

    Public ReadOnly Property Sheets() As Sheets
        Get
            Return mobjSheets
        End Get
    End Property

    Friend ReadOnly Property ActiveSheet() As Worksheet
        Get
            Return mobjSheets.List(0)
        End Get
    End Property

    Public Sub SaveAs(ByVal Filename As Object, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange, Optional ByVal ConflictResolution As Object = Nothing, Optional ByVal AddToMru As Object = Nothing, Optional ByVal TextCodepage As Object = Nothing, Optional ByVal TextVisualLayout As Object = Nothing, Optional ByVal Local As Object = Nothing)
        mobjPackage.SaveAs(New FileInfo(CStr(Filename)))
    End Sub

    Public Sub Save()
        mobjPackage.Save()
    End Sub

    ' Nothing in these workbooks comes from outside data, so there is nothing to refresh.
    Public Sub RefreshAll()
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing)
        mobjPackage.Dispose()
        Application.Workbooks.OpenBooks.Remove(Me)
    End Sub

End Class

Public Class Sheets

    Friend ReadOnly List As New List(Of Worksheet)

    ' A number counts from 1; a name is matched without regard to case, as in Excel.
    Default Public ReadOnly Property Item(ByVal Index As Object) As Object
        Get
            If TypeOf Index Is String Then Return List.Find(Function(objSheet) String.Equals(objSheet.Sheet.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Return List(CInt(Index) - 1)
        End Get
    End Property

End Class

Public Class Worksheet

    Friend ReadOnly Book As Workbook
    Friend ReadOnly Sheet As ExcelWorksheet

    Friend Sub New(ByVal owner As Workbook, ByVal ws As ExcelWorksheet)
        Book = owner
        Sheet = ws
    End Sub

    Public ReadOnly Property Cells() As Range
        Get
            Return New Range(Me, 1, 1, ExcelPackage.MaxRows, ExcelPackage.MaxColumns)
        End Get
    End Property

    Public ReadOnly Property Rows() As Range
        Get
            Return Cells
        End Get
    End Property

    ' Each cell is an address such as "A1" or a Range; the result spans both.
    Friend Function GetRange(ByVal Cell1 As Object, ByVal Cell2 As Object) As Range
        Dim first As Range = ToRange(Cell1)
        Dim last As Range = If(Cell2 Is Nothing, first, ToRange(Cell2))
        Return New Range(Me, Math.Min(first.Row1, last.Row1), Math.Min(first.Col1, last.Col1), Math.Max(first.Row2, last.Row2), Math.Max(first.Col2, last.Col2))
    End Function

    Private Function ToRange(ByVal cell As Object) As Range
        If TypeOf cell Is Range Then Return CType(cell, Range)
        Dim address As New ExcelAddress(CStr(cell))
        Return New Range(Me, address.Start.Row, address.Start.Column, address.End.Row, address.End.Column)
    End Function

End Class
