Imports EnvDTE

''' <summary>
''' Splits one documentation comment, held as a collection of lines, into its parts.
''' isInCommentEditor must be set before comment, and parsedWrapper before getParamList is
''' called, because each is read at that point. Every get method rescans the current comment;
''' nothing is cached.
''' </summary>
Public Class VBdocmanCommentParser
    Implements CommentParser

    Private isInCE As Boolean = False
    ''' <summary>
    ''' One comment line per item, split on vbCr. It stays Nothing until comment is first
    ''' assigned, so assign it before calling any get method.
    ''' </summary>
    Private mvarcomment As Collection
    Private parsedW As Wrapper
    ''' <summary>
    ''' Tag names with "@" in front, refreshed only when comment is assigned.
    ''' </summary>
    Private user1 As String
    Private user2 As String
    Private user3 As String
    Private user4 As String
    Private user5 As String

    Public Property isInCommentEditor() As Boolean Implements CommentParser.isInCommentEditor
        Get
            isInCommentEditor = isInCE
        End Get
        Set(ByVal Value As Boolean)
            isInCE = Value
        End Set
    End Property

    Public Property comment() As Collection Implements CommentParser.comment
        Get
            comment = mvarcomment
        End Get
        Set(ByVal Value As Collection)
            Try
                'insert EOL if necessary
                mvarcomment = stringToCollection(insertEOLinCode(collectionToString(Value)))
            Catch ex As Exception
                ' After a failed conversion the comment is empty, so every get method
                ' afterwards finds no text and no tags.
                mvarcomment = New Collection
            End Try
            'update user names
            Call updateUserNames()
        End Set
    End Property

    Public Property parsedWrapper() As Wrapper Implements CommentParser.parsedWrapper
        Get
            parsedWrapper = parsedW
        End Get
        Set(ByVal Value As Wrapper)
            parsedW = Value
        End Set
    End Property

    '****************************************************
    '  Sub: updateUserNames
    '
    'Purpose: updates the user1 to user5 tags with the
    '   user tag names, each prefixed with '@'
    '****************************************************
    Private Sub updateUserNames()
        user1 = "@" & Globals.user1Name
        user2 = "@" & Globals.user2Name
        user3 = "@" & Globals.user3Name
        user4 = "@" & Globals.user4Name
        user5 = "@" & Globals.user5Name
    End Sub

    '****************************************************
    '  Sub: stringToCollection
    '
    'Purpose: convert string to Collection
    '****************************************************
    Private Function stringToCollection(ByVal str As String) As Collection
        ' Splitting on vbCr alone leaves the Lf of a CrLf pair at the start of the next item.
        ' An empty string gives one empty item.
        stringToCollection = New Collection
        Dim line As String
        Dim lines As String()
        lines = Split(str, vbCr)
        For Each line In lines
            stringToCollection.Add(line)
        Next line
    End Function

    '****************************************************
    '  Function: collectionToString
    '
    'Purpose: Combine collection entries to a single string
    '****************************************************
    Private Function collectionToString(ByVal col As Collection) As String
        ' Joined with vbCr only, so stringToCollection restores the same items as long as no
        ' item contains vbCr.
        Dim isFirst As Boolean = True
        collectionToString = ""
        Dim line As String
        For Each line In col
            If isFirst Then
                isFirst = False
                collectionToString = line
            Else
                collectionToString = collectionToString & vbCr & line
            End If
        Next line
    End Function

    '****************************************************
    '  Function: firstWS
    '
    'Purpose: Calculate first position of blank or tab (subcall)
    '****************************************************
    Public Function firstWS(ByVal str As String) As Long
        'takes string and returns the location of the first tab or space
        Dim tabPos As Long
        Dim spacePos As Long

        ' Returns the 1-based position of the first space or tab, or 0 when there is neither;
        ' callers cut the leading word before it.
        tabPos = InStr(1, str, vbTab)
        spacePos = InStr(1, str, " ")

        If tabPos = 0& And spacePos = 0& Then
            'no white space found
            firstWS = 0&
        Else
            ' If only one kind of blank occurs, the missing position is set one past the found
            ' one so the comparison below picks the found one. Example: for "a b", tabPos = 0
            ' and spacePos = 2, so tabPos becomes 3 and 2 is returned.
            If tabPos = 0& Then
                tabPos = spacePos + 1&
            End If

            If spacePos = 0& Then
                spacePos = tabPos + 1&
            End If
        End If

        ' When neither is found both are 0, and this still yields 0.
        If tabPos < spacePos Then
            firstWS = tabPos
        Else
            firstWS = spacePos
        End If

    End Function

    '****************************************************
    '  Function: startsWith
    '
    'Purpose: Evaluate if line (string) starts with comment-
    '   tag
    '****************************************************
    Private Function startsWith(ByVal str As String, ByVal find As String) As Boolean
        'takes in a string, and returns true if the string starts with the tag
        startsWith = False
        ' Matches by prefix only, so any text may follow the tag without a separating blank.
        If Left(str, Len(find)) = find Then
            startsWith = True
        End If
    End Function

    '****************************************************
    '  Function: startsWithTag
    '
    'Purpose: Evaluate if visible comment line starts with
    '   any comment-tag
    '****************************************************
    Private Function startsWithTag(ByVal line As String) As Boolean
        'returns true if any tag is found
        startsWithTag = False

        ' Works on a trimmed copy; callers still indent their original line.
        line = Trim(line)
        line = Globals.LTrimAlsoTabs(line)

        If startsWith(line, "@see") Then
            startsWithTag = True
        ElseIf startsWith(line, "@param") Then
            startsWithTag = True
        ElseIf startsWith(line, "@rem") Then
            startsWithTag = True
        ElseIf startsWith(line, "@same") Then
            startsWithTag = True
        ElseIf startsWith(line, "@return") Then
            startsWithTag = True
        ElseIf startsWith(line, "@example") Then
            startsWithTag = True
        ElseIf startsWith(line, "@set") Then
            startsWithTag = True
        ElseIf startsWith(line, "@author") Then
            startsWithTag = True
        ElseIf startsWith(line, "@revision") Then
            startsWithTag = True
        ElseIf startsWith(line, "@version") Then
            startsWithTag = True
        ElseIf startsWith(line, "@includesource") Then
            startsWithTag = True
        ElseIf startsWith(line, "@exception") Then
            startsWithTag = True
        ElseIf startsWith(line, user1) Then
            startsWithTag = True
        ElseIf startsWith(line, user2) Then
            startsWithTag = True
        ElseIf startsWith(line, user3) Then
            startsWithTag = True
        ElseIf startsWith(line, user4) Then
            startsWithTag = True
        ElseIf startsWith(line, user5) Then
            startsWithTag = True
        End If
    End Function

    '****************************************************
    '  Function: processIndent
    '
    'Purpose: Add one blank to string. The string is one line of
    '   comment. If a comment-line start with ' (it is written
    '   in code),remove this ', first.
    '****************************************************
    Private Function processIndent(ByVal line) As String
        ' On Error Resume Next
        processIndent = line
        Select Case Globals.indentMode
            Case Is = 0
                Exit Function
            ' Mode 1 makes each continuation line start with one blank, unless a quoted line
            ' already has its own leading spaces. Examples: "'foo" gives " foo", "'  foo"
            ' stays "  foo", and "   foo" gives " foo". Modes other than 0 and 1 also return
            ' the line unchanged.
            Case Is = 1 'blank
                If Left(processIndent, 1) = "'" Then
                    processIndent = Mid(processIndent, 2)
                    ' LTrim removes spaces only, so equal lengths mean no leading space after
                    ' the quote; otherwise the line keeps its own indent.
                    If Len(processIndent) = Len(LTrim(processIndent)) Then
                        processIndent = " " & processIndent
                    End If
                Else
                    processIndent = LTrim(processIndent)
                    processIndent = " " & processIndent
                End If
        End Select
    End Function

    '****************************************************
    '  Function: processIndentNoSpace
    '
    'Purpose: Same as procesIndent, but add no blank to string,
    '   only remove '
    '****************************************************
    Private Function processIndentNoSpace(ByVal line) As String
        ' On Error Resume Next
        processIndentNoSpace = line
        Select Case Globals.indentMode
            Case Is = 0
                Exit Function
            Case Is = 1 'blank
                ' Same handling as processIndent, minus the added blank; the description's
                ' first line uses it so the text does not open with a blank.
                If Left(processIndentNoSpace, 1) = "'" Then
                    processIndentNoSpace = Mid(processIndentNoSpace, 2)
                Else
                    processIndentNoSpace = LTrim(processIndentNoSpace)
                End If
        End Select
    End Function

    '****************************************************
    '  Function: getSame
    '
    'Purpose: Parse Comment for same-Tag and unpack it's value
    '****************************************************
    Public Function getSame() As String Implements CommentParser.getSame
        'returns the value of @same, or nothing
        Dim str As String
        ' Every @same line is visited, so the last one wins. With none, the result stays
        ' Nothing rather than "".
        For Each str In comment
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, "@same") Then
                ' 6 skips the five characters of "@same".
                str = Mid(str, 6)
                getSame = Trim(str)
            End If
        Next str
    End Function

    '****************************************************
    '  Function: getSeeList
    '
    'Purpose: Parse Comment for see-Tag and extract value
    '****************************************************
    Public Function getSeeList() As Collection Implements CommentParser.getSeeList
        'reuturns a collection of listItems, which contain name and label
        getSeeList = New Collection
        Dim start As Integer
        Dim li As ListItem
        Dim str As String

        For Each str In comment
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            ' A @see entry takes no continuation lines. The first word is the target name and
            ' the trimmed rest is its label; a bare @see is skipped.
            If startsWith(str, "@see") Then
                str = Mid(str, 5)
                str = Trim(str)
                If str <> "" Then
                    start = firstWS(str)
                    li = New ListItem
                    If start <> 0 Then
                        li.name = Left(str, start - 1)
                        li.label = Trim(Mid(str, start))
                    Else
                        li.name = str
                    End If
                    Try
                        getSeeList.Add(li)
                    Catch e As Exception
                        ''do nothing, just don't add the item if it is a 'dup key'
                    End Try
                End If
            End If
        Next str
    End Function

    '****************************************************
    '  Function: getExceptionsList
    '
    'Purpose: Parse Comment for exception-Tag and extract
    '   description
    '****************************************************
    Public Function getExceptionsList() As Collection Implements CommentParser.getExceptionsList
        'returns a collection of items in the format: Name:"Exception name" Label:"exception description"
        getExceptionsList = New Collection
        Dim start As Integer
        Dim count As Integer
        Dim li As ListItem
        Dim str As String

        Try
            count = 1
            ' Each @exception entry takes the following lines, up to the next tag, as further
            ' description. Any error returns an empty list, not a partial one.
            While count <= comment.Count
                str = comment.Item(count)
                str = Trim(str)
                str = Globals.LTrimAlsoTabs(str)
                If startsWith(str, "@exception") Then
                    str = Mid(str, Len("@exception") + 1)
                    str = Trim(str)
                    start = firstWS(str)
                    li = New ListItem

                    If start <> 0 Then
                        ' The exception name is the first word; the rest of the tag line
                        ' starts the description.
                        li.name = Left(str, start - 1)
                        li.label = Trim(Mid(str, start))
                    Else
                        li.name = str
                    End If

                    count = count + 1
                    While count <= comment.Count
                        str = comment.Item(count)
                        If Not startsWithTag(str) Then
                            str = processIndent(str)
                            li.label = li.label & vbCr & str
                        Else
                            ' Steps back onto the tag line so the outer increment lands on it
                            ' and it is read as the next entry.
                            count = count - 1
                            Exit While
                        End If
                        count = count + 1
                    End While
                    Try
                        getExceptionsList.Add(li)
                    Catch e As Exception
                        ''do nothing, just don't add the item if it is a 'dup key'
                    End Try
                End If
                count = count + 1
            End While
        Catch e As Exception
            getExceptionsList = New Collection
        End Try
    End Function

    '****************************************************
    '  Function: getParamList
    '
    'Purpose: Parse Comment for param-Tag for each parameter
    '   of AddIn-Wrapper. Extract only parameters, that are
    '   also ARguments in AddIn-SourceCode.
    '
    '   Handling of various special cases of description
    '****************************************************
    Public Function getParamList() As Collection Implements CommentParser.getParamList
        'must handle parameters documented in both VB.Net and VBdocman-format
        Dim index As Integer
        Dim li As ListItem
        Dim str As String
        Dim start As Integer
        getParamList = New Collection
        Try
            index = 1
            While index <= comment.Count
                str = comment.Item(index)
                str = Trim(str)
                str = Globals.LTrimAlsoTabs(str)
                If startsWith(str, "@param") Then
                    'we found a param tag, parse it
                    str = Mid(str, 7)
                    str = Trim(str)
                    start = firstWS(str)
                    li = New ListItem
                    If start <> 0 Then
                        li.parameter = Left(str, start - 1)
                        li.label = Trim(Mid(str, start))
                    Else
                        li.parameter = str
                    End If

                    index = index + 1
                    While index <= comment.Count
                        str = comment.Item(index)
                        If Not startsWithTag(str) Then
                            str = processIndent(str)
                            li.label = li.label & vbCr & str
                        Else
                            ' Steps back so the outer loop reads this tag line next.
                            index = index - 1
                            Exit While
                        End If
                        index = index + 1
                    End While
                    ' Keyed by parameter name so the merge below can look each one up. A
                    ' second @param with the same name, in any case, is passed over and the
                    ' first one kept.
                    If Not getParamList.Contains(li.parameter) Then getParamList.Add(li, li.parameter)
                End If
                index = index + 1
            End While
        Catch e As Exception
            getParamList = New Collection
        End Try

        Try
            ' Merging happens only for wrappers with one of these type names; for any other
            ' wrapper, or none, the result is empty even when @param lines exist.
            Select Case TypeName(Me.parsedWrapper)
                Case Is = "Smethod", "Sproperty", "Sevent", "Sdeclare", "Sdelegate"
                    'we want to merge the parameters specified in the parser with those found in the wrapper
                    'to forbid conflicts, VB.Net documentation wins over VBdocman documentation.
                    'the code below merges these two collections
                    Dim codeParam As CodeParameter
                    Dim item As Object
                    Dim col As New Collection

                    ' The result follows the signature: one entry per real parameter, in
                    ' declaration order, documented or not. @param names that match no
                    ' parameter are dropped.
                    For Each item In Me.parsedWrapper.getParamCollection
                        ' The wrapper may hand back CodeParameter objects or Parameter
                        ' instances; both branches build the same label.
                        If TypeName(item) = "CodeParameter" Then
                            codeParam = item
                            Dim p As Parameter = New Parameter(codeParam)
                            Dim pli As ListItem = New ListItem
                            pli.parameter = codeParam.Name

                            If p.isOptional Then
                                pli.label = "Optional."
                                If p.defaultValue <> "" Then
                                    pli.label = pli.label & " Default value is " & p.defaultValue & "."
                                End If
                            Else
                                pli.label = "Required."
                            End If

                            If p.isParamArray Then
                                pli.label = pli.label & " ParamArray, comma-delimited list of values."
                            End If

                            Dim label As String = ""

                            Try
                                ' A parameter without an @param line raises here and keeps an
                                ' empty description.
                                label = CType(getParamList.Item(codeParam.Name), ListItem).label
                            Catch ex As Exception

                            End Try

                            ' Type removal acts only when the documented text itself starts
                            ' with "Required. " or "Optional. ", as text built by this merge
                            ' does; other text passes through unchanged.
                            label = removeTypeFromParamDescr(label)
                            ' Example: an optional parameter with default 5 documented as
                            ' "count of rows" gives "Optional. Default value is 5. count of
                            ' rows"; a required ParamArray gives "Required. ParamArray,
                            ' comma-delimited list of values. " followed by its text.
                            pli.label = pli.label & " " & label
                            pli.name = pli.parameter
                            col.Add(pli)
                        Else
                            Dim param As Parameter
                            param = item
                            Dim pli As ListItem = New ListItem
                            pli.parameter = param.paramName

                            If param.isOptional Then
                                pli.label = "Optional."
                                If param.defaultValue <> "" Then
                                    pli.label = pli.label & " Default value is " & param.defaultValue & "."
                                End If
                            Else
                                pli.label = "Required."
                            End If

                            If param.isParamArray Then
                                pli.label = pli.label & " ParamArray, comma-delimited list of values."
                            End If

                            Dim label As String = ""

                            Try
                                label = CType(getParamList.Item(param.paramName), ListItem).label
                            Catch ex As Exception

                            End Try

                            label = removeTypeFromParamDescr(label)
                            pli.label = pli.label & " " & label
                            pli.name = pli.parameter
                            col.Add(pli)
                        End If
                    Next item

                    getParamList = col
                Case Else
                    getParamList = New Collection
            End Select
        Catch e As Exception
            getParamList = New Collection
        End Try

    End Function

    '****************************************************
    '  Function: removeAutoGeneratedFromParamDescr
    '
    'Purpose: remove my generation from Param-descriptions
    '   (if current comment is returned ater editing,
    '       my generation must be removed)
    '****************************************************
    Shared Function removeAutoGeneratedFromParamDescr(ByVal descr As String, Optional ByVal isReturn As Boolean = False) As String
        Dim defIndex As Integer
        Dim isOptional As Boolean = False
        Dim pdescr As String
        Dim tempDescr As String

        If Not isReturn Then
            ' Strips only the generated "Required. " or "Optional. " prefix, ten characters
            ' including the blank; any other text is returned unchanged. With isReturn the
            ' prefix test is skipped and only the ParamArray sentence is removed.
            If Left(descr, 10) = "Required. " Then
                tempDescr = Mid(descr, 11)
            ElseIf Left(descr, 10) = "Optional. " Then
                tempDescr = Mid(descr, 11)
                isOptional = True
            Else
                pdescr = descr
                GoTo noTempDescr
            End If
        Else
            tempDescr = descr
        End If

        If isOptional Then
            ' Example: "Optional. Default value is 5. The count" leaves "Default value is 5.
            ' The count"; the first dot is at 19, so " The count" remains, leading blank
            ' included.
            defIndex = InStr(tempDescr, ".")
            If defIndex <> 0 Then
                If Left(tempDescr, 17) = "Default value is " Then
                    tempDescr = Mid(tempDescr, defIndex + 1)
                End If
            End If
        End If

        'remove text "ParamArray, comma-delimited list of values."
        If Left(tempDescr, Len("ParamArray, comma-delimited list of values.")) = "ParamArray, comma-delimited list of values." Then
            tempDescr = Mid(tempDescr, Len("ParamArray, comma-delimited list of values.") + 1)
        End If

        pdescr = tempDescr
noTempDescr:
        Return pdescr
    End Function

    '****************************************************
    '  Function: removeTypeFromParamDescr
    '
    'Purpose: If type-description is specified by user in
    '   comment-Tag param, it is removed from description
    '****************************************************
    Private Function removeTypeFromParamDescr(ByVal descr As String, Optional ByVal isReturn As Boolean = False) As String
        Dim indOfDot As Integer
        Dim indOfDot2 As Integer
        Dim isOptional As Boolean = False
        Dim tempDescr As String
        'if the description begins with required or optional we remove this and save it since it could get on the way
        If Not isReturn Then
            ' Without the generated prefix no leading type is expected, so the text is
            ' returned as it is.
            If Left(descr, 10) = "Required. " Then
                tempDescr = Mid(descr, 11)
            ElseIf Left(descr, 10) = "Optional. " Then
                tempDescr = Mid(descr, 11)
                isOptional = True
            Else
                removeTypeFromParamDescr = descr
                Exit Function
            End If
        Else
            tempDescr = descr
        End If
        ' The text before the first dot is the candidate type. Example: "Required. Long. The
        ' count" leaves "Long. The count"; "Long" passes the check and " The count" is
        ' returned, with the prefix gone.
        indOfDot = InStr(1, tempDescr, ".")

        ' Without a dot nothing is removed and the prefix is kept.
        If indOfDot = 0 Then
            removeTypeFromParamDescr = descr
        ElseIf isCorrectTypeIdentifier(Trim(Left(tempDescr, indOfDot - 1))) Then
            If isOptional Then
                indOfDot2 = InStr(indOfDot + 1, tempDescr, ".")
                If indOfDot2 <> 0 Then
                    ' For an optional parameter the default-value sentence follows the type,
                    ' so the cut moves past its closing dot. Example: "Optional. Long. Default
                    ' value is 5. The count" returns " The count".
                    If Mid(tempDescr, indOfDot + 1, 18) = " Default value is " Then
                        indOfDot = indOfDot2
                    End If
                End If
            End If
            'return the description with the assumed type removed
            removeTypeFromParamDescr = Mid(tempDescr, indOfDot + 1)
        Else
            removeTypeFromParamDescr = descr
        End If
    End Function

    Private Function isCorrectTypeIdentifier(ByVal pType As String) As Boolean
        ' Accepts a name that, after a trailing " object" is dropped and the text is
        ' lowercased, starts with an ASCII letter, continues with letters, digits or
        ' underscores, and is at most 255 characters. Dotted names never arrive whole, because
        ' the caller cuts at the first dot.
        isCorrectTypeIdentifier = False
        'perform some simple validation checks to see that the assumed type is likely
        'a type (because we are assuming it is a type with the way we are removing it)
        If pType = "ParamArray, comma-delimited list of Variant values" Then
            isCorrectTypeIdentifier = True
            Exit Function
        End If

        Dim colDoc As String
        Dim i As Integer
        'see if it ends with " object"
        If Right(pType, 7) = " object" Then
            pType = Left(pType, Len(pType) - 7)
        End If
        pType = LCase(pType)
        'Get the first character code.
        colDoc = Asc(Left(pType, 1))
        ' 97 to 122 are "a" to "z"; lowercasing first lets upper-case letters pass as well.
        If colDoc < 97 Or colDoc > 122 Then
            Exit Function
        End If

        If Len(pType) > 255 Then
            Exit Function
        End If

        For i = 2 To Len(pType)
            colDoc = Asc(Mid(pType, i, 1))
            If colDoc < 97 Or colDoc > 122 Then
                ' 48 to 57 are the digits and 95 is the underscore.
                If colDoc < 48 Or colDoc > 57 Then
                    If colDoc <> 95 Then
                        Exit Function
                    End If
                End If
            End If
        Next i
        'assume it is correct
        isCorrectTypeIdentifier = True
    End Function

    '****************************************************
    '  Function: getSettingsList
    '
    'Purpose: Parse Comment for setting-Tag and unpack
    '   the Name of each constant. Checks, if the Name is
    '   in Constant-Enumeration of Parser.
    '
    '   If found, set the parameter to value of this Constant.
    '****************************************************
    Public Function getSettingsList() As Collection Implements CommentParser.getSettingsList
        'returns a 2-D collection of listItems, wich contain Name:"Initial_Condition" label:"Description of Initial_Condition"
        'constant:"Self_Closing" constantValues:"Tag, Element, None" and contrsoyed: item1=hidden, item2=visible disabled, item3=visible enabled

        'since initial condition has to be the first property defined for the settingsSheet In this case(hackssssss!)
        'we keep track it explicitly here so that is is the first item goes in the first collection, we need the collecton
        'of the custom controls in an ordered manner
        Dim hiddenName As String = ""
        Dim disabledName As String = ""
        Dim enabledName As String = ""

        'The three "sub-colleciotns" respectively contain hidden elements, disabled elements, and enabled elements optionally
        'adds to the codelet in this order. to preserve the order, we need the groups in separete collections, which
        'are not removed or changed from the master collection. The second parameter of the .add and .remove call
        'refers to "key", which is a unique identifier for each item in the collection, so, instead of manupulating the collection
        'itself, we add any new data to this "master" collection.
        Dim hiddenControlsItem As Collection = New Collection
        Dim disabledControlsItem As Collection = New Collection
        Dim enabledControlsItem As Collection = New Collection
        Dim masterCollection As Collection = New Collection

        ' The order of these Add calls fixes the group indexes 1 to 3 in the returned
        ' collection.
        masterCollection.Add(hiddenControlsItem)
        masterCollection.Add(disabledControlsItem)
        masterCollection.Add(enabledControlsItem)

        Dim index As Integer
        Dim li As ListItem
        Dim str As String
        Dim start As Integer
        Dim temp As String
        index = 1
        While index <= comment.Count
            str = comment.Item(index)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            ' A @set line carries up to four blank-separated fields: name, constant, constant
            ' values and description. Lines after it, up to the next tag, extend the
            ' description.
            If startsWith(str, "@set") Then
                'we found a setting tag, parse it
                str = Mid(str, 5)
                str = Trim(str)
                li = New ListItem
                start = firstWS(str)
                If start <> 0 Then
                    temp = Trim(Left(str, start - 1))
                    li.parameter = temp
                    str = Trim(Mid(str, start))
                Else
                    temp = str
                    li.parameter = str
                End If
                start = firstWS(str)
                If start <> 0 Then
                    li.constant = Trim(Left(str, start - 1))
                    str = Trim(Mid(str, start))
                Else
                    li.constant = ""
                End If
                start = firstWS(str)
                If start <> 0 Then
                    li.constantValue = Trim(Left(str, start - 1))
                    li.label = Trim(Mid(str, start))
                Else
                    li.constantValue = ""
                End If
                index = index + 1
                While index <= comment.Count
                    str = comment.Item(index)
                    If Not startsWithTag(str) Then
                        str = processIndent(str)
                        li.label = li.label & vbCr & str
                    Else
                        ' Steps back so the outer loop reads this tag line next.
                        index = index - 1
                        Exit While
                    End If
                    index = index + 1
                End While
                li.name = li.parameter
                ' Items are grouped by name in order of first appearance: the first distinct
                ' name goes to the hidden group, the second to disabled, the third to enabled.
                ' A fourth distinct name matches no branch and is not added. Grouping uses
                ' temp, the name.
                If hiddenName = temp Then
                    hiddenControlsItem.Add(li)
                ElseIf disabledName = temp Then
                    disabledControlsItem.Add(li)
                ElseIf enabledName = temp Then
                    enabledControlsItem.Add(li)
                ElseIf hiddenName = "" Then
                    hiddenName = temp
                    hiddenControlsItem.Add(li)
                ElseIf disabledName = "" Then
                    disabledName = temp
                    disabledControlsItem.Add(li)
                ElseIf enabledName = "" Then
                    enabledName = temp
                    enabledControlsItem.Add(li)
                End If
            End If
            index = index + 1
        End While
        ' Always three sub-collections, even when some are empty. Unlike getParamList, errors
        ' here are not caught.
        Return masterCollection
    End Function

    '****************************************************
    '  Function: getDescription
    '
    'Purpose: Add together Description.
    '   This starts with the first comment-Line.
    '   It ends with the next comment-tag (or with end of comment)
    '   Returns added lines in one String
    '****************************************************
    Public Function getDescription() As String Implements CommentParser.getDescription
        'returns a string containing the description from the parser
        Dim firstTime As Boolean

        getDescription = ""
        firstTime = True

        Dim str As String
        For Each str In comment
            'if we start with a tag, well, that means the description has ended
            If startsWithTag(str) Then
                Exit For
            End If
            ' Only the first line is left without the one-blank indent.
            If firstTime Then
                str = processIndentNoSpace(str)
                firstTime = False
            Else
                str = processIndent(str)
            End If
            getDescription = getDescription & str & vbCr
        Next str
        'just trim off the last vbCr
        If Right(getDescription, 1) = vbCr Then getDescription = Left(getDescription, Len(getDescription) - 1)
    End Function

    '****************************************************
    '  Function: getExample
    '
    'Purpose: Parse Comment for example-Tag and extract
    '   each line of optional example-text.
    '****************************************************
    Public Function getExample() As String Implements CommentParser.getExample
        'returns a string with any example text there may be

        Dim str As String
        Dim count As Integer

        getExample = ""
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            ' Only the first @example counts. Text on the tag line becomes the first line, and
            ' lines up to the next tag are appended with vbCr.
            If startsWith(str, "@example") Then
                'the example tag found
                str = Mid(str, Len("@example") + 1)
                str = Trim(str)
                getExample = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    ' No step back is needed, because the outer loop is left right after this
                    ' one.
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getExample = getExample & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getRemarks
    '
    'Purpose: Parse Comment for Remark-Tag and extract
    '   each line of optional remarks-text.
    '****************************************************
    Public Function getRemarks() As String Implements CommentParser.getRemarks
        'returns the remarks section from the parser
        Dim str As String
        Dim count As Integer

        getRemarks = ""
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            ' Like getExample, only the first @rem is read.
            If startsWith(str, "@rem") Then
                'the rem tag found
                str = Mid(str, 5)
                str = Trim(str)
                getRemarks = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getRemarks = getRemarks & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getReturn
    '
    'Purpose: Parse Comment for Return-Tag and extract line
    '   of optional Return-Text.
    '****************************************************
    Public Function getReturn() As String Implements CommentParser.getReturn
        'returns the return section from the comment
        Dim str As String
        Dim count As Integer

        getReturn = ""
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, "@return") Then
                'the return tag found
                str = Mid(str, 8)
                str = Trim(str)
                getReturn = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getReturn = getReturn & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getAuthor
    '
    'Purpose: Parse Comment for author-Tag and extract each
    '   line of optional text.
    '****************************************************
    Public Function getAuthor() As String Implements CommentParser.getAuthor
        Dim str As String
        Dim count As Integer

        getAuthor = ""
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, "@author") Then
                'the Author tag found
                str = Mid(str, 8)
                str = Trim(str)
                getAuthor = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getAuthor = getAuthor & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getRevision
    '
    'Purpose: Parse Comment for revision-Tag and extract
    '   each line of optional text.
    '****************************************************
    Public Function getRevision() As String Implements CommentParser.getRevision
        'returns the code revision and any comments
        Dim str As String
        Dim count As Integer

        getRevision = ""
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, "@revision") Then
                'the revision tag found
                str = Mid(str, 10)
                str = Trim(str)
                getRevision = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getRevision = getRevision & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getVersion
    '
    'Purpose: Parse Comment for version-Tag and extract each
    '   line of optional text.
    '****************************************************
    Public Function getVersion() As String Implements CommentParser.getVersion
        'returns the code Version and any comments
        Dim str As String
        Dim count As Integer

        getVersion = ""
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, "@version") Then
                'the Version tag found
                str = Mid(str, 9)
                str = Trim(str)
                getVersion = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getVersion = getVersion & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getUser1
    '
    'Purpose: Parse Comment for user1-Tag and extract each
    '   line of optional text.
    '****************************************************
    Public Function getUser1() As String Implements CommentParser.getUser1
        Dim str As String
        Dim count As Integer

        getUser1 = ""
        ' An unset user name leaves the tag as just "@", which would match every tag line, so
        ' the lookup returns "" instead.
        If Globals.LTrimAlsoTabs(user1) = "@" Then Exit Function
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, user1) Then
                'the user tag found
                str = Mid(str, Len(user1) + 1)
                str = Trim(str)
                getUser1 = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getUser1 = getUser1 & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getUser2
    '
    'Purpose: Parse Comment for user2-Tag and extract each
    '   line of optional text.
    '****************************************************
    Public Function getUser2() As String Implements CommentParser.getUser2
        Dim str As String
        Dim count As Integer

        getUser2 = ""
        If Globals.LTrimAlsoTabs(user2) = "@" Then Exit Function
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, user2) Then
                'the user tag found
                str = Mid(str, Len(user2) + 1)
                str = Trim(str)
                getUser2 = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getUser2 = getUser2 & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getUser3
    '
    'Purpose: Parse Comment for user3-Tag and extract each
    '   line of optional text.
    '****************************************************
    Public Function getUser3() As String Implements CommentParser.getUser3
        Dim str As String
        Dim count As Integer

        getUser3 = ""
        If Globals.LTrimAlsoTabs(user3) = "@" Then Exit Function
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, user3) Then
                'the user tag found
                str = Mid(str, Len(user3) + 1)
                str = Trim(str)
                getUser3 = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getUser3 = getUser3 & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getUser4
    '
    'Purpose: Parse Comment for user4-Tag and extract each
    '   line of optional text.
    '****************************************************
    Public Function getUser4() As String Implements CommentParser.getUser4
        Dim str As String
        Dim count As Integer

        getUser4 = ""
        If Globals.LTrimAlsoTabs(user4) = "@" Then Exit Function
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, user4) Then
                'the user tag found
                str = Mid(str, Len(user4) + 1)
                str = Trim(str)
                getUser4 = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getUser4 = getUser4 & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getUser5
    '
    'Purpose: Parse Comment for user5-Tag and extract each
    '   line of optional text.
    '****************************************************
    Public Function getUser5() As String Implements CommentParser.getUser5
        Dim str As String
        Dim count As Integer

        getUser5 = ""
        If Globals.LTrimAlsoTabs(user5) = "@" Then Exit Function
        count = 1
        While count <= comment.Count
            str = comment.Item(count)
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, user5) Then
                'the user tag found
                str = Mid(str, Len(user5) + 1)
                str = Trim(str)
                getUser5 = str
                count = count + 1
                While count <= comment.Count
                    str = comment.Item(count)
                    If startsWithTag(str) Then
                        Exit While
                    End If
                    str = processIndent(str)
                    getUser5 = getUser5 & vbCr & str
                    count = count + 1
                End While
                Exit While
            End If
            count = count + 1
        End While
    End Function

    '****************************************************
    '  Function: getIncludeSource
    '
    'Purpose: Parse Comment for include-surce-Tag and extract
    '   corresponding text.
    '****************************************************
    Public Function getIncludeSource() As String Implements CommentParser.getIncludeSource
        'returns the name of the file to include source from
        Dim str As String
        getIncludeSource = ""
        ' The last @includesource wins; the result is "" when there is none.
        For Each str In comment
            str = Trim(str)
            str = Globals.LTrimAlsoTabs(str)
            If startsWith(str, "@includesource") Then
                str = Mid(str, Len("@includesource") + 1)
                getIncludeSource = Trim(str)
            End If
        Next str
    End Function

    '****************************************************
    '  Function: insertEOLinCode
    '
    'Purpose: Argument of this function (string) is added
    '   Text of SourceCode-comments.
    '
    '   Replace line breaks by EOL-Symbols ($EOL$) for lines
    '   that are inside a code-section. Delimiters of code-
    '   sections are ($CODE$) and ($END-CODE$)
    '
    '   Inside the comment editor the text is returned unchanged.
    '   On error the original text is returned.
    '****************************************************
    Private Function insertEOLinCode(ByVal str As String) As String
        'Post-conditions:        returns the comment with the line breaks in code sections replaced by $EOL$

        Dim firstPosCode As Integer
        Dim lastPosCode As Integer
        Dim firstPart As String
        Dim secondPart As String
        Dim inBetweenPart As String
        Dim x As String
        firstPosCode = 1
        lastPosCode = 1
        firstPart = ""
        secondPart = str
        inBetweenPart = ""
        x = str
        ' This is checked while the comment setter runs, so isInCommentEditor has to be set
        ' before comment is assigned to take effect.
        If isInCommentEditor Then
            insertEOLinCode = str
            Exit Function
        End If
        insertEOLinCode = ""
        Try
            ' Each pass handles the first remaining $CODE$ ... $END-CODE$ block, then
            ' continues on the text after it; the loop ends only through one of the Exit
            ' Function paths. Example: "a$CODE$x" & vbCr & "y$END-CODE$b" becomes
            ' "a$CODE$x$EOL$y$END-CODE$b".
            While 1 <> 0
                firstPosCode = InStr(str, "$CODE$")
                If firstPosCode = 0 Then
                    insertEOLinCode = insertEOLinCode & secondPart
                    Exit Function
                End If
                lastPosCode = InStr(str, "$END-CODE$")
                If lastPosCode = 0 Then
                    insertEOLinCode = insertEOLinCode & secondPart
                    Exit Function
                End If
                ' An $END-CODE$ ahead of the next $CODE$ stops all processing; the rest of the
                ' text, including any later blocks, is appended unchanged.
                If firstPosCode > lastPosCode Then
                    insertEOLinCode = insertEOLinCode & secondPart
                    Exit Function
                End If
                'we have the code split up. adjust the $EOL$ tags and put it back together
                firstPart = Left(str, firstPosCode - 1)
                secondPart = Mid(str, lastPosCode + Len("$END-CODE$"))
                ' The middle part keeps both delimiters, so they stay in the result around the
                ' converted code.
                inBetweenPart = Left(str, lastPosCode + Len("$END-CODE$") - 1)
                inBetweenPart = Mid(inBetweenPart, firstPosCode)
                'drop $EOL$ before a line break, then change all vbCrLf and vbCr to $EOL$
                inBetweenPart = Replace(inBetweenPart, "$EOL$" & vbCr, vbCr, 1, -1, vbBinaryCompare)
                ' vbCrLf must be replaced before vbCr; in the other order the Cr would turn
                ' into $EOL$ and a bare Lf would be left behind in the code.
                inBetweenPart = Replace(inBetweenPart, vbCrLf, "$EOL$", 1, -1, vbBinaryCompare)
                inBetweenPart = Replace(inBetweenPart, vbCr, "$EOL$", 1, -1, vbBinaryCompare)
                insertEOLinCode = insertEOLinCode & firstPart & inBetweenPart
                str = secondPart
            End While
        Catch ex As Exception
            ' On any failure the untouched input is returned, not the partly built result.
            insertEOLinCode = x
        End Try
    End Function

End Class
