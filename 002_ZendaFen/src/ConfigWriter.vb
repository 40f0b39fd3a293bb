Option Explicit On
Option Strict On

'
' this namespace is concerned with writing/deleting
' Help configuration information
'

''' <summary>
''' Writes values at the stream's current position in the layout ConfigReader reads. The stream is
''' supplied and owned by the caller.
''' </summary>
Public Class ConfigWriter
    Inherits Object

#Region "Variables"
    Protected strm As System.IO.FileStream
#End Region

#Region "Properties"
    Public ReadOnly Property stream() As System.IO.FileStream
        Get
            stream = strm
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal targetStream As System.IO.FileStream)
        MyBase.New()
        strm = targetStream
    End Sub
#End Region

#Region "Methods"
    Public Sub writeInteger(ByVal number As Integer)
        Try
            ' BitConverter uses machine byte order, little-endian on x86 and x64, which matches
            ' ConfigReader.readInteger.
            Dim bytes() As Byte = BitConverter.GetBytes(number)
            strm.Write(bytes, 0, 4)
        Catch ex As Exception
            ' The caller's write of the whole record fails with it.
            Throw
        End Try
    End Sub

    Public Sub writeString(ByVal str As String)
        Try
            ' Nothing is written as an empty string: a zero length prefix followed by no bytes.
            If str Is Nothing Then str = ""

            Dim bytes() As Byte
            Dim vlen As Integer
            Dim encoding As New System.Text.UnicodeEncoding

            bytes = encoding.GetBytes(str)
            ' The prefix is a byte count, not a character count. Example: "abc" writes 6 followed
            ' by 6 bytes.
            vlen = bytes.Length

            writeInteger(vlen)
            strm.Write(bytes, 0, vlen)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Obtains the backup file name for a file.
    ''' </summary>
    ''' <param name="filePath">The file path</param>
    ''' <returns>The backup file path</returns>
    Public Shared Function getBackupFileName( _
                ByVal filePath As String) As String
        Dim bfpath As String
        Dim finf As New System.IO.FileInfo(filePath)
        bfpath = finf.DirectoryName
        Dim bfname As String = finf.Name
        'make sure there is a backslash in path
        If Not Right(bfpath, 1) = "\" Then
            bfpath &= "\"
        End If
        ' compose a backup file name simply by adding "~~" to the
        ' beginning and the end of the file name
        bfname = "~~" & bfname & "~~"

        ' Example: C:\Data\helpcoll.dat gives C:\Data\~~helpcoll.dat~~.
        getBackupFileName = bfpath & bfname
    End Function

    ''' <summary>
    ''' Backs up the file.
    ''' </summary>
    ''' <param name="filePath">The file path</param>
    Public Shared Sub backupFile( _
            ByVal filePath As String)

        Try
            ' Overwrites any earlier backup. A failed copy raises no error, but removes the older
            ' backup, so nothing is rebuilt or restored from a stale copy.
            System.IO.File.Copy(filePath, getBackupFileName(filePath), True)
        Catch ex As Exception
            deleteBackupFile(filePath)
        End Try
    End Sub

    ''' <summary>
    ''' Restores a filte from its backup
    ''' </summary>
    ''' <param name="filePath">The file path</param>
    Public Shared Sub restoreFromBackupFile( _
            ByVal filePath As String)

        Try
            System.IO.File.Copy(getBackupFileName(filePath), filePath, True)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Deletes a file backup.
    ''' </summary>
    ''' <param name="filePath">The file path</param>
    Public Shared Sub deleteBackupFile( _
            ByVal filePath As String)


        Try
            System.IO.File.Delete(getBackupFileName(filePath))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Removes from the stream (helpcoll.dat) a block of bytes determined
    ''' by its position (relative to FILE START) and length and updates the
    ''' stream's length accordingly (to stream.length - length).<br></br>
    ''' It does that by reading the backup of the original file and writing to the stream
    ''' everything in it untill useful data ends, after wich it skips the block and then
    ''' if more data is left, it writes it as well.<br></br>
    ''' This function returns 0 if succesfull.<br></br>
    ''' </summary>
    ''' <param name="position"></param>
    ''' <param name="length"></param>
    Public Function removeByteBlock(ByVal position As Long, _
                                    ByVal length As Integer) As Integer
        ' Requires a backup made by backupFile first, because the stream is rebuilt from the
        ' backup, not from its own content. Returns -1 after restoring from the backup on any
        ' failure.
        Dim fpath As String = ""
        Dim result As Integer
        Dim fs As System.IO.FileStream
        Dim buffer As Byte()
        Dim vl As Long
        ' The range locked below; the file shrinks, so the unlock must name the same range.
        Dim lockedLength As Long
        Try
            result = -1 ' failure
            ' our stream
            fpath = stream.Name
            ' now set up our streamreader
            fs = System.IO.File.OpenRead(getBackupFileName(fpath))
            ' lock the original file
            Try
                ' A failed lock is ignored and the rewrite goes ahead.
                lockedLength = stream.Length
                stream.Lock(0, lockedLength)
            Catch ex As Exception
            End Try
            ' erase the original file
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            ' Truncates first so the result is exactly the backup length minus length.
            stream.SetLength(0)
            ' ReDim buffer(1) gives a two-byte buffer, of which only the first byte is used.
            ReDim buffer(1)
            ' write all from the beginning until position-1
            For vl = 0 To position - 1
                ' A backup shorter than position ends the copy with a restore and -1.
                If fs.Read(buffer, 0, 1) = 0 Then
                    ' oops
                    Try
                        fs.Close()
                        stream.Unlock(0, lockedLength)
                    Catch ex As Exception
                    End Try
                    restoreFromBackupFile(fpath)
                    Return result
                End If
                stream.WriteByte(buffer(0))
            Next
            ' so now skip #length bytes
            fs.Seek(length, IO.SeekOrigin.Current)
            ' and copy the rest from the old file to the stream
            Do While fs.Position < fs.Length
                If fs.Read(buffer, 0, 1) = 0 Then
                    ' oops
                    Try
                        fs.Close()
                        stream.Unlock(0, lockedLength)
                    Catch ex As Exception
                    End Try
                    restoreFromBackupFile(fpath)
                    Return result
                End If
                stream.WriteByte(buffer(0))
            Loop
            ' close the backup file
            Try
                fs.Close()
                stream.Unlock(0, lockedLength)
            Catch ex As Exception
            End Try

            result = 0 ' success
        Catch ex As Exception
            Try
                fs.Close()
                stream.Unlock(0, lockedLength)
            Catch
            End Try
            ' This path also covers a backup that could not be opened. In that case the Close call
            ' throws and is swallowed.
            restoreFromBackupFile(fpath)
        End Try
        removeByteBlock = result
    End Function
#End Region

End Class ' ConfigWriter
