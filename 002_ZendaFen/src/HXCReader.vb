' Opens a help collection file for shared reading and takes one value from its XML: the File
' attribute of the first TOCDef element. getTOC walks the stream forward with setReaderToNextTag
' and reads the attribute with getAttributeValueAtCurrentTag. It then closes the stream, so each
' instance answers a single getTOC call.
Option Explicit On
Option Strict On

Imports System.Xml

'
' this namespace is concerned with reading
' information from help collection files
'

Friend Class HXCReader
    Inherits Object

#Region "Variables"
    Private fs As System.IO.FileStream
#End Region

#Region "Constructors"
    Public Sub New(ByVal hxcFile As String)
        MyBase.New()
        fs = New System.IO.FileStream(hxcFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
    End Sub
#End Region

#Region "Helpers"
    Private Function setReaderToNextTag(ByVal reader As System.Xml.XmlTextReader, _
                                        ByVal tagName As String) As Boolean

        Dim fOK As Boolean
        Try
            fOK = False
            ' The current node is tested before reading on, so a reader already on a matching
            ' element stays there; the end of input or a parse error gives False.
            Do
                If reader.NodeType = XmlNodeType.Element And reader.Name = tagName Then
                    fOK = True
                    Exit Do
                End If
            Loop While reader.Read
        Catch ex As Exception
        End Try
        setReaderToNextTag = fOK
    End Function

    Private Function getAttributeValueAtCurrentTag(ByVal reader As System.Xml.XmlTextReader, _
                                    ByVal attributeName As String) As String
        Dim attrValue As String
        Try
            reader.MoveToElement()
            If reader.HasAttributes Then
                If reader.MoveToAttribute(attributeName) Then
                    attrValue = reader.Value
                End If
            End If
            ' Returning to the element lets later reads go on from the element rather than from
            ' inside its attributes.
            reader.MoveToElement()
        Catch ex As Exception
        End Try
        getAttributeValueAtCurrentTag = attrValue
    End Function

#End Region

#Region "Methods"
    Public Function getTOC() As String
        Dim res As String = ""
        Try
            Dim reader As New System.Xml.XmlTextReader(fs)
            reader.XmlResolver = Nothing
            reader.WhitespaceHandling = WhitespaceHandling.None
            reader.Read()
            ' No TOCDef gives an empty string, while a TOCDef without a File attribute gives
            ' Nothing.
            If Not setReaderToNextTag(reader, "TOCDef") Then Return res
            res = getAttributeValueAtCurrentTag(reader, "File")
        Catch ex As Exception
        End Try
        ' The file is read once, so it is let go here.
        fs.Close()
        getTOC = res
    End Function
#End Region

End Class ' HXCReader
