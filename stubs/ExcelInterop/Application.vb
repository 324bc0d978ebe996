' Stands in for Microsoft.Office.Interop.Excel's Application and ApplicationClass: no Excel runs;
' Workbooks.Add makes an EPPlus workbook, and Cells, Range and Selection work on the active one.
Public Class Application

    Private ReadOnly mobjWorkbooks As Workbooks

    Public Sub New()
        mobjWorkbooks = New Workbooks(Me)
    End Sub

    Public ReadOnly Property Workbooks() As Workbooks
        Get
            Return mobjWorkbooks
        End Get
    End Property

    Private mobjSelection As Object

    Public Property Selection() As Object
        Get
            Return mobjSelection
        End Get
        Friend Set(ByVal value As Object)
            mobjSelection = value
        End Set
    End Property

    Friend Property ActiveWorkbook() As Workbook

    Public ReadOnly Property Cells() As Range
        Get
            Return ActiveWorkbook.ActiveSheet.Cells
        End Get
    End Property

    Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
        Get
            Return ActiveWorkbook.ActiveSheet.GetRange(Cell1, Cell2)
        End Get
    End Property

    Public Sub Quit()
        ' Each book is closed without saving and without a prompt, whereas Excel's Quit asks about
        ' unsaved changes unless alerts are turned off.
        For Each book As Workbook In mobjWorkbooks.OpenBooks.ToArray()
            book.Close()
        Next
    End Sub

End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class Workbooks

    Private ReadOnly mobjApplication As Application
    Friend ReadOnly OpenBooks As New List(Of Workbook)

    Friend Sub New(ByVal app As Application)
        mobjApplication = app
    End Sub

    Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
        Dim book As New Workbook(mobjApplication)
        OpenBooks.Add(book)
        mobjApplication.ActiveWorkbook = book
        Return book
    End Function

End Class
