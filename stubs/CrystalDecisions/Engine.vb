' Stands in for CrystalDecisions.CrystalReports.Engine: a ReportDocument remembers which report file
' was loaded and the formula texts and record selection the caller sets, for the viewer to show.
' It reads no .rpt file, so it knows no tables and takes any formula name.
Imports System.Collections

Namespace CrystalReports.Engine

    Public Class ReportDocument
        Implements IDisposable

        Private mstrFileName As String

        Public Property RecordSelectionFormula() As String

        Public ReadOnly Property Database() As New Database

        Public ReadOnly Property DataDefinition() As New DataDefinition

        Public ReadOnly Property FileName() As String
            Get
                Return mstrFileName
            End Get
        End Property

        ''' <summary>
        ''' The path is neither checked nor opened, whereas Crystal's Load throws when the report
        ''' file cannot be loaded.
        ''' </summary>
        Public Sub Load(ByVal filename As String)
            mstrFileName = filename
        End Sub

        Public Sub Close()
            ' Crystal's Close also releases the loaded report; here only the file name is dropped,
            ' so the viewer then renders nothing.
            mstrFileName = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

    Public Class Database

        Public ReadOnly Property Tables() As New Tables

    End Class

    Public Class Tables
        Implements IEnumerable

        Private ReadOnly mobjTables As New List(Of Table)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mobjTables.GetEnumerator()
        End Function

    End Class

    Public Class Table

        Private mobjLogOnInfo As New [Shared].TableLogOnInfo

        Public ReadOnly Property LogOnInfo() As [Shared].TableLogOnInfo
            Get
                Return mobjLogOnInfo
            End Get
        End Property

        Public Sub ApplyLogOnInfo(ByVal logOnInfo As [Shared].TableLogOnInfo)
            mobjLogOnInfo = logOnInfo
        End Sub

    End Class

    Public Class DataDefinition

        Public ReadOnly Property FormulaFields() As New FormulaFieldDefinitions

    End Class

    Public Class FormulaFieldDefinitions
        Implements IEnumerable

        Private ReadOnly mobjFields As New List(Of FormulaFieldDefinition)

        ' A name not yet seen is added, since no report file lists the formulas.
        Default Public ReadOnly Property Item(ByVal fieldName As String) As FormulaFieldDefinition
            Get
                Dim field As FormulaFieldDefinition = mobjFields.Find(Function(objField) String.Equals(objField.Name, fieldName, StringComparison.OrdinalIgnoreCase))
                If field Is Nothing Then
                    field = New FormulaFieldDefinition(fieldName)
                    mobjFields.Add(field)
                End If
                Return field
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mobjFields.GetEnumerator()
        End Function

    End Class

    Public Class FormulaFieldDefinition

        Private ReadOnly mstrName As String

        Friend Sub New(ByVal name As String)
            mstrName = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return mstrName
            End Get
        End Property

        Public Property Text() As String

    End Class

End Namespace
