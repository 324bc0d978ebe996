' Stands in for AjaxControlToolkit.TextBoxWatermarkExtender: the watermark becomes the target text
' box's placeholder.
Imports System.Web.UI

Public Class TextBoxWatermarkExtender
    Inherits ExtenderControlBase

    Public Property WatermarkText() As String
        Get
            Return CStr(ViewState("WatermarkText"))
        End Get
        Set(ByVal value As String)
            ViewState("WatermarkText") = value
        End Set
    End Property

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Dim target As Control = FindTargetControl(TargetControlID)
        ' Only a placeholder attribute is set; the toolkit extender shows the watermark by client
        ' script.
        If target IsNot Nothing Then SetAttribute(target, "placeholder", WatermarkText)
    End Sub

End Class
