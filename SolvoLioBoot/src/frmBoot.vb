' On load the form moves off-screen and starts a timer; its first tick stops the timer and renames
' each "Download_" file in the application folder to its name without that prefix, first moving
' any existing file of that name aside with a timestamp suffix. If any such name ends in .MSI, it
' runs Setup.exe and waits, then starts SolvoLio.exe with /FORCED and ends the process.
Imports System.IO

Public Class frmBoot

    Public appPath As String = System.AppDomain.CurrentDomain.BaseDirectory

    Private Sub frmBoot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Left = -1000
        Boot_Timer.Enabled = True
        Boot_Timer.Start()
    End Sub

    Private Sub Boot_Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Boot_Timer.Tick
        Dim SourceDir As New DirectoryInfo(appPath)
        Dim aFilesDW() As FileInfo = SourceDir.GetFiles("Download_*.*")
        Dim new_setup As String = ""

        Try
            ' Stopping the timer first keeps the tick body from running again.
            Boot_Timer.Enabled = False
            Boot_Timer.Stop()
        Catch ex As Exception
        End Try

        For Each mfile As FileInfo In aFilesDW
            Try

                Dim fn As String = ""

                'Scremba il nome
                fn = mfile.Name.Replace("Download_", "")

                Try
                    ' Names shorter than four characters make Substring throw; the empty Catch
                    ' skips them.
                    If fn.Substring(fn.Length - 4, 4).ToUpper() = ".MSI" Then
                        new_setup = fn
                    End If
                Catch
                End Try

                Try
                    ' The existing file becomes name_yyyyMMddHHmmss; if none exists, the error is
                    ' ignored.
                    Rename(appPath + fn, appPath + fn + "_" + Format(Now(), "yyyyMMddHHmmss"))
                Catch
                End Try

                Try
                    Rename(appPath + mfile.Name, appPath + fn)
                Catch ex As Exception
                    MsgBox(ex.Message + vbCrLf + vbCrLf + "Cannot rename " + mfile.Name + " to " + fn + " in path " + appPath)
                End Try

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Next

        Try
            System.Threading.Thread.Sleep(800)
        Catch
        End Try

        Try
            If new_setup.Length > 0 Then
                ' Waits for Setup.exe to exit, so SolvoLio starts only after the install ends.
                Shell("""" & appPath + "Setup.exe""", vbNormalFocus, True)
            End If
        Catch ex As Exception
            MsgBox("Cannot start Setup.exe: " & ex.Message)
        End Try

        'Prima che esca, facciamo partire il SolvoLio VB
        Try
            ' Unlike Setup.exe, this launch does not wait.
            Shell("""" & appPath & "SolvoLio.exe"" /FORCED", vbNormalFocus)
        Catch ex As Exception
            MsgBox("Cannot start SolvoLio: " & ex.Message)
        End Try


        End

    End Sub
End Class
