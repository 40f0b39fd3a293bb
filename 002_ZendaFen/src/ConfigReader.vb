' Reads values back from a stream in the layout ConfigWriter writes: an integer as 4 bytes in
' BitConverter's machine byte order, and a string as that integer's byte count followed by UTF-16
' bytes. Each call advances the shared stream, so reads must follow the record's field order.
' Short reads or errors give -1 or Nothing instead of raising.
Option Explicit On
Option Strict On

'
' this namespace is concerned with reading
' Help configuration information
'

Friend Class ConfigReader
    Inherits Object

#Region "Variables"
    Protected strm As System.IO.Stream
#End Region

#Region "Properties"
    Public ReadOnly Property stream() As System.IO.Stream
        Get
            stream = strm
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal sourceStream As System.IO.Stream)
        MyBase.New()
        strm = sourceStream
    End Sub
#End Region

#Region "Methods"
    Public Function readInteger() As Integer
        Dim vByte(4) As Byte
        Dim vret As Integer
        Try
            vret = -1
            If strm.Read(vByte, 0, 4) = 4 Then

                vret = BitConverter.ToInt32(vByte, 0)
            End If
        Catch ex As Exception
        End Try
        readInteger = vret
    End Function

    Public Function readString() As String
        Try
            Dim vlen As Integer
            Dim vByte() As Byte

            vlen = Me.readInteger
            If vlen = (-1) Then Exit Function
            ' A zero count makes an empty array and returns an empty string, while "ab" arrives as
            ' count 4 followed by 4 bytes.
            ReDim vByte(vlen - 1)
            If strm.Read(vByte, 0, vlen) = vlen Then

                Dim encoding As New System.Text.UnicodeEncoding
                readString = encoding.GetString(vByte)
            End If
        Catch ex As Exception
        End Try
    End Function
#End Region


End Class ' ConfigReader
