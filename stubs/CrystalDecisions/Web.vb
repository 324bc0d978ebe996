' Stands in for CrystalDecisions.Web.CrystalReportViewer: renders, as plain HTML, which report file
' its ReportSource loaded, the formula texts set on it and its record selection formula.
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine

Namespace Web

    Public Class CrystalReportViewer
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Public Property ReportSource() As Object

        ''' <summary>
        ''' Kept but never read: this viewer draws no logo, toolbar or group tree, only the summary
        ''' in RenderContents.
        ''' </summary>
        Public Property HasCrystalLogo() As Boolean

        Public Property HasToggleGroupTreeButton() As Boolean

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            Dim report As ReportDocument = TryCast(ReportSource, ReportDocument)
            If report Is Nothing OrElse report.FileName Is Nothing Then Return
            writer.RenderBeginTag(HtmlTextWriterTag.H3)
            writer.WriteEncodedText("Report: " & Path.GetFileName(report.FileName))
            writer.RenderEndTag()
            writer.RenderBeginTag(HtmlTextWriterTag.Table)
            For Each field As FormulaFieldDefinition In report.DataDefinition.FormulaFields
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                writer.WriteEncodedText(field.Name)
                writer.RenderEndTag()
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                writer.WriteEncodedText(field.Text)
                writer.RenderEndTag()
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
            writer.RenderBeginTag(HtmlTextWriterTag.P)
            writer.WriteEncodedText("Record selection: " & report.RecordSelectionFormula)
            writer.RenderEndTag()
        End Sub

    End Class

End Namespace
