Imports DataAccessLayer
Imports HighriseEntityFramework
''' <summary>
''' Each method creates its own SaveVersionDL. intVersionType is passed through unchanged on every
''' call and is never checked.
''' </summary>
Public Class SaveVersionBL
    '''<summary>
    ''' To Save the current Version of Project.
    ''' </summary>
    ''' <param name="intProjId">Project no</param>
    ''' <param name="strRemark">Comment against the Version</param>
    ''' <param name="strUsername">UserName of Current User</param>
    ''' <param name="strCompName">Computer Name</param>
    Public Function ProjectVersionInsert(ByVal intProjId As Integer, ByVal strRemark As String, _
                                         ByVal strUsername As String, ByVal strCompName As String, ByVal intVersionType As Integer) As Integer
        Dim objSaveVersionDL As New SaveVersionDL

        ' The Integer result is returned exactly as the data layer gives it. No check is made on
        ' the remark or the project number.
        Return objSaveVersionDL.ProjectVersionInsert(intProjId, strRemark, strUsername, strCompName, intVersionType)
    End Function

    ''' <summary>
    ''' Get Project Versions
    ''' </summary>
    ''' <param name="intProjId">Project no</param>
    ''' <param name="intPageIndex">page no</param>
    ''' <param name="intpagesize">page size</param>
    ''' <returns>Dataset of Project Versions</returns>
    Public Function GetProjectVersions(ByVal intProjId As Integer, ByVal intPageIndex As Integer, _
                                       ByVal intpagesize As Integer, ByVal intVersionType As Integer) As DataSet
        Dim objSaveVersionDL As New SaveVersionDL

        ' intPageIndex and intpagesize go to the data layer without range checks.
        Return objSaveVersionDL.GetProjectVersions(intProjId, intPageIndex, intpagesize, intVersionType)
    End Function
    ''' <summary>
    ''' Updates Remark of the Version for the particular Project.
    ''' </summary>
    ''' <param name="intProjId">Project no</param>
    ''' <param name="intVersionId">VersionId to be updated</param>
    ''' <param name="strRemark">Comment against the Version</param>
    ''' <param name="strUsername">UserName of Current User</param>
    ''' <param name="strCompName">Computer Name</param>
    Public Function UpdateProjectVersion(ByVal intProjId As Integer, ByVal intVersionId As Integer, _
                                         ByVal strRemark As String, ByVal strUsername As String, _
                                         ByVal strCompName As String, ByVal intVersionType As Integer) As Integer
        Dim objSaveVersionDL As New SaveVersionDL

        ' Both the project number and the version id are sent, along with the user and computer
        ' names for the change.
        Return objSaveVersionDL.UpdateProjectVersion(intProjId, intVersionId, strRemark, strUsername, strCompName, intVersionType)
    End Function
    ''' <summary>
    ''' Deletes the selected Version of the selected Project
    ''' </summary>
    ''' <param name="intProjId">Project no</param>
    ''' <param name="intVersionId">VersionId to be deleted</param>
    ''' <param name="strUsername">UserName of Current User</param>
    ''' <param name="strCompName">Computer Name</param>
    Public Function DeleteProjectVersion(ByVal intProjId As Integer, ByVal intVersionId As Integer, _
                                        ByVal strUsername As String, ByVal strCompName As String, ByVal intVersionType As Integer) As Integer
        Dim objSaveVersionDL As New SaveVersionDL

        ' Takes no remark. The project, version id, version type, user and computer name are all
        ' passed on unchanged.
        Return objSaveVersionDL.DeleteProjectVersion(intProjId, intVersionId, strUsername, strCompName, intVersionType)
    End Function
End Class
