''' <summary>
''' Describes the result of an export: a success flag and message, the produced files as
''' ExportExcelFileList items, counts of files and records, a current file position and a PDF file
''' name. The values are only stored. Nothing here keeps TottalFileCount equal to the list's Count
''' or keeps CurrentFileIndex inside that list's range. The file list is Nothing until assigned.
''' </summary>
Public Class ExportExcelResponse


    Private _IsSuccess As Boolean
    Public Property IsSuccess() As Boolean
        Get
            Return _IsSuccess
        End Get
        Set(ByVal value As Boolean)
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

    Private _ExportExcelFileList As List(Of ExportExcelFileList)
    Public Property ExportExcelFileList() As List(Of ExportExcelFileList)
        Get
            Return _ExportExcelFileList
        End Get
        Set(ByVal value As List(Of ExportExcelFileList))
            _ExportExcelFileList = value
        End Set
    End Property
    Private _TottalFileCount As Integer
    Public Property TottalFileCount() As Integer
        Get
            Return _TottalFileCount
        End Get
        Set(ByVal value As Integer)
            _TottalFileCount = value
        End Set
    End Property
    Private _TotalRecordCount As Integer
    Public Property TotalRecordCount() As Integer
        Get
            Return _TotalRecordCount
        End Get
        Set(ByVal value As Integer)
            _TotalRecordCount = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing here fixes whether CurrentFileIndex counts from zero or one; a new instance reads 0.
    ''' </summary>
    Private _CurrentFileIndex As Integer
    Public Property CurrentFileIndex() As Integer
        Get
            Return _CurrentFileIndex
        End Get
        Set(ByVal value As Integer)
            _CurrentFileIndex = value
        End Set
    End Property
    Private _PDFFileName As String
    Public Property PDFFileName() As String
        Get
            Return _PDFFileName
        End Get
        Set(ByVal value As String)
            _PDFFileName = value
        End Set
    End Property

End Class
Public Class ExportExcelFileList

    ''' <summary>
    ''' Holds one file name per list entry. Callers must use the property spelling FileNmae exactly.
    ''' </summary>
    Private _FileNmae As String
    Public Property FileNmae() As String
        Get
            Return _FileNmae
        End Get
        Set(ByVal value As String)
            _FileNmae = value
        End Set
    End Property

End Class
