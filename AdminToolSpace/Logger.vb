Imports System.IO
Imports System.Web.Hosting
Imports System.Web


Public Class Logger
    Public IsTrackActive As Boolean = False

    ' Singelton instance of Logger.
    Private Shared logInstance As Logger = Nothing

    ' Object to provide lock in multithreaded environment. 
    Private Shared ReadOnly padlock As New Object()

    ''' <summary>
    ''' Create a new singelton instance.
    ''' </summary>
    Public Shared Property GetInstance As Logger
        Get
            ' Provide lock on object padlock in multi threaded environment.
            SyncLock padlock
                ' If instance is null create new instance.
                If logInstance Is Nothing Then
                    logInstance = New Logger()
                End If
                Return logInstance
            End SyncLock
        End Get

        Set(value As Logger)

        End Set
    End Property

    ''' <summary>
    ''' Appends log in log file.
    ''' </summary>
    ''' <param name="strContent"></param>
    Public Sub WriteToFile(strContent As String)
        Dim folderPath As String = HostingEnvironment.ApplicationPhysicalPath & "AppLog"
        Dim filePath As String
        Dim logText As String

        ' If folder not exist then create.
        If Not Directory.Exists(folderPath) Then
            Directory.CreateDirectory(folderPath)
        End If

        ' Log file path.
        filePath = HostingEnvironment.ApplicationPhysicalPath & "\AppLog\" & String.Format("{0:yyyy-MM-dd}", System.DateTime.Now) & " LogHighriseLogin.log"

        If Not String.IsNullOrEmpty(HttpContext.Current.Session("username")) Then
            strContent = HttpContext.Current.Session("username") & " : " & strContent
        End If

        ' Log to be written to file.
        logText = String.Format("{0:yyyy-MM-dd hh:mm:ss} __ {1}", System.DateTime.Now, strContent)

        SyncLock padlock
            If Not File.Exists(filePath) Then
                ' Create a file to write to.
                Using sw As StreamWriter = File.CreateText(filePath)
                    sw.WriteLine(logText)
                End Using
            Else
                Using sr As StreamWriter = File.AppendText(filePath)
                    sr.WriteLine(logText)
                End Using
            End If
        End SyncLock

    End Sub

End Class
