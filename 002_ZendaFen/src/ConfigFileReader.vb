Option Explicit On
Option Strict On

Imports System.Xml

'
' this namespace is concerned with reading
' information from a help collection file
'

''' <summary>
''' Reads one namespace and its titles, filters and plugins from an XML config file. The file stays
''' open read-only, shared for reading, until close is called.
''' </summary>
Friend Class ConfigFileReader
    Inherits Object

#Region "Variables"
    Private fs As System.IO.FileStream
#End Region

#Region "Constructors"
    Public Sub New(ByVal configFile As String)
        MyBase.New()
        fs = New System.IO.FileStream(configFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Closes the stream associated with the file on wich this object works.
    ''' </summary>
    Public Sub close()
        Try
            fs.Close()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Sets a reader to the first occurence of a tag with the specified name,
    ''' starting with the reader's current node.
    ''' </summary>
    ''' <param name="reader">The reader to use</param>
    ''' <param name="tagName">The name of the tag on wich to stop</param>
    ''' <returns>True if a tag was found, false if not (or if on error)</returns>
    Private Function setReaderToNextTag( _
                ByVal reader As System.Xml.XmlTextReader, _
                ByVal tagName As String) As Boolean

        Dim fOK As Boolean
        Try
            fOK = False
            Do
                ' The current node is checked first, so calling again without advancing returns
                ' the same element.
                If reader.NodeType = XmlNodeType.Element And reader.Name = tagName Then
                    fOK = True
                    Exit Do
                End If
            Loop While reader.Read
        Catch ex As Exception
        End Try
        setReaderToNextTag = fOK
    End Function


    ''' <summary>
    ''' Returns Nothing when the attribute is absent. The reader is moved back onto the element
    ''' either way.
    ''' </summary>
    Private Function getAttributeValueAtCurrentTag( _
                        ByVal reader As System.Xml.XmlTextReader, _
                        ByVal attributeName As String) As String
        Dim attrValue As String
        Try
            reader.MoveToElement()
            If reader.HasAttributes Then
                If reader.MoveToAttribute(attributeName) Then
                    attrValue = reader.Value
                End If
            End If
            reader.MoveToElement()
        Catch ex As Exception
        End Try
        getAttributeValueAtCurrentTag = attrValue
    End Function

    ''' <summary>
    ''' Gets the value of the next tag with the given name after
    ''' the reader's current position.<br/>
    ''' If the value cannot be read (basically if there is no next tag with
    ''' that name, or if an erorr occurs), Nothing will be returned.
    ''' </summary>
    ''' <param name="reader">The reader to use</param>
    ''' <param name="tagName">The tag name</param>
    ''' <returns>The desired value or Nothing on error / tag not found</returns>
    Private Function getNextTagValue( _
                ByVal reader As System.Xml.XmlTextReader, _
                ByVal tagName As String) As String
        Dim tagValue As String
        Try
            ' Reads before checking, so unlike setReaderToNextTag the current node itself is never
            ' matched. Returns Nothing when no such element follows.
            Do While reader.Read()
                If reader.NodeType = XmlNodeType.Element And reader.Name = tagName Then
                    ' ReadElementString throws on an element holding child elements. The catch
                    ' then leaves the result Nothing.
                    tagValue = reader.ReadElementString()
                    ' Trims space, tab, CR, LF and NUL from both ends only; whitespace inside the
                    ' value is kept.
                    tagValue = tagValue.Trim(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, ControlChars.NullChar})
                    Exit Do
                End If
            Loop
        Catch ex As Exception
        End Try
        getNextTagValue = tagValue
    End Function

    Private Function getNextTagValueFromString( _
                str As String, _
                ByVal tagName As String) As String
        Try
            Dim sr As New System.IO.StringReader(str)
            ' Each call parses the fragment from its start, so field order inside the element does
            ' not matter and the first match in document order wins.
            Dim rdr As New System.Xml.XmlTextReader(sr)
            getNextTagValueFromString = getNextTagValue(rdr, tagName)
            rdr.Close()
            sr.Close()
        Catch ex As Exception
        End Try
    End Function

#End Region

#Region "Readers"
    ''' <summary>
    ''' Gets the current namespace or nothing if current namespace cannot be read.
    ''' </summary>
    Public Function getNamespace() As HelpNamespace
        Dim hnamespace As HelpNamespace = Nothing
        Try
            ' Rewinds like the other readers, so it can follow them on the same open file.
            fs.Seek(0, IO.SeekOrigin.Begin)
            Dim xmlR As New System.Xml.XmlTextReader(fs)
            xmlR.XmlResolver = Nothing
            xmlR.WhitespaceHandling = WhitespaceHandling.None
            xmlR.Read()
            ' Returns Nothing when there is no namespace element or reading fails.
            If Not setReaderToNextTag(xmlR, "namespace") Then Exit Function
            ' ReadOuterXml copies the whole element and moves the reader past it. Its fields are
            ' then parsed from that copy.
            Dim str As String = xmlR.ReadOuterXml

            hnamespace = New HelpNamespace
            Dim vt As String = getNextTagValueFromString(str, "name")
            ' Missing fields keep their defaults: an empty name and path, and a description of
            ' Nothing.
            If Not vt Is Nothing Then
                hnamespace.namespaceName = vt
            End If
            vt = getNextTagValueFromString(str, "file")
            If Not vt Is Nothing Then
                hnamespace.hxcPath = vt
            End If
            vt = getNextTagValueFromString(str, "description")
            If Not vt Is Nothing Then
                hnamespace.description = vt
            End If
            getNamespace = hnamespace
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Gets the titles in the config file.
    ''' </summary>
    Public Function getTitles() As Microsoft.VisualBasic.Collection
        Dim col As New Microsoft.VisualBasic.Collection
        Try
            ' Rewinds so that the getters can be called in any order on the same open file.
            fs.Seek(0, IO.SeekOrigin.Begin)
            Dim xmlR As New System.Xml.XmlTextReader(fs)
            xmlR.XmlResolver = Nothing
            xmlR.WhitespaceHandling = WhitespaceHandling.None
            xmlR.Read()
            Do Until xmlR.EOF
                ' ReadOuterXml leaves the reader on the node after the element, which
                ' setReaderToNextTag checks first, so adjacent titles are all found.
                If Not setReaderToNextTag(xmlR, "title") Then Exit Do
                Dim str As String = xmlR.ReadOuterXml

                Dim htitle As New HelpTitle
                Dim vt As String = getNextTagValueFromString(str, "name")
                If Not vt Is Nothing Then
                    htitle.name = vt
                End If
                vt = getNextTagValueFromString(str, "titleFile")
                If Not vt Is Nothing Then
                    htitle.titleFile = vt
                End If
                vt = getNextTagValueFromString(str, "indexFile")
                If Not vt Is Nothing Then
                    htitle.indexFile = vt
                End If
                vt = getNextTagValueFromString(str, "queryFile")
                If Not vt Is Nothing Then
                    htitle.queryFile = vt
                End If
                vt = getNextTagValueFromString(str, "attrFile")
                If Not vt Is Nothing Then
                    htitle.attrFile = vt
                End If
                vt = getNextTagValueFromString(str, "langId")
                If Not vt Is Nothing Then
                    ' Integer.Parse throws on a non-numeric langId. The outer catch then ends the
                    ' loop, keeping only the titles collected before it.
                    htitle.langID = Integer.Parse(vt)
                End If
                Try
                    ' Items are added without a key, so duplicates are kept in file order.
                    col.Add(htitle, Nothing, Nothing, Nothing)
                Catch ex As Exception
                End Try
            Loop
        Catch ex As Exception
        End Try
        getTitles = col
    End Function

    ''' <summary>
    ''' Gets the filters in the config file.
    ''' </summary>
    Public Function getFilters() As Microsoft.VisualBasic.Collection
        Dim col As New Microsoft.VisualBasic.Collection
        Try
            fs.Seek(0, IO.SeekOrigin.Begin)
            Dim xmlR As New System.Xml.XmlTextReader(fs)
            xmlR.XmlResolver = Nothing
            xmlR.WhitespaceHandling = WhitespaceHandling.None
            xmlR.Read()
            Do Until xmlR.EOF
                If Not setReaderToNextTag(xmlR, "filter") Then Exit Do
                Dim str As String = xmlR.ReadOuterXml

                Dim hfilter As New HelpFilter
                Dim vt As String = getNextTagValueFromString(str, "name")
                If Not vt Is Nothing Then
                    hfilter.name = vt
                End If
                vt = getNextTagValueFromString(str, "query")
                If Not vt Is Nothing Then
                    hfilter.query = vt
                End If
                Try
                    col.Add(hfilter, Nothing, Nothing, Nothing)
                Catch ex As Exception
                End Try
            Loop
        Catch ex As Exception
        End Try
        getFilters = col
    End Function


    ''' <summary>
    ''' Gets the plugins in the config file.
    ''' </summary>
    Public Function getPlugins() As Microsoft.VisualBasic.Collection
        Dim col As New Microsoft.VisualBasic.Collection
        Try
            fs.Seek(0, IO.SeekOrigin.Begin)
            Dim xmlR As New System.Xml.XmlTextReader(fs)
            xmlR.XmlResolver = Nothing
            xmlR.WhitespaceHandling = WhitespaceHandling.None
            xmlR.Read()
            Do Until xmlR.EOF
                If Not setReaderToNextTag(xmlR, "plugin") Then Exit Do
                Dim str As String = xmlR.ReadOuterXml

                Dim hplug As New HelpPlugin
                ' Only parentNamespace is read here; the other plugin fields stay empty strings.
                Dim vt As String = getNextTagValueFromString(str, "parentNamespace")
                If Not vt Is Nothing Then
                    hplug.parentNamespace = vt
                End If
                Try
                    col.Add(hplug, Nothing, Nothing, Nothing)
                Catch ex As Exception
                End Try
            Loop
        Catch ex As Exception
        End Try
        getPlugins = col
    End Function
#End Region


End Class ' ConfigFileReader
