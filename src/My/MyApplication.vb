' Prepares the launcher before any form appears. It moves to the parent folder, builds the user
' folders, seeds default settings, loads buttons and pages, and then picks the main form from the
' command line. Any exception along the way is shown in a message box, and startup is cancelled.
Imports System.IO
Imports Launcher7.Model.GlobalValues

Namespace My
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Environment.CurrentDirectory += APPLICATION_PATH
            Try
                ReadApplicationFolder()
                ' Runs before the reads so the settings files exist in the setting folder on first
                ' run.
                CheckApplicationDirectory()
                ReadLauncherButtons()
                ReadLauncherSetting()

                ' With no argument the setup form opens. Otherwise the first argument is a page
                ' name, and an unknown name is a load failure.
                If e.CommandLine.Count < 1 Then
                    MainForm = New Launcher7.Views.MakeForm()
                Else
                    CurrentPage = Page(e.CommandLine(0))
                    If CurrentPage Is Nothing Then Throw New ApplicationException("Application page not found error!")
                    MainForm = New Launcher7.Views.ButtonFrame()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                ' Cancelling the Startup event ends the application without showing a main form.
                e.Cancel = True
            End Try
        End Sub
        Private Sub CheckApplicationDirectory()
            ' A missing subfolder is created, with the root where that is missing too.
            If Not AppLinks.Exists() OrElse Not AppSetting.Exists() Then
                AppDirectory.Create()
                AppLinks.Create()
                AppSetting.Create()
            End If

            Dim dataFolder As DirectoryInfo = New DirectoryInfo("data")
            Dim copyPath As String

            ' Only files missing from the setting folder are copied, so edited settings are kept.
            ' The extension test is case-sensitive.
            For Each fil As FileInfo In dataFolder.GetFiles()
                If fil.Extension = ".xml" Then
                    copyPath = String.Format("{0}\{1}", AppSetting.FullName, fil.Name)

                    If Not File.Exists(copyPath) Then
                        fil.CopyTo(copyPath, True)
                    End If
                End If
            Next
            
        End Sub
    End Class
End Namespace
