' Turns a collection of XML documentation comment lines into the parts a documentation generator
' asks for: summary, remarks, returns, example, see-also and exception lists, the parameter list,
' settings groups and user-defined tags. Setting comment joins the lines under one root element.
' Outside the comment editor it also swaps code tags for text markers, then escapes the code spans
' and stores the result in commentString. Every getter opens its own XmlTextReader over that
' string, so getters can run in any order, but only after comment is set. isInCommentEditor must
' be set before comment, and the five user tag names are captured from Globals when comment is
' set. Parse errors are swallowed, so malformed input gives Nothing, "" or partial lists rather
' than an exception.
Option Strict Off
Option Explicit On 

Imports EnvDTE
Imports System
Imports System.Xml
Imports System.IO

Public Class XmlCommentParser
    Implements CommentParser

    ''' <summary>
    ''' Backing field for isInCommentEditor. It is read by the comment setter, by insertEOLinCode
    ''' and by unescapeXML, so changing it after comment is set affects only how later getters
    ''' decode their results.
    ''' </summary>
    Dim isInCE As Boolean = False
    ''' <summary>
    ''' The wrapped, marker-substituted comment built by the comment setter and read by every
    ''' getter. Until comment is set it is Nothing, so a getter fails while building its reader and
    ''' its Catch returns the default value.
    ''' </summary>
    Private commentString As String

    Public Property isInCommentEditor() As Boolean Implements CommentParser.isInCommentEditor
        Get
            isInCommentEditor = isInCE
        End Get
        Set(ByVal Value As Boolean)
            isInCE = Value
        End Set
    End Property

    Private mvarcomment As Collection
    Public Property comment() As Collection Implements CommentParser.comment
        Get
            comment = mvarcomment
        End Get
        Set(ByVal Value As Collection)
            mvarcomment = Value

            ' The lines are wrapped in one root element because XmlTextReader accepts a single
            ' root; several top-level tags such as <summary> and <param> would stop the parse.
            ' An empty collection gives "<xml_comment></xml_comment>", and the getters then
            ' find no tags.
            commentString = "<xml_comment>"
            ' isFirst keeps a newline from being put before the first line, so vbNewLine appears
            ' only between lines.
            Dim isFirst As Boolean = True
            Dim str As String
            For Each str In Value
                If isFirst Then
                    commentString = commentString & str
                    isFirst = False
                Else
                    commentString = commentString & vbNewLine & str
                End If
            Next
            commentString = commentString & "</xml_comment>"

            ' Outside the comment editor, <code> and <c> tags become plain-text markers, so their
            ' contents are no longer parsed as child elements. The $C$ markers are not processed
            ' further and reach callers as literal text.
            If Not isInCommentEditor Then
                commentString = Replace(commentString, "<code>", "$CODE$")
                commentString = Replace(commentString, "</code>", "$END-CODE$")
                commentString = Replace(commentString, "<c>", "$C$")
                commentString = Replace(commentString, "</c>", "$END-C$")
            End If
            ' Must run after the marker substitution, because it looks for the $CODE$ spans. It
            ' escapes everything inside them, so a character such as < in a code sample no longer
            ' breaks the XML parse.
            commentString = insertEOLinCode(commentString)

            ' The user tag names are copied from Globals here, so a later change in Globals is
            ' seen only after comment is set again.
            updateUserNames()
        End Set
    End Property

    'parameters used below
    Dim user1 As String
    ''' <summary>
    ''' Tag names for the five user-defined sections, filled by updateUserNames; each getUserN skips
    ''' the parse when its name is blank.
    ''' </summary>
    Dim user2 As String
    Dim user3 As String
    Dim user4 As String
    Dim user5 As String

    Private Sub updateUserNames()
        user1 = Globals.user1Name
        user2 = Globals.user2Name
        user3 = Globals.user3Name
        user4 = Globals.user4Name
        user5 = Globals.user5Name
    End Sub

    ''' <summary>
    ''' The wrapper for the code element being documented; getParamList uses its TypeName and
    ''' getParamCollection to list the real parameters.
    ''' </summary>
    Private parsedW As Wrapper
    Public Property parsedWrapper() As Wrapper Implements CommentParser.parsedWrapper
        Get
            parsedWrapper = parsedW
        End Get
        Set(ByVal Value As Wrapper)
            parsedW = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads forward from the reader's current position to the first element with the given name
    ''' and returns its inner markup, unescaped; child tags stay in the text as markup. If no such
    ''' element exists, or the parse fails, value is never assigned and Nothing is returned, so
    ''' getters built on this can return Nothing rather than "".
    ''' </summary>
    Private Function getNextTagValue(ByVal reader As XmlTextReader, ByVal tagName As String) As String
        Dim value As String

        Try
            Do While reader.Read()
                If reader.NodeType = XmlNodeType.Element And reader.Name = tagName Then
                    ' ReadInnerXml returns the content as markup, so text comes back with entities
                    ' such as &lt;, which unescapeXML decodes; it also moves the reader past the
                    ' element.
                    value = reader.ReadInnerXml
                    value = unescapeXML(value)
                    Exit Do
                End If
            Loop
        Catch e As Exception
            'well move along ...
        End Try

        getNextTagValue = value
    End Function

    ''' <summary>
    ''' Unlike getNextTagValue, this tests the current node before calling Read. That matters in the
    ''' list loops: ReadInnerXml leaves the reader on the node after the end tag, and a matching tag
    ''' sitting right there must not be skipped. Returns False at the end of input or on a parse
    ''' error.
    ''' </summary>
    Private Function setReaderToNextTag(ByVal reader As XmlTextReader, ByVal tagName As String) As Boolean
        Dim nextTagFound As Boolean
        Try
            nextTagFound = False
            Do
                If reader.NodeType = XmlNodeType.Element And reader.Name = tagName Then
                    nextTagFound = True
                    Exit Do
                End If
            Loop While reader.Read()
        Catch e As Exception
            'shucks
        End Try
        setReaderToNextTag = nextTagFound
    End Function

    ''' <summary>
    ''' Expects the reader to be on an element placed by setReaderToNextTag; MoveToElement makes
    ''' ReadInnerXml read the element, not an attribute. ReadInnerXml also advances past the end
    ''' tag, which moves the list loops forward. With no Try here, an error ends the caller's loop
    ''' through the caller's Catch, keeping the items already collected.
    ''' </summary>
    Private Function getValueOfCurrentTag(ByVal reader As XmlTextReader) As String
        Dim value As String

        reader.MoveToElement()
        value = reader.ReadInnerXml
        value = unescapeXML(value)

        getValueOfCurrentTag = value
    End Function

    ''' <summary>
    ''' Returns Nothing when the attribute is absent or an error occurs, and callers test for
    ''' Nothing to decide whether to fill a field. The final MoveToElement puts the reader back on
    ''' the element, so the attribute and content reads can follow one another.
    ''' </summary>
    Private Function getAttributeValueAtCurrentTag(ByVal reader As XmlTextReader, ByVal attributeName As String) As String
        Dim value As String
        Try
            reader.MoveToElement()
            If reader.HasAttributes Then
                If reader.MoveToAttribute(attributeName) = True Then
                    value = reader.Value
                    value = unescapeXML(value)
                End If
            End If
            reader.MoveToElement()
        Catch e As Exception
            'well forget about it then
        End Try
        getAttributeValueAtCurrentTag = value
    End Function


    ''' <summary>
    ''' Like the other single-tag getters, this reads only the first &lt;same&gt; element and
    ''' ignores any later ones. The "" default survives only if building the reader fails; a missing
    ''' tag gives Nothing from getNextTagValue.
    ''' </summary>
    Public Function getSame() As String Implements CommentParser.getSame
        Dim value As String
        Try
            value = ""
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, "same")
        Catch e As Exception
            'well forget about it then
        End Try
        getSame = value
    End Function

    ''' <summary>
    ''' Collects each &lt;seealso&gt; element as a ListItem with name from cref and label from its
    ''' content, for example &lt;seealso cref="Foo"&gt;the foo&lt;/seealso&gt; gives name "Foo" and
    ''' label "the foo". Elements without a cref are not added.
    ''' </summary>
    Public Function getSeeList() As Collection Implements CommentParser.getSeeList
        Dim seeList As Collection
        seeList = New Collection()
        Try
            Dim item As ListItem
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            ' Moves onto the <xml_comment> root, so the first setReaderToNextTag test sees a real
            ' node rather than the reader's initial state.
            reader.Read()

            Do While Not reader.EOF
                If Not setReaderToNextTag(reader, "seealso") Then
                    Exit Do
                End If
                item = New ListItem
                Dim label As String
                Dim name_ As String

                name_ = getAttributeValueAtCurrentTag(reader, "cref")
                label = getValueOfCurrentTag(reader)
                If Not (label Is Nothing) Then
                    item.label = label
                End If
                If Not (name_ Is Nothing) Then
                    item.name = name_
                    Try
                        seeList.Add(item)
                    Catch e As Exception

                    End Try
                End If
            Loop
        Catch e As Exception
            'well forget about it then
        End Try
        getSeeList = seeList
    End Function

    ''' <summary>
    ''' Same walk as getSeeList, over &lt;exception&gt; elements, with cref as the name and the
    ''' element content as the label.
    ''' </summary>
    Public Function getExceptionsList() As Collection Implements CommentParser.getExceptionsList
        Dim exList As Collection
        exList = New Collection()
        Try
            Dim item As ListItem
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            reader.Read()

            Do While Not reader.EOF
                If Not setReaderToNextTag(reader, "exception") Then
                    Exit Do
                End If
                item = New ListItem
                Dim label As String
                Dim name_ As String

                name_ = getAttributeValueAtCurrentTag(reader, "cref")
                label = getValueOfCurrentTag(reader)
                If Not (label Is Nothing) Then
                    item.label = label
                End If
                If Not (name_ Is Nothing) Then
                    item.name = name_
                    Try
                        exList.Add(item)
                    Catch e As Exception

                    End Try
                End If
            Loop
        Catch e As Exception
            'well forget about it then
        End Try
        getExceptionsList = exList
    End Function

    ''' <summary>
    ''' Returns the first &lt;example&gt; content; outside the comment editor, line breaks inside
    ''' its code spans arrive as literal $EOL$ text.
    ''' </summary>
    Public Function getExample() As String Implements CommentParser.getExample
        Dim value As String
        Try
            value = ""
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, "example")
        Catch e As Exception
            'well forget about it then
        End Try
        getExample = value
    End Function

    ''' <summary>
    ''' Works in two passes. The first reads each &lt;param&gt; into paramColl, keyed by its name
    ''' attribute; a second tag with the same name makes Add throw, so the first wins, and an error
    ''' mid-parse discards them all. The second pass builds the result from the wrapper's real
    ''' parameters, so order follows the wrapper's list, untagged parameters still appear, and tags
    ''' naming no real parameter are dropped. Other wrapper types, or any error, give an empty
    ''' collection.
    ''' </summary>
    Public Function getParamList() As Collection Implements CommentParser.getParamList

        '#############################################################
        'Get description of parameters from collection of comments
        Dim paramColl As Collection
        paramColl = New Collection()

        Try
            Dim item As ListItem
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            reader.Read()

            Do While Not reader.EOF
                If Not setReaderToNextTag(reader, "param") Then
                    Exit Do
                End If
                item = New ListItem
                Dim label As String
                Dim parameter As String

                parameter = getAttributeValueAtCurrentTag(reader, "name")
                label = getValueOfCurrentTag(reader)
                If Not (label Is Nothing) Then
                    item.label = label
                End If
                If Not (parameter Is Nothing) Then
                    item.parameter = parameter
                    Try
                        paramColl.Add(item, item.parameter)
                    Catch e As Exception

                    End Try
                End If
            Loop

        Catch e As Exception
            'well forget about it then
            paramColl = New Collection
        End Try

        '#############################################################
        'Add to list of parameters names and optional info
        'And remove types from description
        Try
            ' TypeName yields the runtime class name as a string, so this test depends on those
            ' exact class names.
            Dim tName As String : tName = TypeName(parsedWrapper)
            If tName = "Smethod" OrElse tName = "Sproperty" OrElse tName = "Sevent" OrElse tName = "Sdeclare" OrElse tName = "Sdelegate" Then
                Dim namedParamColl As Collection
                namedParamColl = New Collection

                Dim obj As Object
                For Each obj In parsedWrapper.getParamCollection()
                    ' Items from getParamCollection are either EnvDTE CodeParameter objects or the
                    ' project's Parameter objects. Both branches build the same label and differ
                    ' only in where the name and flags come from.
                    If TypeName(obj) = "CodeParameter" Then
                        Dim item As ListItem
                        Dim param As Parameter
                        Dim codeParam As CodeParameter
                        codeParam = CType(obj, CodeParameter)
                        param = New Parameter(codeParam)

                        'Construct item
                        item = New ListItem
                        item.parameter = codeParam.Name
                        ' The label is generated from the declaration: an optional parameter with
                        ' default 5 starts as "Optional. Default value is 5.", and a ParamArray
                        ' appends the fixed ParamArray sentence.
                        If param.isOptional Then
                            item.label = "Optional."
                            If param.defaultValue <> "" Then
                                item.label = item.label & " " & _
                                    "Default value is " & param.defaultValue & "."
                            End If
                        Else
                            item.label = "Required."
                        End If
                        If param.isParamArray Then
                            item.label = item.label & " " & _
                                "ParamArray, comma-delimited list of values."
                        End If

                        Dim descr As String : descr = ""
                        Try
                            ' A parameter with no <param> tag makes Item throw; the Catch leaves
                            ' descr as "", so the parameter is still listed with only the
                            ' generated text.
                            descr = CType(paramColl.Item(codeParam.Name), ListItem).label
                        Catch exp As Exception
                            'well forget about it then
                        End Try
                        ' Strips a leading "Required. Type." or "Optional. Type." from the tag
                        ' text, so text already in the generated form is not repeated. Example:
                        ' "Required. Integer. How many" becomes " How many", and the final label
                        ' is "Required.  How many".
                        descr = removeTypeFromParamDescr(descr)
                        item.label = item.label & " " & descr
                        item.name = item.parameter

                        namedParamColl.Add(item)
                    Else
                        Dim item As ListItem
                        Dim param As Parameter
                        param = CType(obj, Parameter)

                        'Construct item
                        item = New ListItem
                        item.parameter = param.paramName
                        If param.isOptional Then
                            item.label = "Optional."
                            If param.defaultValue <> "" Then
                                item.label = item.label & " " & _
                                    "Default value is " & param.defaultValue & "."
                            End If
                        Else
                            item.label = "Required."
                        End If
                        If param.isParamArray Then
                            item.label = item.label & " " & _
                                "ParamArray, comma-delimited list of values."
                        End If

                        Dim descr As String : descr = ""
                        Try
                            ' Same lookup as the CodeParameter branch, keyed by paramName.
                            descr = CType(paramColl.Item(param.paramName), ListItem).label
                        Catch exp As Exception
                            'well forget about it then
                        End Try
                        descr = removeTypeFromParamDescr(descr)
                        item.label = item.label & " " & descr
                        item.name = item.parameter

                        namedParamColl.Add(item)
                    End If
                Next

                getParamList = namedParamColl
            Else
                getParamList = New Collection
            End If
        Catch exp As Exception
            getParamList = New Collection
        End Try
        '#############################################################

    End Function

    ''' <summary>
    ''' Without isReturn, only text beginning exactly "Required. " or "Optional. " is changed;
    ''' anything else comes back whole. The word before the first period is removed only if
    ''' isCorrectTypeIdentifier accepts it, and for "Optional. " a following " Default value is ..."
    ''' sentence goes too. Example: "Optional. String. Default value is x. The name" has its first
    ''' period at position 7, and "String" passes. The text after that period begins " Default value
    ''' is ", so the cut moves to the next period, giving " The name".
    ''' </summary>
    Private Function removeTypeFromParamDescr(ByVal descr As String, Optional ByVal isReturn As Boolean = False) As String
        Dim initialPointpos As Integer
        Dim nextPointpos As Integer
        Dim initDescr As String
        Dim isOptional As Boolean = False

        If Not isReturn Then
            Dim str As String : str = Left(descr, 10)
            If str = "Required. " Then
                initDescr = Mid(descr, Len("Required. ") + 1)
            ElseIf str = "Optional. " Then
                initDescr = Mid(descr, Len("Optional. ") + 1)
                isOptional = True
            Else
                removeTypeFromParamDescr = descr
                Exit Function
            End If
        Else
            initDescr = descr
        End If

        initialPointpos = InStr(1, initDescr, ".")
        If initialPointpos = 0 Then
            removeTypeFromParamDescr = descr
        Else
            If isCorrectTypeIdentifier(Trim(Left(initDescr, initialPointpos - 1))) Then
                If isOptional Then
                    nextPointpos = InStr(initialPointpos + 1, initDescr, ".")
                    ' Any nonzero position counts as True, so this only tests that a second period
                    ' exists.
                    If nextPointpos Then
                        If Mid(initDescr, initialPointpos + 1, Len(" Default value is ")) = " Default value is " Then
                            initialPointpos = nextPointpos
                        End If
                    End If
                End If
                removeTypeFromParamDescr = Mid(initDescr, initialPointpos + 1)
            Else
                removeTypeFromParamDescr = descr
            End If
        End If

    End Function

    ''' <summary>
    ''' Accepts a fixed ParamArray phrase, or a word that, after dropping a trailing " object" and
    ''' lowercasing, starts with a to z, has at most 255 characters and continues with a to z, 0 to
    ''' 9 or underscore. "Long" and "Form object" pass; "the count" fails at the space (code 32).
    ''' </summary>
    Private Function isCorrectTypeIdentifier(ByVal pType As String) As Boolean
        Dim ch As String
        Dim i As Integer

        If pType = "ParamArray, comma-delimited list of Variant values" Then
            isCorrectTypeIdentifier = True
            Exit Function
        End If

        If Right(pType, 7) = " object" Then pType = Left(pType, Len(pType) - 7)

        pType = LCase(pType)
        ' ch is a String holding a character code; under Option Strict Off the comparisons below
        ' convert it back to a number. An empty pType makes Asc throw, and inside getParamList
        ' that lands in the outer Catch, so the whole list comes back empty.
        ch = Asc(Left(pType, 1))
        If ch < 97 Or ch > 122 Then
            isCorrectTypeIdentifier = False
            Exit Function
        End If

        If Len(pType) > 255 Then
            isCorrectTypeIdentifier = False
            Exit Function
        End If

        For i = 2 To Len(pType)
            ch = Asc(Mid(pType, i, 1))
            If ((ch < 97) Or (ch > 122)) AndAlso ((ch < 48) Or (ch > 57)) AndAlso (ch <> 95) Then
                isCorrectTypeIdentifier = False
                Exit Function
            End If
        Next i

        isCorrectTypeIdentifier = True
    End Function

    ''' <summary>
    ''' Returns a collection of exactly three collections, filled from &lt;set&gt; elements grouped
    ''' by their param attribute. The first distinct param name seen goes to the first list, the
    ''' second to the second and the third to the third; sets for any further name are dropped. For
    ''' example, params A, B, A, C, D give [A, A], [B], [C], and D is lost.
    ''' </summary>
    Public Function getSettingsList() As Collection Implements CommentParser.getSettingsList
        Dim first As String : first = ""
        Dim second As String : second = ""
        Dim third As String : third = ""
        Dim setPList As Object
        Dim setOList As Object
        Dim setRList As Object
        setPList = New Collection()
        setOList = New Collection()
        setRList = New Collection()

        Dim setList As New Collection
        setList.Add(setPList)
        setList.Add(setOList)
        setList.Add(setRList)

        Try
            Dim item As ListItem
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            reader.Read()

            Do While Not reader.EOF
                If Not setReaderToNextTag(reader, "set") Then
                    Exit Do
                End If
                item = New ListItem
                Dim parameter As String : parameter = ""
                Dim label As String : label = ""
                Dim const_ As String : const_ = ""
                Dim value As String : value = ""

                ' A missing attribute comes back as Nothing, replacing the "" defaults above, and
                ' the Is Nothing tests then leave that ListItem field unset.
                parameter = getAttributeValueAtCurrentTag(reader, "param")
                const_ = getAttributeValueAtCurrentTag(reader, "const")
                value = getAttributeValueAtCurrentTag(reader, "value")
                label = getValueOfCurrentTag(reader)

                If Not (label Is Nothing) Then
                    item.label = label
                End If
                If Not (const_ Is Nothing) Then
                    item.constant = const_
                End If
                If Not (value Is Nothing) Then
                    item.constantValue = value
                End If
                ' Tags without a param attribute are skipped. A param that is present but empty
                ' matches a slot whose name is still "" and goes into that list without claiming
                ' the slot.
                If Not (parameter Is Nothing) Then
                    item.parameter = parameter
                    item.name = item.parameter
                    If first = parameter Then
                        setPList.Add(item)
                    ElseIf second = parameter Then
                        setOList.Add(item)
                    ElseIf third = parameter Then
                        setRList.Add(item)
                    ElseIf first = "" Then
                        first = parameter
                        setPList.Add(item)
                    ElseIf second = "" Then
                        second = parameter
                        setOList.Add(item)
                    ElseIf third = "" Then
                        third = parameter
                        setRList.Add(item)
                    End If
                End If
            Loop
        Catch e As Exception
            'well forget about it then
        End Try
        getSettingsList = setList
    End Function

    ''' <summary>
    ''' &lt;summary&gt; supplies the description; value stays "" only if building the reader fails,
    ''' while a missing tag gives Nothing.
    ''' </summary>
    Public Function getDescription() As String Implements CommentParser.getDescription
        Dim value As String : value = ""
        Try
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, "summary")
        Catch e As Exception
            'well forget about it then
        End Try
        getDescription = value
    End Function

    Public Function getRemarks() As String Implements CommentParser.getRemarks
        Dim value As String
        Try
            value = ""
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, "remarks")
        Catch e As Exception
            'well forget about it then
        End Try
        getRemarks = value
    End Function

    Public Function getReturn() As String Implements CommentParser.getReturn
        Dim value As String
        Try
            value = ""
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, "returns")
        Catch e As Exception
            'well forget about it then
        End Try
        getReturn = value
    End Function

    Public Function getAuthor() As String Implements CommentParser.getAuthor
        Dim value As String
        Try
            value = ""
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, "author")
        Catch e As Exception
            'well forget about it then
        End Try
        getAuthor = value
    End Function

    Public Function getRevision() As String Implements CommentParser.getRevision
        Dim value As String
        Try
            value = ""
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, "revision")
        Catch e As Exception
            'well forget about it then
        End Try
        getRevision = value
    End Function

    Public Function getVersion() As String Implements CommentParser.getVersion
        Dim value As String
        Try
            value = ""
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, "version")
        Catch e As Exception
            'well forget about it then
        End Try
        getVersion = value
    End Function

    ''' <summary>
    ''' The tag name is the configured name copied when comment was set. A blank name returns ""
    ''' without parsing, whereas a name with no matching tag gives Nothing.
    ''' </summary>
    Public Function getUser1() As String Implements CommentParser.getUser1
        Dim value As String
        Try
            value = ""
            If Globals.LTrimAlsoTabs(user1) = "" Then Exit Try

            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, user1)
        Catch e As Exception
            'well forget about it then
        End Try
        getUser1 = value
    End Function

    Public Function getUser2() As String Implements CommentParser.getUser2
        Dim value As String
        Try
            value = ""
            If Globals.LTrimAlsoTabs(user2) = "" Then Exit Try

            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, user2)
        Catch e As Exception
            'well forget about it then
        End Try
        getUser2 = value
    End Function

    Public Function getUser3() As String Implements CommentParser.getUser3
        Dim value As String
        Try
            value = ""
            If Globals.LTrimAlsoTabs(user3) = "" Then Exit Try

            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, user3)
        Catch e As Exception
            'well forget about it then
        End Try
        getUser3 = value
    End Function

    Public Function getUser4() As String Implements CommentParser.getUser4
        Dim value As String
        Try
            value = ""
            If Globals.LTrimAlsoTabs(user4) = "" Then Exit Try

            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, user4)
        Catch e As Exception
            'well forget about it then
        End Try
        getUser4 = value
    End Function

    Public Function getUser5() As String Implements CommentParser.getUser5
        Dim value As String
        Try
            value = ""
            If Globals.LTrimAlsoTabs(user5) = "" Then Exit Try

            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, user5)
        Catch e As Exception
            'well forget about it then
        End Try
        getUser5 = value
    End Function

    ''' <summary>
    ''' Unlike the other single-tag getters, the result is trimmed, so spaces around the content are
    ''' dropped; Trim turns a Nothing from a missing tag into "".
    ''' </summary>
    Public Function getIncludeSource() As String Implements CommentParser.getIncludeSource
        Dim value As String
        Try
            value = ""
            Dim reader As XmlTextReader
            Dim stringReader As New StringReader(commentString)
            reader = New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.Significant

            value = getNextTagValue(reader, "includesource")
            value = Trim(value)
        Catch e As Exception
            'well forget about it then
        End Try
        getIncludeSource = value
    End Function

    ''' <summary>
    ''' Walks the string span by span: each $CODE$...$END-CODE$ span, markers included, is escaped,
    ''' and text between spans is copied unchanged. For "a$CODE$x&lt;y$END-CODE$b" the markers sit
    ''' at positions 2 and 11, so result is "a", the span becomes "$CODE$x&amp;lt;y$END-CODE$" and
    ''' rest_ is "b". The next pass finds no marker and appends "b". The loop stops when a marker is
    ''' missing or $END-CODE$ comes before $CODE$, appending the remainder as is; any error returns
    ''' the input unchanged.
    ''' </summary>
    Private Function insertEOLinCode(ByVal str As String) As String
        Dim i1 As Integer = 1
        Dim i2 As Integer = 1
        Dim result As String = ""
        Dim rest_ As String = str
        Dim code As String = ""
        Dim fullComment As String : fullComment = str
        Dim ret As String : ret = ""
        Try
            Do While 1
                i1 = InStr(str, "$CODE$")
                If i1 = 0 Then
                    ret = ret & rest_
                    Exit Do
                End If
                i2 = InStr(str, "$END-CODE$")
                If i2 = 0 Then
                    ret = ret & rest_
                    Exit Do
                End If
                If i1 > i2 Then
                    ret = ret & rest_
                    Exit Do
                End If
                result = Left(str, i1 - 1)
                rest_ = Mid(str, i2 + Len("$END-CODE$"))
                code = Left(str, i2 + Len("$END-CODE$") - 1)
                code = Mid(code, i1)

                ' Outside the comment editor, line breaks inside code become the literal text
                ' $EOL$. A line already ending in $EOL$ is first reduced to a bare vbCr, so it
                ' does not get the marker twice.
                If Not (isInCommentEditor) Then
                    code = Replace(code, "$EOL$" & vbCr, vbCr)
                    code = Replace(code, vbCrLf, "$EOL$")
                    code = Replace(code, vbCr, "$EOL$")
                End If

                ' Escaping after the line-break swap leaves $EOL$ intact, since it holds no XML
                ' special characters.
                code = escapeXML(code)
                ret = ret & result & code
                str = rest_
            Loop
        Catch e As Exception
            ret = fullComment
        End Try
        insertEOLinCode = ret
    End Function

    ''' <summary>
    ''' Line breaks are first normalized to vbCr. In the comment editor only text between $CODE$ and
    ''' $END-CODE$ is decoded, using the same span walk as insertEOLinCode, and text outside the
    ''' spans stays as ReadInnerXml returned it. Otherwise the whole string is decoded. An error
    ''' during the walk returns the normalized input undecoded.
    ''' </summary>
    Private Function unescapeXML(ByVal str As String) As String
        Dim ret As String

        str = Replace(str, vbCrLf, vbCr)

        If isInCommentEditor Then
            Dim i1 As Integer = 1
            Dim i2 As Integer = 1
            Dim result As String = ""
            Dim rest_ As String = str
            Dim code As String = ""
            Dim fullComment As String : fullComment = str
            ret = ""
            Try
                Do While 1
                    i1 = InStr(str, "$CODE$")
                    If i1 = 0 Then
                        ret = ret & rest_
                        Exit Do
                    End If
                    i2 = InStr(str, "$END-CODE$")
                    If i2 = 0 Then
                        ret = ret & rest_
                        Exit Do
                    End If
                    If i1 > i2 Then
                        ret = ret & rest_
                        Exit Do
                    End If
                    result = Left(str, i1 - 1)
                    rest_ = Mid(str, i2 + Len("$END-CODE$"))
                    code = Left(str, i2 + Len("$END-CODE$") - 1)
                    code = Mid(code, i1)
                    code = unescapeXMLString(code)
                    ret = ret & result & code
                    str = rest_
                Loop
            Catch e As Exception
                ret = fullComment
            End Try
        Else
            ret = unescapeXMLString(str)
        End If

        unescapeXML = ret
    End Function

    ''' <summary>
    ''' Reverses the five entities produced by escapeXML, after the same vbCrLf to vbCr
    ''' normalization.
    ''' </summary>
    Private Function unescapeXMLString(ByVal str As String) As String
        str = Replace(str, vbCrLf, vbCr)
        Dim result As String

        ' & goes last, so an escaped entity such as "&amp;lt;" stays the text "&lt;".
        result = Replace(str, "&lt;", "<")
        result = Replace(result, "&gt;", ">")
        result = Replace(result, "&quot;", Chr(34))
        result = Replace(result, "&apos;", "'")
        result = Replace(result, "&amp;", "&")

        unescapeXMLString = result
    End Function

    ''' <summary>
    ''' Escapes the five XML special characters. &amp; is replaced first so the &amp; in entities
    ''' made by the later replacements is not escaped again: "a&lt;b" becomes "a&amp;lt;b", not
    ''' "a&amp;amp;lt;b".
    ''' </summary>
    Private Function escapeXML(ByVal str As String) As String
        str = Replace(str, vbCrLf, vbCr)
        Dim result As String

        result = Replace(str, "&", "&amp;")
        result = Replace(result, "<", "&lt;")
        result = Replace(result, ">", "&gt;")
        result = Replace(result, Chr(34), "&quot;")
        result = Replace(result, "'", "&apos;")
        escapeXML = result
    End Function
End Class
