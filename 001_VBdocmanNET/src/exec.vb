Imports System.IO

''' <summary>
''' Runs user-defined follow-up commands through a temporary batch file and logs what they print.
''' </summary>
Module exec

    ' Declaration of the ShellExecute function
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, _
                            ByVal lpszOp As String, _
                            ByVal lpszFile As String, _
                            ByVal lpszParams As String, _
                            ByVal LpszDir As String, _
                            ByVal FsShowCmd As Integer) As Integer

    ' Function that retrieves a handle to the desktop. Returns the desktop window handle.
    Public Declare Function GetDesktopWindow Lib "user32" () As Integer

    ' Show window flag
    Public Const SW_SHOWNORMAL As Integer = 1

    ' Macro executor
    Friend Sub Exec(ByVal cmds As String)
        Dim batchFile As String
        Try
            ' The file has a fixed name in the output directory, so every run overwrites the
            ' previous one.
            batchFile = Globals.outputPath
            Dim cmd, batch As String
            Dim ind As Long
            Dim output As String
            Dim justExec As Boolean

            ' Prepare temporary batch file name
            If Right(batchFile, 1) = "\" Then
                batchFile &= "execAfter.bat"
            Else
                batchFile &= "\execAfter.bat"
            End If

            ' Prepare batch file contents
            batch = "@echo off" & vbCr
            ' Commands are separated by CR. Blank lines are dropped.
            While cmds <> ""
                ind = InStr(1, cmds, vbCr)
                If ind = 0 Then
                    cmd = cmds
                    cmds = ""
                Else
                    cmd = Left(cmds, ind - 1)
                    cmds = Mid(cmds, ind + 1)
                End If
                cmd = Trim(cmd)
                If cmd <> "" Then
                    ' Each command is echoed first, so the log shows it before its output. A
                    ' leading "@" skips the echo, following the batch convention. The echoed
                    ' copy has its redirections and pipes escaped, so the echo only shows them.
                    If Left(cmd, 1) <> "@" Then
                        Dim shown As String = cmd
                        For Each special As String In New String() {"^", "&", "|", "<", ">"}
                            shown = Replace(shown, special, "^" & special)
                        Next
                        batch &= "echo " & shown
                        batch &= vbCr
                    End If
                    batch &= cmd
                    batch &= vbCr
                End If
            End While

            ' Create and execute batch file
            If saveToFile(batchFile, batch, False) <> 0 Then
                addToLog("ERROR: Cannot create or execute batch file.")
                Exit Sub
            End If
            justExec = ExecCmd(batchFile, output)

            addToLog(output)

        Catch ex As Exception
            addToLog("ERROR: Cannot create and execute batch file.")
            Exit Sub
        End Try

        ' Dump temporary batch file
        For i As Integer = 0 To 10
            Try
                File.Delete(batchFile)
                Exit For
            Catch ex1 As Exception
                If i < 10 Then
                    Threading.Thread.Sleep(100)
                Else
                    addToLog("WARNING: Cannot delete temporary batch (" & batchFile & ") file. " & ex1.Message)
                    Exit For
                End If
            End Try
        Next
    End Sub

    ' Command executor
    Friend Function ExecCmd(ByVal cmdline As String, ByRef output As String) As Boolean
        Try
            output = ""

            ' Execute command
            Dim prc As New Process
            prc.StartInfo.FileName = cmdline
            prc.StartInfo.RedirectStandardOutput = True
            prc.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            prc.StartInfo.CreateNoWindow = True
            prc.StartInfo.UseShellExecute = False
            prc.Start()

            ' If it redirects output at all
            Dim mySR As StreamReader = prc.StandardOutput
            ' Read the output before waiting. Waiting first can block if the child fills the
            ' output pipe. Only standard output is captured.
            output = mySR.ReadToEnd()
            prc.WaitForExit()
            prc.Close()
            output = Replace(output, vbCrLf, vbLf)
            output = Replace(output, vbLf, vbCrLf)

            ' True means the process ran. Its exit code is not checked.
            Return (True)
        Catch ex As Exception
            addToLog("ERROR: Cannot execute " & cmdline & ".")
            addToLog("Shell failed. Error: " & ex.Message)
            Return (False)
        End Try
    End Function

End Module
