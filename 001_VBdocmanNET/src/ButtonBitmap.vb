' Sets an Office command bar control's picture to a face bitmap with a transparency mask by
' putting both on the clipboard and calling PasteFace late-bound. Option Strict Off is what
' permits those late-bound calls. The file and resource overloads load the bitmaps and hand them
' to the Bitmap overload, which turns each into a DIB stream without its file header. On the first
' call, getFormatNames finds the clipboard format names the host uses for face and mask and keeps
' them in shared fields, so later calls reuse them.
Option Strict Off
Option Explicit On 
Imports Microsoft.Office.Core
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports Microsoft.Win32
Imports System.IO
Imports System.Resources
Imports System.Reflection

Friend Class ButtonBitmap


    ''' <summary>
    ''' These are shared by every call. getFormatNames assigns defaults before probing, so after the
    ''' first call they are never empty and the discovery is not repeated.
    ''' </summary>
    Private Shared faceFormatName As String = ""
    Private Shared maskFormatName As String = ""

    ' take the Device Independent bitmap from the bmp
    ' and write everything after the 14th byte to a new stream
    Private Shared Function DibToMemoryStream(ByVal bmp As Bitmap) As MemoryStream
        Dim dibMem As New MemoryStream
        ' If any step fails, the empty Catch falls through and the function returns Nothing.
        Try
            bmp.Save(dibMem, System.Drawing.Imaging.ImageFormat.Bmp)
            Dim bytes() As Byte = dibMem.GetBuffer()
            ' Remove the first BITMAPFILEHEADER that is 14 bytes long.
            Dim dibBits(CInt(dibMem.Length - 14)) As Byte
            ' GetBuffer can return more bytes than were written, so the copy length comes from
            ' dibMem.Length. For example, a 1000-byte saved BMP gives 986 copied bytes starting at
            ' the BITMAPINFOHEADER.
            Array.Copy(bytes, bytes.GetLowerBound(0) + 14, dibBits, dibBits.GetLowerBound(0), CInt(dibMem.Length - 14))
            dibMem = New MemoryStream(dibBits)
            Return dibMem
        Catch ex As Exception
        End Try

    End Function

    Public Shared Sub copyButtonTransBitmap(ByVal faceFile As String, ByVal maskFile As String, ByVal button As CommandBarControl)
        Dim faceBitmap As Bitmap
        Dim maskBitmap As Bitmap
        Try
            faceBitmap = New Bitmap(faceFile)
            maskBitmap = New Bitmap(maskFile)
            copyButtonTransBitmap(faceBitmap, maskBitmap, button)
        Catch ex As Exception
        Finally
            Try
                ' Either bitmap may be Nothing if loading failed, so the Dispose calls sit in
                ' their own Try.
                faceBitmap.Dispose()
                maskBitmap.Dispose()
            Catch ex As Exception

            End Try
        End Try

    End Sub
    Public Shared Sub copyButtonTransBitmap(ByVal resFile As String, ByVal face As String, ByVal mask As String, ByVal button As CommandBarControl)
        Dim faceBitmap As Bitmap
        Dim maskBitmap As Bitmap
        Try
            ' resFile is a resource base name in the executing assembly, and face and mask are
            ' keys within it.
            Dim ResMan As New ResourceManager(resFile, System.Reflection.Assembly.GetExecutingAssembly)
            faceBitmap = ResMan.GetObject(face)
            maskBitmap = ResMan.GetObject(mask)
            copyButtonTransBitmap(faceBitmap, maskBitmap, button)
        Catch ex As Exception

        Finally
            Try
                faceBitmap.Dispose()
                maskBitmap.Dispose()
            Catch ex As Exception

            End Try
        End Try

    End Sub
    Public Shared Sub copyButtonTransBitmap(ByVal faceBitmap As Bitmap, ByVal maskBitmap As Bitmap, ByVal button As CommandBarControl)
        Dim dataObj As New DataObject
        Dim faceStream As New MemoryStream
        Dim maskStream As New MemoryStream
        Try
            faceStream = DibToMemoryStream(faceBitmap)
            maskStream = DibToMemoryStream(maskBitmap)
            getFormatNames(button, faceBitmap)
            ' A plain DIB is offered next to the face and mask streams.
            dataObj.SetData(DataFormats.Dib, faceBitmap)
            dataObj.SetData(faceFormatName, faceStream)
            dataObj.SetData(maskFormatName, maskStream)
            Clipboard.SetDataObject(dataObj)
            CType(button, Object).PasteFace()
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub getFormatNames(ByVal button As CommandBarControl, ByVal faceBitmap As Bitmap)
        Dim dataObj As DataObject
        Dim format As String
        Dim ex As Exception
        Dim bytes() As Byte
        Dim stream As MemoryStream
        Try
            ' The defaults below remain as fallbacks if the probe finds nothing.
            If faceFormatName <> "" And maskFormatName <> "" Then Exit Sub
            faceFormatName = "Toolbar Button Face"
            maskFormatName = "Toolbar Button Mask"
            Try
                dataObj = New DataObject
                dataObj.SetData(DataFormats.Dib, faceBitmap)
                Clipboard.SetDataObject(dataObj)
                ' Pasting a plain DIB first gives the button a face, so the CopyFace that follows
                ' puts the host's own face and mask formats on the clipboard.
                CType(button, Object).PasteFace()
            Catch ex
            End Try
            CType(button, Object).CopyFace()
            dataObj = Clipboard.GetDataObject
            For Each format In dataObj.GetFormats()
                Select Case format
                    Case DataFormats.Dib
                    Case DataFormats.Palette
                    Case DataFormats.Bitmap
                    Case Else
                        Try
                            ' Formats whose data is not a MemoryStream throw here and are skipped
                            ' by the inner Catch.
                            stream = dataObj.GetData(format)
                            bytes = stream.ToArray
                            ' A BITMAPINFOHEADER is 40 bytes and begins with its own size. Byte 14
                            ' is the low byte of biBitCount, so a value of 1 marks the 1-bit mask
                            ' and any other depth marks the face.
                            If bytes(0) = 40 Then ' stream contains a bitmap header
                                If bytes(14) = 1 Then ' mask stream must be 1 index color
                                    maskFormatName = format
                                Else
                                    faceFormatName = format
                                End If
                            End If
                        Catch ex
                        End Try
                End Select
            Next
        Catch ex

        End Try
    End Sub
End Class
