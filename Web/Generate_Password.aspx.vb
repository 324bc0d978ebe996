Imports BusinessLogicLayer
Imports System.Text
Imports System.Web.UI

Partial Public Class Transactions_Password
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shows the message returned by Services.ErrorHandlingService in the error label. If that call
    ''' throws too, it writes a red heading and the second exception's full text straight into the
    ''' response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrorMessage.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exp As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exp.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Changes the password for the user id held in Session("LogID"). The update runs only if all
    ''' three boxes are filled, the old password matches the stored one, and the new password
    ''' matches its confirmation.
    ''' </summary>
    Protected Sub imgBtnChangePassword_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles imgBtnChangePassword.Click
        Try
            Dim objLoginBL As New LoginBL
            Dim loDataset As New DataSet
            Dim loDataTable As New DataTable

            'clear the error messages
            lblErrorMessage.Text = ""
            lblSuccessMessage.Text = ""

            'validations
            If txtOldPassword.Text = String.Empty Then
                ' Checks run in order (old, new, confirmation) and exit at the first empty box, so
                ' only one message shows at a time.
                lblErrorMessage.Text = "Enter old password"
                Exit Sub
            ElseIf txtNewPassword.Text = String.Empty Then
                lblErrorMessage.Text = "Enter new password"
                Exit Sub
            ElseIf txtConfirmNewPassword.Text = String.Empty Then
                lblErrorMessage.Text = "Enter password confirmation"
                Exit Sub
            End If

            'get the user's password from DB
            If Not Session("LogID") Is Nothing Then
                loDataset = objLoginBL.GetUserPassword(CInt(Session("LogID")))
            End If
            If Not loDataset Is Nothing Then
                loDataTable = loDataset.Tables(0)
            End If
            ' If no row comes back, neither label is set and the user sees no message.
            If loDataTable.Rows.Count > 0 Then
                ' The stored password is read from the first column of the first row.
                Dim strDBPassword As String = CStr(loDataTable.Rows(0)(0))

                'check the password
                lblSuccessMessage.Text = ""
                ' Both sides are trimmed and compared ordinally, so case matters but outer spaces
                ' do not. For example, " abc" matches "abc" but not "ABC".
                If String.Equals(txtOldPassword.Text.Trim, strDBPassword.Trim, StringComparison.Ordinal) Then
                    If String.Equals(txtNewPassword.Text.Trim, txtConfirmNewPassword.Text.Trim, StringComparison.Ordinal) Then
                        ' The trimmed new password is stored, so spaces typed around it are
                        ' dropped.
                        objLoginBL.UserPasswordUpdate(txtNewPassword.Text.Trim, CInt(Session("LogID")))
                        lblSuccessMessage.Text = "Password changed successfully!"
                        lblErrorMessage.Text = ""
                    Else
                        lblErrorMessage.Text = "Password confirmation failed"
                        lblSuccessMessage.Text = ""
                    End If
                Else
                    lblErrorMessage.Text = "Invalid password"
                    lblSuccessMessage.Text = ""
                End If
            End If

        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            ' The session user name goes along as extra context so the handled error can be tied
            ' to a user.
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears only the three password boxes. Both message labels keep whatever the last click set.
    ''' </summary>
    Protected Sub imgBtnReset_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles imgBtnReset.Click
        Try
            'clear all the textboxes
            txtOldPassword.Text = ""
            txtNewPassword.Text = ""
            txtConfirmNewPassword.Text = ""
        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing on load. All work happens in the button handlers.
    ''' </summary>
    Protected Sub Transactions_Password_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
