' Shared helpers for admin web pages. They clear form text boxes, show or hide panels and buttons
' for library add and edit modes, and move images and documents between the session, the file
' system and the DocumentManagementService web service. Uploaded images are staged as XML in the
' session key "ImageXMLTable". SetImageName reads that XML for display, and SaveImage or
' SaveImage1 turns its unsaved rows into stored records and then clears the key, so saving must
' follow the upload that filled it. ShowImage copies a stored file into the site's Temp folder so
' the browser can load it, and RemoveImage deletes both the record and the file. Every service
' call passes SessionManager.GUID.
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls

Imports System.Web.HttpContext
Imports System.Collections.Generic
Imports System.IO
Imports System.Data
Imports System.Bridgeline.HighriseSoftBIM
Imports System.Web

Imports System.Linq
Imports DocumentManagementService


Public Class CommonFunctions

    ''' <summary>
    ''' Walks the whole control tree depth first and clears every TextBox it meets, including those
    ''' nested in containers. Each control is looked up again through FindControl with its own ID,
    ''' so controls without an ID are skipped but their children are still visited. The return value
    ''' is always 0 and carries no information.
    ''' </summary>
    Public Shared Function ClearControl(ByVal pageControls As System.Web.UI.ControlCollection) As Integer

        Dim ControlName As System.Web.UI.Control
        For Each ControlName In pageControls
            If ControlName.ID IsNot Nothing Then
                If TypeOf ControlName.FindControl(ControlName.ID) Is TextBox Then
                    Dim txt As TextBox = CType(ControlName.FindControl(ControlName.ID), TextBox)
                    txt.Text = ""
                End If
            End If
            If ControlName.HasControls() Then
                ClearControl(ControlName.Controls)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Switches the visibility of the detail panel, the add-group panel, the button panel and the
    ''' two delete buttons for a library editing mode. This overload takes Button controls. The
    ''' panels are typed Object, so Visible is resolved late and any control with that property
    ''' works.
    ''' </summary>
    Public Shared Sub SetLibraryMode(ByVal strMode As String, ByVal divDetailSection As Object, ByVal divAddGroup As Object, ByVal divButtonGroup As Object, ByVal imgbtnGroupDelete As Button, ByVal imgbtnElementDelete As Button, Optional ByVal boolIsNodeTypeGroup As Boolean = True)
        ' strMode is a String compared with numeric cases, so a value such as "1" matches Case 1.
        ' A value outside 0 to 5 matches no case and leaves every control as it was.
        Select Case strMode
            ' Each case sets only some controls. Here imgbtnElementDelete keeps whatever
            ' visibility a previous mode gave it, so the order of mode changes decides what the
            ' user sees.
            Case 0 'Add Mode
                divDetailSection.Visible = False
                divAddGroup.Visible = True
                divButtonGroup.Visible = True
                imgbtnGroupDelete.Visible = True
            Case 1 'Edit Mode
                divDetailSection.Visible = True
                divAddGroup.Visible = False
                ' In the edit modes the button panel appears only for group nodes. With the
                ' default True it is always shown.
                If boolIsNodeTypeGroup Then
                    divButtonGroup.Visible = True
                Else
                    divButtonGroup.Visible = False
                End If

                imgbtnElementDelete.Visible = True
            Case 2 'Add root mode
                divDetailSection.Visible = False
                divAddGroup.Visible = True
                divButtonGroup.Visible = True
                imgbtnGroupDelete.Visible = False
            Case 3 'Edit root mode
                divDetailSection.Visible = True
                divAddGroup.Visible = False
                If boolIsNodeTypeGroup Then
                    divButtonGroup.Visible = True
                Else
                    divButtonGroup.Visible = False
                End If

                imgbtnElementDelete.Visible = False
            Case 4 'ROOT EDIT MODE
                divDetailSection.Visible = False
                divAddGroup.Visible = False
                divButtonGroup.Visible = True
                imgbtnGroupDelete.Visible = False
            ' Mode 5 is the only case that hides all five controls.
            Case 5
                divDetailSection.Visible = False
                divAddGroup.Visible = False
                divButtonGroup.Visible = False
                imgbtnGroupDelete.Visible = False
                imgbtnElementDelete.Visible = False
        End Select
    End Sub
    ''' <summary>
    ''' Same mode table as the Button overload, for pages that use ImageButton delete controls. A
    ''' change to one mode table must be copied here to keep both overloads in step.
    ''' </summary>
    Public Shared Sub SetLibraryMode(ByVal strMode As String, ByVal divDetailSection As Object, ByVal divAddGroup As Object, ByVal divButtonGroup As Object, ByVal imgbtnGroupDelete As ImageButton, ByVal imgbtnElementDelete As ImageButton, Optional ByVal boolIsNodeTypeGroup As Boolean = True)
        Select Case strMode
            Case 0 'Add Mode
                divDetailSection.Visible = False
                divAddGroup.Visible = True
                divButtonGroup.Visible = True
                imgbtnGroupDelete.Visible = True
            Case 1 'Edit Mode
                divDetailSection.Visible = True
                divAddGroup.Visible = False
                If boolIsNodeTypeGroup Then
                    divButtonGroup.Visible = True
                Else
                    divButtonGroup.Visible = False
                End If

                imgbtnElementDelete.Visible = True
            Case 2 'Add root mode
                divDetailSection.Visible = False
                divAddGroup.Visible = True
                divButtonGroup.Visible = True
                imgbtnGroupDelete.Visible = False
            Case 3 'Edit root mode
                divDetailSection.Visible = True
                divAddGroup.Visible = False
                If boolIsNodeTypeGroup Then
                    divButtonGroup.Visible = True
                Else
                    divButtonGroup.Visible = False
                End If

                imgbtnElementDelete.Visible = False
            Case 4 'ROOT EDIT MODE
                divDetailSection.Visible = False
                divAddGroup.Visible = False
                divButtonGroup.Visible = True
                imgbtnGroupDelete.Visible = False
            Case 5
                divDetailSection.Visible = False
                divAddGroup.Visible = False
                divButtonGroup.Visible = False
                imgbtnGroupDelete.Visible = False
                imgbtnElementDelete.Visible = False
        End Select
    End Sub
    ''' <summary>
    ''' Puts the location of a staged, not yet saved image into the label. It reads the session XML
    ''' into a DataSet and scans its first table. When several rows qualify, the last one wins. With
    ''' no session value, the label is left untouched.
    ''' </summary>
    Public Shared Sub SetImageName(ByVal lblImage As Label)
        Dim objDS As DataSet = New DataSet()
        Dim objDT As DataTable = New DataTable()
        If Not IsNothing(System.Web.HttpContext.Current.Session("ImageXMLTable")) Then
            Dim read As System.IO.StringReader = New System.IO.StringReader(System.Web.HttpContext.Current.Session("ImageXMLTable"))
            objDS.ReadXml(read)
            objDT = objDS.Tables(0)
            For Each dr As DataRow In objDT.Rows
                ' A Doc_Id of 0 marks an image that was uploaded but has no database record yet.
                If dr("Doc_Id") = 0 Then
                    lblImage.Text = (dr("Location").trim())

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns every staged new image from the session XML into a stored document, in two service
    ''' calls per row. The first call creates the record. The second updates it with the renamed
    ''' file. Rows whose Doc_Id is not 0 are skipped.
    ''' </summary>
    Public Shared Sub SaveImage(ByVal strDocType As String, ByVal intDocTypeId As Integer, ByVal intDocRefId As Integer, ByVal strFilePath As String, ByVal image As Image)
        Dim objService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService

        Dim documentParameter As List(Of String) = New List(Of String)

        Dim objDS As DataSet = New DataSet()
        Dim objDT As DataTable = New DataTable()

        If Not IsNothing(System.Web.HttpContext.Current.Session("ImageXMLTable")) Then

            Dim read As System.IO.StringReader = New System.IO.StringReader(System.Web.HttpContext.Current.Session("ImageXMLTable"))

            objDS.ReadXml(read)
            objDT = objDS.Tables(0)
            Dim intValue As Integer
            Dim strName As String
            For Each dr As DataRow In objDT.Rows

                If dr("Doc_Id") = 0 Then 'for new  images
                    ' The parameter order is document id, document type id, reference id,
                    ' location, remark. An id of 0 asks the service to create a record, and the
                    ' list stores each value as a string.
                    documentParameter = New List(Of String)
                    documentParameter.Add(0)
                    documentParameter.Add(CStr(intDocTypeId))
                    documentParameter.Add(intDocRefId)
                    documentParameter.Add(dr("Location"))
                    documentParameter.Add(dr("Remark"))
                    ' A positive return is taken as the new document id. On 0 or less the file is
                    ' neither renamed nor updated, and its staged name stays on disk.
                    intValue = objService.SaveDocument(documentParameter.ToArray(), SessionManager.GUID)

                    If intValue > 0 Then
                        ' Prefixes the file name with the reference id and document type. For
                        ' example, intDocRefId 12, strDocType "Element" and Location "a.png" give
                        ' "12_Element_a.png".
                        strName = (intDocRefId & "_" & strDocType) & "_" & dr("Location")

                        ' RenameFile takes a bare new name, so the file stays in the strFilePath
                        ' folder. strFilePath must end with a separator because it is joined to
                        ' the location without one.
                        My.Computer.FileSystem.RenameFile(strFilePath & (dr("Location").trim()), strName)


                        ' The second save reuses the id just returned, so the same record now
                        ' points at the renamed file.
                        documentParameter = New List(Of String)
                        documentParameter.Add(intValue)
                        documentParameter.Add(intDocTypeId)
                        documentParameter.Add(intDocRefId)
                        documentParameter.Add(strName)
                        documentParameter.Add(dr("Remark"))
                        objService.SaveDocument(documentParameter.ToArray(), SessionManager.GUID)
                    End If


                End If




            Next

            ' Clearing the staged table means a repeated call saves nothing twice. It also
            ' discards rows that failed to save.
            System.Web.HttpContext.Current.Session("ImageXMLTable") = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Same two-step save as SaveImage, for pages that show the image in an ImageButton.
    ''' </summary>
    Public Shared Sub SaveImage1(ByVal strDocType As String, ByVal intDocTypeId As Integer, ByVal intDocRefId As Integer, ByVal strFilePath As String, ByVal image As ImageButton)
        Dim objService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService

        Dim documentParameter As List(Of String) = New List(Of String)

        Dim objDS As DataSet = New DataSet()
        Dim objDT As DataTable = New DataTable()

        If Not IsNothing(System.Web.HttpContext.Current.Session("ImageXMLTable")) Then

            Dim read As System.IO.StringReader = New System.IO.StringReader(System.Web.HttpContext.Current.Session("ImageXMLTable"))

            objDS.ReadXml(read)
            objDT = objDS.Tables(0)
            Dim intValue As Integer
            Dim strName As String
            For Each dr As DataRow In objDT.Rows

                If dr("Doc_Id") = 0 Then 'for new  images
                    documentParameter = New List(Of String)
                    documentParameter.Add(0)
                    documentParameter.Add(CStr(intDocTypeId))
                    documentParameter.Add(intDocRefId)
                    documentParameter.Add(dr("Location"))
                    documentParameter.Add(dr("Remark"))
                    intValue = objService.SaveDocument(documentParameter.ToArray(), SessionManager.GUID)

                    If intValue > 0 Then
                        strName = (intDocRefId & "_" & strDocType) & "_" & dr("Location")

                        My.Computer.FileSystem.RenameFile(strFilePath & (dr("Location").trim()), strName)

                        documentParameter = New List(Of String)
                        documentParameter.Add(intValue)
                        documentParameter.Add(intDocTypeId)
                        documentParameter.Add(intDocRefId)
                        documentParameter.Add(strName)
                        documentParameter.Add(dr("Remark"))
                        objService.SaveDocument(documentParameter.ToArray(), SessionManager.GUID)
                    End If


                End If




            Next

            System.Web.HttpContext.Current.Session("ImageXMLTable") = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Shows the first stored document for a type and reference id. It copies the file into ~/Temp
    ''' and points the Image at that copy. It then swaps the upload and remove Buttons so that only
    ''' the fitting one is visible.
    ''' </summary>
    Public Shared Sub ShowImage(ByVal strDocType As String, ByVal intDocRefId As Integer, ByVal strFilePath As String, ByVal image As Image, ByVal imguploadbtn As Button, ByVal imgRemoveBtn As Button)
        Dim objDT As DataTable = New DataTable()
        Dim objService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService

        ' Only Tables(0) of the service result is used, and only its first row is displayed.
        objDT = objService.GetDocumentDetails(strDocType, intDocRefId, SessionManager.GUID).Tables(0)

        If objDT.Rows.Count > 0 Then
            If Not IsDBNull(objDT.Rows(0).Item("Location").ToString.Trim) Then
                ' strFilePath is joined to the location without a separator, so it must end with
                ' one. If the file is missing, the image and both buttons are left unchanged.
                If System.IO.File.Exists(strFilePath.Trim + objDT.Rows(0).Item("Location").ToString.Trim) Then
                    ' File.Copy without overwrite throws when the target exists, so an older copy
                    ' in Temp is deleted first.
                    If System.IO.File.Exists(System.Web.HttpContext.Current.Server.MapPath("~/Temp/" + objDT.Rows(0).Item("Location").ToString.Trim)) Then
                        System.IO.File.Delete(System.Web.HttpContext.Current.Server.MapPath("~/Temp/" + objDT.Rows(0).Item("Location").ToString.Trim))
                    End If

                    System.IO.File.Copy((strFilePath.Trim + objDT.Rows(0).Item("Location").ToString.Trim), System.Web.HttpContext.Current.Server.MapPath("~/Temp/" & objDT.Rows(0).Item("Location").ToString.Trim))

                    ' The URL is blanked before it is set. "../Temp/" is relative, which assumes
                    ' the page sits one folder below the site root.
                    image.ImageUrl = ""
                    image.ImageUrl = "../Temp/" & objDT.Rows(0).Item("Location").ToString.Trim
                    imgRemoveBtn.Visible = True
                    imguploadbtn.Visible = False
                End If
            End If
        Else
            ' No record at all: the upload button is offered and the remove button is hidden.
            imgRemoveBtn.Visible = False
            imguploadbtn.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Variant of ShowImage for an ImageButton image and an ImageButton upload control. It has a
    ''' special rule for document type 19.
    ''' </summary>
    Public Shared Sub ShowImage1(ByVal strDocType As String, ByVal intDocRefId As Integer, ByVal strFilePath As String, ByVal image As ImageButton, ByVal imguploadbtn As ImageButton, ByVal imgRemoveBtn As Button)
        Dim objDT As DataTable = New DataTable()
        Dim objService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService

        objDT = objService.GetDocumentDetails(strDocType, intDocRefId, SessionManager.GUID).Tables(0)

        If objDT.Rows.Count > 0 Then
            If Not IsDBNull(objDT.Rows(0).Item("Location").ToString.Trim) Then
                If System.IO.File.Exists(strFilePath.Trim + objDT.Rows(0).Item("Location").ToString.Trim) Then
                    If System.IO.File.Exists(System.Web.HttpContext.Current.Server.MapPath("~/Temp/" + objDT.Rows(0).Item("Location").ToString.Trim)) Then
                        System.IO.File.Delete(System.Web.HttpContext.Current.Server.MapPath("~/Temp/" + objDT.Rows(0).Item("Location").ToString.Trim))
                    End If

                    System.IO.File.Copy((strFilePath.Trim + objDT.Rows(0).Item("Location").ToString.Trim), System.Web.HttpContext.Current.Server.MapPath("~/Temp/" & objDT.Rows(0).Item("Location").ToString.Trim))

                    image.ImageUrl = ""
                    image.ImageUrl = "../Temp/" & objDT.Rows(0).Item("Location").ToString.Trim
                    ' strDocType is compared with the number 19. For that type only the upload
                    ' control is toggled: it is shown when an image exists and hidden when none
                    ' does. The remove button is not touched.
                    If (strDocType) = 19 Then
                        imguploadbtn.Visible = True
                    Else
                        imgRemoveBtn.Visible = True
                        imguploadbtn.Visible = False
                    End If
                End If
            End If
        Else
            If (strDocType) = 19 Then
                imguploadbtn.Visible = False
            Else
                imgRemoveBtn.Visible = False
                imguploadbtn.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the Button overload of ShowImage, with ImageButton upload and remove controls.
    ''' </summary>
    Public Shared Sub ShowImage(ByVal strDocType As String, ByVal intDocRefId As Integer, ByVal strFilePath As String, ByVal image As Image, ByVal imguploadbtn As ImageButton, ByVal imgRemoveBtn As ImageButton)
        Dim objDT As DataTable = New DataTable()
        Dim objService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService

        objDT = objService.GetDocumentDetails(strDocType, intDocRefId, SessionManager.GUID).Tables(0)

        If objDT.Rows.Count > 0 Then
            If Not IsDBNull(objDT.Rows(0).Item("Location").ToString.Trim) Then
                If System.IO.File.Exists(strFilePath.Trim + objDT.Rows(0).Item("Location").ToString.Trim) Then
                    If System.IO.File.Exists(System.Web.HttpContext.Current.Server.MapPath("~/Temp/" + objDT.Rows(0).Item("Location").ToString.Trim)) Then
                        System.IO.File.Delete(System.Web.HttpContext.Current.Server.MapPath("~/Temp/" + objDT.Rows(0).Item("Location").ToString.Trim))
                    End If

                    System.IO.File.Copy((strFilePath.Trim + objDT.Rows(0).Item("Location").ToString.Trim), System.Web.HttpContext.Current.Server.MapPath("~/Temp/" & objDT.Rows(0).Item("Location").ToString.Trim))

                    image.ImageUrl = ""
                    image.ImageUrl = "../Temp/" & objDT.Rows(0).Item("Location").ToString.Trim
                    imgRemoveBtn.Visible = True
                    imguploadbtn.Visible = False
                End If
            End If
        Else
            imgRemoveBtn.Visible = False
            imguploadbtn.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Builds a script block that opens UploadImage.aspx in a modal dialog. The query string
    ''' carries the element id, the trimmed document type and the type id. A reader of this page
    ''' must use the same parameter names.
    ''' </summary>
    Public Shared Function UploadImageScript(ByVal intElementId As Integer, ByVal strDocType As String, ByVal intDocTypeId As Integer) As String
        Dim strscript As String
        ' showModalDialog blocks until the dialog closes, so __doPostBack then runs and the page
        ' reloads to show the new upload.
        strscript = "<script language ='javascript' type ='text/javascript'>window.showModalDialog('UploadImage.aspx?DocRefID=" & intElementId & "&DocType=" & strDocType.Trim() & " &DocTypeId=" & intDocTypeId & " ','','dialogWidth:700px; dialogHeight:50px;center:yes;resizable:no;edge:sunken,scroll=yes');   __doPostBack('', '');</script>"
        Return strscript
    End Function
    ''' <summary>
    ''' Deletes every document record stored for a reference id, together with its file. The image
    ''' URL is cleared once a file is gone.
    ''' </summary>
    Public Shared Sub RemoveImage(ByVal strDocType As String, ByVal intDocRefId As Integer, ByVal intDocTypeId As Integer, ByVal image As Image)
        Dim objDT As DataTable = New DataTable()
        Dim objService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService
        Dim dsPath As DataSet
        Dim strFilePath As String
        Dim intDocId As Integer
        Dim intResult As Integer = 0
        ' The document type id, converted to a string, is used as the type for the lookup here.
        objDT = objService.GetDocumentDetails(CStr(intDocTypeId), intDocRefId, SessionManager.GUID).Tables(0)
        dsPath = objService.GetDocumentPath(intDocTypeId, SessionManager.GUID)


        If Not IsNothing(objDT) Then
            If Not IsNothing(dsPath) Then

                ' Column 2 of the first row of GetDocumentPath's first table is taken as the
                ' storage folder. An empty table would fail at Rows(0).
                strFilePath = CStr(dsPath.Tables(0).Rows(0).Item(2))

                If objDT.Rows.Count > 0 Then
                    Dim strLocation As String
                    For Each dr As DataRow In objDT.Rows
                        intDocId = Convert.ToInt32(dr.Item(0))
                        strLocation = dr.Item("Location")
                        ' The folder is trimmed and joined to the trimmed location with a
                        ' backslash. For example, "D:\Docs " and "12_Element_a.png" give
                        ' "D:\Docs\12_Element_a.png".
                        strFilePath = CStr(dsPath.Tables(0).Rows(0).Item(2)).Trim & "\" & strLocation.Trim()
                        ' The record is removed before the file is touched. A positive result is
                        ' treated as success.
                        intResult = objService.RemoveDocument(intDocId, SessionManager.GUID)
                        ' The file is deleted only after the record removal succeeds. A record
                        ' removed while its file is already gone still counts, and the image URL
                        ' then stays as it was.
                        If intResult > 0 Then
                            If System.IO.File.Exists(strFilePath) Then
                                System.IO.File.Delete(strFilePath)
                                image.ImageUrl = ""
                            End If

                        End If
                    Next
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Same removal loop as RemoveImage, clearing an ImageButton's URL instead.
    ''' </summary>
    Public Shared Sub RemoveImage1(ByVal strDocType As String, ByVal intDocRefId As Integer, ByVal intDocTypeId As Integer, ByVal image As ImageButton)
        Dim objDT As DataTable = New DataTable()
        Dim objService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService
        Dim dsPath As DataSet
        Dim strFilePath As String
        Dim intDocId As Integer
        Dim intResult As Integer = 0
        objDT = objService.GetDocumentDetails(CStr(intDocTypeId), intDocRefId, SessionManager.GUID).Tables(0)
        dsPath = objService.GetDocumentPath(intDocTypeId, SessionManager.GUID)


        If Not IsNothing(objDT) Then
            If Not IsNothing(dsPath) Then

                strFilePath = CStr(dsPath.Tables(0).Rows(0).Item(2))

                If objDT.Rows.Count > 0 Then
                    Dim strLocation As String
                    For Each dr As DataRow In objDT.Rows
                        intDocId = Convert.ToInt32(dr.Item(0))
                        strLocation = dr.Item("Location")
                        strFilePath = CStr(dsPath.Tables(0).Rows(0).Item(2)).Trim & "\" & strLocation.Trim()
                        intResult = objService.RemoveDocument(intDocId, SessionManager.GUID)
                        If intResult > 0 Then
                            If System.IO.File.Exists(strFilePath) Then
                                System.IO.File.Delete(strFilePath)
                                image.ImageUrl = ""
                            End If

                        End If
                    Next
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Creates one new document record whose location is the given path. Unlike SaveImage, it makes
    ''' no rename or second update call.
    ''' </summary>
    Public Shared Sub SaveDocument(ByVal strDocType As String, ByVal intDocTypeId As Integer, ByVal intDocRefId As Integer, ByVal strFilePath As String, ByVal remark As String)
        Dim objService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService

        Dim documentParameter As List(Of String) = New List(Of String)

        documentParameter = New List(Of String)
        ' The values follow the same order SaveImage uses: id 0 for a new record, then type id,
        ' reference id, location and remark.
        documentParameter.Add(0)
        documentParameter.Add(CStr(intDocTypeId))
        documentParameter.Add(intDocRefId)
        documentParameter.Add(strFilePath)
        documentParameter.Add(remark)
        Dim intValue As Integer

        intValue = objService.SaveDocument(documentParameter.ToArray(), SessionManager.GUID)
    End Sub
    ''' <summary>
    ''' True when the file name's extension is one that an installed image decoder reads.
    ''' </summary>
    Public Shared Function IsImageFileName(ByVal strFileName As String) As Boolean
        ' Only the file name part is used, so folders in the path cannot supply an extension. A
        ' name without an extension returns False at once.
        Dim strExtension As String = Path.GetExtension(System.IO.Path.GetFileName(strFileName))
        If String.IsNullOrEmpty(strExtension) Then
            Return False
        End If
        ' Matches the decoder pattern form. For example, "Photo.JPG" becomes "*.jpg".
        strExtension = "*" & strExtension.ToLowerInvariant()
        For Each objCodec As System.Drawing.Imaging.ImageCodecInfo In System.Drawing.Imaging.ImageCodecInfo.GetImageDecoders()
            ' FilenameExtension lists patterns joined by semicolons, such as "*.JPG;*.JPEG".
            ' Lowercasing both sides makes the match ignore case, and trimming removes stray
            ' spaces around each pattern.
            For Each strPattern As String In objCodec.FilenameExtension.ToLowerInvariant().Split(";"c)
                If strPattern.Trim() = strExtension Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
End Class
