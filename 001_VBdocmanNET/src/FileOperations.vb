' Writes text to a file, either replacing it or appending to it, and turns any write failure into
' a prompt that decides whether to retry or give up. Both writers convert line endings to CRLF,
' choose the encoding from the shared outputEncoding setting, and loop for as long as FileErrors
' answers retry. Choosing cancel also sets the shared Globals.stopped flag. Silent mode skips the
' prompt and reports failure at once.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text

Module FileOperations

    Public Enum oEncoding
        utf_8
        none
    End Enum

    ''' <summary>
    ''' Shared by both writers: utf_8 goes through File.CreateText or File.AppendText, and any other
    ''' value uses Encoding.Default.
    ''' </summary>
    Public outputEncoding As oEncoding = oEncoding.utf_8

    ' 0 = retry
    ' 1 = ignore
    ' 2 = cancel / abort
    ' 3 = other
    Public Function FileErrors(ByVal filename As String, ByVal ex As Exception, Optional ByVal operation As String = "reading") As Integer
        ' The dialog offers only Retry and Cancel, so in practice the result is 0 or 2; the other
        ' branches handle results this button set does not produce.
        Dim mstyle As Integer = MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel + MsgBoxStyle.DefaultButton1
        Dim Msg As String = ex.Message
        Dim intResult As MsgBoxResult = MsgBox(Msg, CType(mstyle, MsgBoxStyle), "Error " + operation + " " + filename + " file")
        Select Case intResult
            Case MsgBoxResult.Ok, MsgBoxResult.Retry, MsgBoxResult.Yes
                Return 0
            Case MsgBoxResult.Ignore
                Return 1
            Case MsgBoxResult.Cancel, MsgBoxResult.Abort, MsgBoxResult.No
                Globals.stopped = True
                Return 2
            Case Else
                Return 3
        End Select
    End Function

    ' 0 = OK
    ' 1 = Cancel
    ' 2 = Failure
    Public Function saveToFile(ByVal filename As String, ByVal text As String, Optional ByVal silent As Boolean = False) As Integer
        Dim isError As Boolean = True
        Dim errCode As Integer = 2
        Dim resCode As Integer
        Dim sw As StreamWriter

        ' Two passes give every line break as CRLF: "a\r\nb\rc" first becomes "a\rb\rc", then
        ' "a\r\nb\r\nc". A lone LF is left unchanged.
        text = Replace(text, vbCrLf, vbCr)
        text = Replace(text, vbCr, vbCrLf)

        ' Only a retry answer sets isError again, so each pass reopens and rewrites the whole text
        ' from the start.
        Do While isError
            isError = False
            Try
                Select Case outputEncoding
                    Case oEncoding.utf_8
                        sw = File.CreateText(filename)
                    Case Else
                        sw = New StreamWriter(filename, False, Encoding.Default)
                End Select
                sw.Write(text)
                sw.Close()
                errCode = 0
            Catch ex As Exception
                ' The file is let go first, so a retry can open it again.
                Try : sw.Close() : Catch : End Try
                If silent Then
                    ' With silent set, code 3 reaches Case Else, so the function returns 2 without
                    ' showing anything.
                    resCode = 3
                Else
                    resCode = FileErrors(filename, ex, "saving")
                End If
                ' Ignore and cancel both return 1. Only an unexpected answer or silent mode
                ' returns 2.
                Select Case resCode
                    Case 0
                        isError = True
                    Case 1
                        errCode = 1
                        Return (errCode)
                    Case 2
                        errCode = 1
                        Return (errCode)
                    Case Else
                        errCode = 2
                        Return (errCode)
                End Select
            End Try
        Loop

        Return (errCode)
    End Function

    ' 0 = OK
    ' 1 = cancel
    ' 2 = Failure
    Public Function appendToFile(ByVal filename As String, ByVal text As String, Optional ByVal silent As Boolean = False) As Integer
        Dim isError As Boolean = True
        Dim errCode As Integer = 2
        Dim resCode As Integer
        Dim sw As StreamWriter

        ' Same normalization and retry loop as saveToFile, but the stream is opened for appending,
        ' so earlier contents are kept. The prompt still says "saving".
        text = Replace(text, vbCrLf, vbCr)
        text = Replace(text, vbCr, vbCrLf)

        Do While isError
            isError = False
            Try
                Select Case outputEncoding
                    Case oEncoding.utf_8
                        sw = File.AppendText(filename)
                    Case Else
                        sw = New StreamWriter(filename, True, Encoding.Default)
                End Select
                sw.Write(text)
                sw.Close()
                errCode = 0
            Catch ex As Exception
                Try : sw.Close() : Catch : End Try
                If silent Then
                    resCode = 3
                Else
                    resCode = FileErrors(filename, ex, "saving")
                End If
                Select Case resCode
                    Case 0
                        isError = True
                    Case 1
                        errCode = 1
                        Return (errCode)
                    Case 2
                        errCode = 1
                        Return (errCode)
                    Case Else
                        errCode = 2
                        Return (errCode)
                End Select
            End Try
        Loop

        Return (errCode)
    End Function

End Module
