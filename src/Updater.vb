Imports System.Net
Imports System.IO
Imports System.Reflection

Module Updater
    ''' <summary>
    ''' Base address for both downloads, taken from the UPDATE_URL environment variable when it is
    ''' set; file names are appended directly, so it needs a trailing slash.
    ''' </summary>
    Private updateUrl As String = If(Environment.GetEnvironmentVariable("UPDATE_URL"), "https://raw.githubusercontent.com/example-user/GetNewCodes/main/publish/")
    Private versionFile As String = "version.txt"
    Private installerFile As String = "GetNewCodes.exe"

    Public Sub CheckForUpdate()
        Try
            Dim webClient As New WebClient()
            Dim currentVersion As Version = Assembly.GetExecutingAssembly().GetName().Version
            Dim latestVersionStr As String = webClient.DownloadString(updateUrl & versionFile).Trim()
            ' The trimmed remote text must parse as a Version such as "1.2.0"; anything else
            ' throws and ends in the catch below.
            Dim latestVersion As Version = New Version(latestVersionStr)

            ' Versions compare component by component, so 1.10 counts as newer than 1.9.
            If latestVersion > currentVersion Then
                ' Download the installer
                Dim tempPath As String = Path.Combine(Path.GetTempPath(), installerFile)
                webClient.DownloadFile(updateUrl & installerFile, tempPath)

                ' Notify and launch installer
                MessageBox.Show("Update found. The application will now update and restart.", "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Process.Start(tempPath)
                ' Quits right after starting the downloaded installer.
                Application.Exit()
            End If
        Catch ex As Exception
            ' Any failure (network, parse or file) only shows this message, and the application
            ' keeps running.
            MessageBox.Show("Update check failed: " & ex.Message)
        End Try
    End Sub
End Module
