''' <summary>
''' Loads a macro definition file into a Hashtable of name-to-value entries, then expands "$NAME$"
''' calls in text against that table, recursively, to produce output. loadSrc must run before any
''' expansion because it creates the table. init sets the counters and turns replacement off, and
''' setMacroValue lets callers and the DOLIST expansion put strings or Collections into the same
''' table. evaluateMacro hands a macro's text to evaluateText, which walks it call by call and
''' either runs a built-in (counters, IDs, replacement toggles, DOLIST, IFNOTEMPTY) or looks up a
''' nested macro. The table, the counters and the replacement switch are shared by every expansion,
''' so a call's side effects show up in all text expanded after it.
''' </summary>
Public Class Template

    ''' <summary>
    ''' Public switch that the REPLACE-ON and REPLACE-OFF calls flip during expansion and that init
    ''' clears; while it is True, evaluateText applies replaceTable to the literal text of macros
    ''' that isReadOnlyMacro accepts.
    ''' </summary>
    Public replaceOn As Boolean
    ''' <summary>
    ''' Flat array read as pairs, a search string followed by its replacement, rebuilt from the
    ''' REPLACE-TABLE macro on each load.
    ''' </summary>
    Private replaceTable() As String

    ''' <summary>
    ''' Value that the next NEXT-ID call returns; it grows by one per call and only init sets it
    ''' back.
    ''' </summary>
    Private nextID As Integer
    ''' <summary>
    ''' Shared by COUNTER, RESET-COUNTER, INC-COUNTER and DEC-COUNTER; DOLIST neither saves nor
    ''' restores it, so a list body that changes it leaves the new value for the text that follows.
    ''' </summary>
    Private counter As Integer
    ''' <summary>
    ''' Number of the last line read from the file being loaded, used only to report where an
    ''' unterminated block starts; loadSrc resets it before each read.
    ''' </summary>
    Private currentLine As Integer
    Private mvarsrc As Hashtable

#Region "Public class methods"

    ''' <summary>
    ''' Must be called before expansion for NEXT-ID and COUNTER to start at 1, because both Integer
    ''' fields otherwise start at 0. The macro table is left alone.
    ''' </summary>
    Public Sub init()
        nextID = 1
        counter = 1
        replaceOn = False
    End Sub

#Region "Source text methods"

    ''' <summary>
    ''' Exposes the macro table itself; loadSrc assigns a new Hashtable, so a reference taken before
    ''' a load keeps pointing at the old entries.
    ''' </summary>
    Public Property src() As Hashtable
        Get
            Return mvarsrc
        End Get
        Set(ByVal value As Hashtable)
            mvarsrc = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 when the file was read and 2 or 3 when it failed; with silent set, every failure
    ''' gives 3 and FileErrors is not consulted. After the definitions are read, entries CHR0 to
    ''' CHR255 are added, each holding the character with that code, and the replacement table is
    ''' rebuilt from REPLACE-TABLE.
    ''' </summary>
    Public Function loadSrc(ByVal filename As String, Optional ByVal silent As Boolean = False) As Integer
        Dim sr As IO.StreamReader
        Dim ch As Long
        Dim rc As Integer
        Dim errno As Integer

Start:
        Try
            ' Each attempt, including a retry from Start, begins with a fresh table and line
            ' count, so nothing read by a failed attempt remains.
            currentLine = 0
            rc = 2

            src = New Hashtable

            sr = IO.File.OpenText(filename)
            rc = 0

            ' Each findMacro call consumes one definition, or the rest of the file if no later
            ' line starts with "$".
            While sr.Peek <> -1
                Call findMacro(sr, filename)
            End While

            sr.Close()

            ' If the definition file already holds a CHRn entry, Add throws here. The inner Catch
            ' then skips the remaining characters and the rebuild of replaceTable, and loadSrc
            ' still reports success.
            Try
                For ch = 0 To 255
                    src.Add("CHR" & CStr(ch), Chr(ch).ToString)
                Next ch

                ' Reset first, so that if reading REPLACE-TABLE throws, the pairs of a previously
                ' loaded file are not kept.
                replaceTable = Split("", " ")

                ' A REPLACE-TABLE definition such as "a b c d" gives two pairs: a becomes b, and c
                ' becomes d.
                replaceTable = parseReplaceMacro(CStr(src("REPLACE-TABLE")))
            Catch ex As Exception
            End Try

            loadSrc = rc

        Catch ex As Exception
            ' A duplicate macro name in the file also ends up here, because src.Add throws
            ' inside findMacro. The file is let go before a retry opens it again.
            If Not sr Is Nothing Then sr.Close()
            If silent Then
                errno = 3
            Else
                errno = FileErrors(filename, ex, "reading")
            End If
            ' The answer from FileErrors chooses the path: 0 retries the whole load from Start, 1
            ' and 2 both return 2, and anything else returns 3.
            Select Case errno
                Case 0
                    GoTo Start
                Case 1
                    Return 2
                Case 2
                    Return 2
                Case Else
                    Return 3
            End Select
        End Try
    End Function

    ''' <summary>
    ''' Splits on single spaces with text comparison; two spaces in a row yield an empty element,
    ''' which moves every later entry one place in the pairing.
    ''' </summary>
    Public Function parseReplaceMacro(ByVal macro As String) As String()
        Return Split(macro, " ", , CompareMethod.Text)
    End Function

    ''' <summary>
    ''' Reads forward to the next line whose first non-blank character is "$" and stores one entry,
    ''' or returns without storing anything if the file ends first. A name starting with "vbdoc-"
    ''' opens a block whose value is every following line up to a line reading "$end-" plus the same
    ''' name. Any other name takes the rest of its own line as its value.
    ''' </summary>
    Private Sub findMacro(ByVal sr As IO.StreamReader, ByVal filename As String)

        Dim MacroName As String
        Dim MacroValue As String
        Dim line As String
        Dim startLine As Integer

        Do
            If sr.Peek = -1 Then Exit Sub
            line = sr.ReadLine
            currentLine = currentLine + 1
            line = LTrim(line)
        Loop Until Left(line, 1) = "$"

        ' For "$TITLE$ Hello" the name comes back as "TITLE$", closing sign included, which the
        ' length arithmetic below relies on.
        MacroName = getMacroName(line)
        startLine = currentLine
        ' For a header "$vbdoc-x$" the name is "vbdoc-x$", so the block must close with
        ' "$end-vbdoc-x$"; the trailing sign is dropped only after the block is read.
        If Mid(MacroName, 1, 6) = "vbdoc-" Then
            Dim previousLine As String = ""

            MacroValue = ""
            ' Each line is appended one iteration after it is read, so the closing tag line, read
            ' last, never enters the value. Lines "a", "b", "$end-vbdoc-x$" build "a" & vbCr & "b"
            ' & vbCr, and the final vbCr is cut further down.
            Do
                MacroValue += previousLine

                If sr.Peek = -1 Then
                    addToLog("ERROR (config file): Error in configuration file " & filename & _
                             " on line " & startLine & ". Terminating tag $end-" & MacroName & " missing.")
                    ' The unterminated block is not stored; the loop in loadSrc then sees the end
                    ' of the file and stops.
                    Return
                End If
                line = sr.ReadLine
                currentLine = currentLine + 1
                ' Lines are kept untrimmed, with vbCr as the separator. Only the trimmed copy is
                ' tested against the end tag, so the tag may be indented.
                previousLine = line + vbCr
                line = Trim(line)
            Loop Until (line = "$end-" & MacroName)
        Else
            ' Skips the "$", the name and one more character. For "$TITLE$ Hello", Len("TITLE$") +
            ' 2 = 8, Mid gives " Hello", and LTrim leaves "Hello".
            MacroValue = Mid(line, Len(MacroName) + 2)
            MacroValue = LTrim(MacroValue)
        End If

        ' Stored names never end with "$", matching findMacroCall, which strips the same sign
        ' before a name is looked up.
        If Right(MacroName, 1) = "$" Then MacroName = Left(MacroName, Len(MacroName) - 1)

        If Right(MacroValue, 1) = vbCr Then MacroValue = Left(MacroValue, Len(MacroValue) - 1)
        src.Add(MacroName, MacroValue)

    End Sub

    ''' <summary>
    ''' Given text that starts with "$", returns the name after it. A space, tab or vbCr ends the
    ''' name, giving the bare name and a warning. The next "$" also ends it, giving the name with
    ''' that "$" still attached, trimmed. With neither, it warns and returns everything after the
    ''' first character. "$A$ b" gives "A$", "$A b" gives "A", and a lone "$" gives an empty name.
    ''' </summary>
    Private Function getMacroName(ByVal line As String)
        Dim symb As String
        Dim ch As Long
        Dim i As Long

        i = Len(line)
        For ch = 2 To i
            symb = Mid(line, ch, 1)

            Select Case symb
                Case " ", vbTab, vbCr
                    addToLog("WARNING (config file): Wrong macro name " & Left(line, ch - 1) & ".")
                    getMacroName = Left(line, ch - 1)
                    getMacroName = Mid(getMacroName, 2)
                    Exit Function
                Case "$"
                    getMacroName = Left(line, ch)
                    getMacroName = Mid(getMacroName, 2)
                    getMacroName = Trim(getMacroName)
                    Exit Function
            End Select
        Next ch
        ' After a full loop ch is Len(line) + 1, so the warning quotes the whole line.
        addToLog("WARNING (config file): Wrong macro name " & Left(line, ch - 1) & ".")
        getMacroName = Mid(line, 2)
    End Function

    ''' <summary>
    ''' Loads the file silently, which replaces the macro table, so any macros loaded earlier are
    ''' gone afterwards. On success it defines the two path macros, expands vbdoc-description, and
    ''' returns that text with its line breaks turned into spaces. On failure it returns a message
    ''' naming the file.
    ''' </summary>
    Public Function getTemplateDescription(ByVal file As String) As String

        getTemplateDescription = file
        If loadSrc(file, True) <> 0 Then
            getTemplateDescription = "Cannot read descriptionfrom " & file & "file."
            Exit Function
        End If

        setMacroValue("VBDOC-PATH", appPath)
        ' The macro gets the path without a trailing backslash, while the shared outputPath is
        ' left ending in one: "C:\out\" and "C:\out" both end up as macro "C:\out" and variable
        ' "C:\out\".
        If Right(outputPath, 1) = "\" Then
            outputPath = Left(outputPath, Len(outputPath) - 1)
        End If
        setMacroValue("OUTPUT-PATH", outputPath)

        outputPath = outputPath + "\"

        getTemplateDescription = evaluateMacro("vbdoc-description")
        getTemplateDescription = Replace(getTemplateDescription, vbCr, " ")
    End Function

    ''' <summary>
    ''' Replaces any existing entry with the given value, which may be a string or a Collection.
    ''' Hashtable.Remove ignores a missing key, and an Add that throws is dropped, so the call never
    ''' reports a failure.
    ''' </summary>
    Public Sub setMacroValue(ByVal macro As String, ByVal value As Object)

        Try
            src.Remove(macro)
        Catch ex As Exception
        End Try

        Try

            src.Add(macro, value)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#End Region

    '====================================================================

#Region "Private class methods"

#Region "Evaluation routines"

    ''' <summary>
    ''' Only String values are expanded. A Collection or a name with no entry returns the bare name
    ''' without "$" signs, and any exception, including a table not yet loaded, returns "$name$". A
    ''' nested call keeps "$$" so escaped signs survive every inner level; the outermost call
    ''' collapses them once, so "cost $$5" comes out as "cost $5".
    ''' </summary>
    Public Function evaluateMacro(ByVal macroName As String, Optional ByVal isNestedEvaluation As Boolean = False) As String
        Dim macroText As String
        Dim expanded As String

        Try
            If TypeName(src(macroName)) = "String" Then
                macroText = CStr(src(macroName))
            Else
                Return macroName
            End If

            ' Replacement is allowed only for names that isReadOnlyMacro accepts, and even then
            ' only while replaceOn is set.
            If isReadOnlyMacro(macroName) Then
                expanded = evaluateText(macroText, True)
            Else
                expanded = evaluateText(macroText)
            End If

            If Not isNestedEvaluation Then
                expanded = Replace(expanded, "$$", "$")
            End If

        Catch ex As Exception
            expanded = "$" & macroName & "$"
        End Try

        Return expanded
    End Function

    ''' <summary>
    ''' Used here only by evaluateMacro, where True lets the replacement table touch that macro's
    ''' literal text. Any other name, including every name defined in the loaded file, gives False.
    ''' </summary>
    Public Function isReadOnlyMacro(ByVal macroName As String) As Boolean
        Select Case macroName
            Case "VBDOC-PATH", "OUTPUT-PATH", "PROJECT-NAME", "TITLE-PAGE-TEXT"
                Return True

                'MEMBER VARIABLES AND COUNTERS
            Case "NEXT-ID", "COUNTER", "RESET-COUNTER", "INC-COUNTER", "DEC-COUNTER"
                Return True

                'FILE LINKS
            Case "SEE-LINK-LIST", "EXAMPLE-LINK-LIST", "APPLIES-LINK-LIST"
                Return True

                'INDEX LINKS
            Case "INDEX-LINK-LIST", "FORMS-LINK-LIST", "OBJECTS-LINK-LIST"
                Return True

                'NAMESPACE OBJECTS LINKS
            Case "STDMODULES-LINK-LIST", "METHODS-LINK-LIST", "FUNCTIONS-LINK-LIST"
                Return True
            Case "PROPS-LINK-LIST", "EVENTS-LINK-LIST", "VARS-LINK-LIST", "CONSTANTS-LINK-LIST"
                Return True
            Case "GROUP-PROJECTS-LIST", "PARAM-LIST", "SET01-LIST", "SET02-LIST", "SET03-LIST"
                Return True

                'LIST ITEMS
            Case "LIST-ITEM-NUMBER", "LIST-ITEM-LABEL", "LIST-ITEM-FIRST", "LIST-ITEM-LAST"
                Return True
            Case "LIST-ITEM", "LIST-ITEM-LOCATION", "LIST-ITEM-FILE", "LIST-ITEM-HELPID"
                Return True
            Case "LIST-ITEM-PARAM", "LIST-ITEM-CONSTANT", "LIST-ITEM-VALUE"
                Return True

                'CLASS MEMBERS
            Case "MEMBER-NAME", "MEMBER-DESCRIPTION", "MEMBER-REMARKS", "MEMBER-RETURN"
                Return True
            Case "MEMBER-NEEDS-PARENT", "MEMBER-AUTHOR", "MEMBER-REVISION"
                Return True
            Case "MEMBER-VERSION", "MEMBER-USER1"
                Return True
            Case "MEMBER-USER2", "MEMBER-USER3", "MEMBER-USER4", "MEMBER-USER5"
                Return True
            Case "MEMBER-PUBLIC", "MEMBER-PRIVATE", "MEMBER-FRIEND"
                Return True
            Case "MEMBER-DECLARATION", "MEMBER-SOURCECODE"
                Return True
            Case "NAMESPACES-LINK-LIST", "STRUCTURES-LINK-LIST", "INTERFACES-LINK-LIST"
                Return True
            Case "DELEGATES-LINK-LIST", "ENUMS-LINK-LIST"
                Return True
            Case "SUPERCLASSES-LINK-LIST", "SUBCLASSES-LINK-LIST"
                Return True
            Case "MEMBER-FULLNAME", "MEMBER-NAMESPACE", "MEMBER-ASSEMBLY-NAME"
                Return True
            Case "MEMBER-PROTECTED-FRIEND", "MEMBER-PROTECTED", "MEMBER-LINK"
                Return True
            Case "MEMBER-PARENT", "MEMBER-EXAMPLE", "EXCEPTIONS-LIST"
                Return True
            Case "LIST-ITEM-COMMENT", "LIST-ITEM-TYPE", "HXCOMP-PATH"
                Return True
            Case "CUSTOM-VAR1", "CUSTOM-VAR2", "CUSTOM-VAR3"
                Return True
            Case "TEMPLATE-PATH"
                Return True

            Case "CONSTRUCTORS-LINK-LIST"
                Return True

            Case "LIST-ITEM-SUMMARY", "LIST-ITEM-FULLNAME"
                Return True
            Case "MEMBER-PURE-NAME"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ' BEGIN Evaluation routines
    Private Function evaluateText(ByVal tpl As String, Optional ByVal replaceAllowed As Boolean = False) As String
        Dim endd As Integer
        Dim value As String
        Dim From As Integer
        Dim macro As String

        Dim text As String

        Dim j As Integer

        j = 1
        While j <= Len(tpl)
            ' endd is reset to the end of the text so findMacroCall searches everything that
            ' remains. On return, j sits on the opening "$" and endd on the call's last character.
            endd = Len(tpl)
            From = j
            macro = findMacroCall(tpl, j, endd)
            ' No further call exists; the remaining text is still passed to replacement below.
            ' A lone "$" gives an empty name: it stays as text and the scan goes on after it.
            If macro Is Nothing Then
                j = Len(tpl) + 1
            ElseIf macro = "" Then
                j = j + 1
            End If

            ' Positions after the rewritten text shift by the change in its length. With tpl
            ' "ab$X$", From 1 and j 3, if "ab" becomes "abc", endd moves from 5 to 6 and j to 4,
            ' still on "$X$".
            If replaceOn And replaceAllowed Then
                text = Mid(tpl, From, j - From)
                text = replaceStrings(text, replaceTable)
                tpl = replaceFromTo(tpl, text, From, j - 1)
                endd = endd + (Len(text) - (j - From))
                j = From + Len(text)
            End If

            ' A Nothing result also fails this test, because Visual Basic compares Nothing as
            ' equal to an empty string.
            If macro <> "" Then

                Select Case macro
                    Case "NEXT-ID"
                        value = evaluateNEXTID()
                    Case "IN-NEW-FILE"
                        value = evaluateINNEWFILE()
                    Case "COUNTER"
                        value = evaluateCOUNTER()
                    Case "RESET-COUNTER"
                        value = evaluateRESETCOUNTER()
                    Case "INC-COUNTER"
                        value = evaluateINCCOUNTER()
                    Case "DEC-COUNTER"
                        value = evaluateDECCOUNTER()
                    Case "REPLACE-ON"
                        value = evaluateREPLACEON()
                    Case "REPLACE-OFF"
                        value = evaluateREPLACEOFF()
                    Case "DOLIST"
                        ' DOLIST and IFNOTEMPTY receive the whole text and the call's start, and
                        ' move endd to the end of their closing tag, so the whole block is
                        ' replaced, not just the opening call.
                        value = evaluateDOLIST(tpl, j, endd)
                    Case "IFNOTEMPTY"
                        value = evaluateIFNOTEMPTY(tpl, j, endd)
                    Case Else
                        value = evaluateMacro(macro, True)
                End Select
                ' Replaces positions j to endd with the value; calls whose function returns no
                ' value, such as INC-COUNTER, simply disappear from the text.
                tpl = replaceFromTo(tpl, value, j, endd)
                j = j + Len(value)
            End If

        End While

        Return tpl
    End Function

    ''' <summary>
    ''' Returns Nothing when no unescaped "$" lies between start and endd; start is then 0 or past
    ''' endd. "$$" is skipped as an escaped sign. Otherwise start is left on the "$" found and endd
    ''' on the call's last character: for "x $A$ y" from 1, start becomes 3, the name is "A$", endd
    ''' is 3 + 2 = 5, and "A" is returned.
    ''' </summary>
    Private Function findMacroCall(ByVal str As String, ByRef start As Integer, ByRef endd As Integer) As String
        'str can be null sized
        'start and endd are any integers
        'findMacroCall is a text between after $ sign on start position and another $ sign
        Dim lineEnd As Integer
        Dim find As String

        While start <= endd
            start = InStr(start, str, "$")
            If start = 0 Then Exit While

            If Mid(str, start + 1, 1) = "$" Then
                start = start + 2
            Else
                find = Mid(str, start)
                lineEnd = InStr(1, find, vbCr)
                ' A call never spans lines, because the name is read only up to the next vbCr.
                If lineEnd <> 0 Then find = Left(find, lineEnd - 1)
                find = getMacroName(find)
                ' Counted before the closing "$" is removed, so endd lands on that sign. For a
                ' name ended by a space it lands on the name's last letter, and the space stays in
                ' the text.
                endd = start + Len(find)
                If Right(find, 1) = "$" Then find = Left(find, Len(find) - 1)
                Return find
            End If

        End While

    End Function

    ''' <summary>
    ''' Replaces positions From..upTo inclusive. Example: "abcde", "X", 2, 4 gives "aXe".
    ''' </summary>
    Private Function replaceFromTo(ByVal str As String, ByVal replacement As String, ByVal From As Integer, ByVal upTo As Integer) As String
        Dim s As String

        s = Left(str, From - 1)
        s = s & replacement
        s = s & Mid(str, upTo + 1)

        Return s
    End Function

    ''' <summary>
    ''' Applies the pairs in order, each one case-insensitively, so a later pair also sees what
    ''' earlier pairs produced. With an odd number of entries the last has no partner; its index
    ''' error is skipped by On Error Resume Next, and the text so far is returned.
    ''' </summary>
    Public Function replaceStrings(ByVal text As String, ByVal table() As String) As String
        Dim i As Integer
        On Error Resume Next

        For i = 0 To UBound(table) Step 2
            text = Replace(text, table(i), table(i + 1), , , CompareMethod.Text)
        Next i
        Return text
    End Function

#End Region

#Region "Counter macros"
    ''' <summary>
    ''' Gives the current value without changing it; right after init it reads "1".
    ''' </summary>
    Private Function evaluateCOUNTER() As String
        Return CStr(counter)
    End Function
    ''' <summary>
    ''' The counter-changing macros and the replacement switches return no value, so their calls
    ''' leave nothing in the output and act only through the shared fields.
    ''' </summary>
    Private Function evaluateRESETCOUNTER() As String
        counter = 1
    End Function

    Private Function evaluateINCCOUNTER() As String
        counter = counter + 1
    End Function
    Private Function evaluateDECCOUNTER() As String
        counter = counter - 1
    End Function
    ''' <summary>
    ''' Returns the current number, then advances it: after init, three calls give "1", "2" and "3".
    ''' </summary>
    Private Function evaluateNEXTID() As String
        evaluateNEXTID = CStr(nextID)
        nextID = nextID + 1
    End Function
    ''' <summary>
    ''' Inserts the shared newFileDelimiter text where the call stood.
    ''' </summary>
    Private Function evaluateINNEWFILE() As String
        evaluateINNEWFILE = newFileDelimiter
    End Function


    ''' <summary>
    ''' Takes effect from the next text segment evaluateText handles; text before this call in the
    ''' same pass has already gone through the replacement step.
    ''' </summary>
    Private Function evaluateREPLACEON() As String
        replaceOn = True
    End Function
    Private Function evaluateREPLACEOFF() As String
        replaceOn = False
    End Function
#End Region

#Region "Macros DOLIST and IFNOTEMPTY"

    ''' <summary>
    ''' Expands a block made of a header line "$IFNOTEMPTY$ $NAME$", a body, an optional "$ELSEIF$"
    ''' and a closing "$END-IFNOTEMPTY$". start is the position of the opening "$" in str, and endd
    ''' is set to the last character to be replaced. Only the chosen part is expanded, so counters
    ''' or IDs in the other part do not advance.
    ''' </summary>
    Private Function evaluateIFNOTEMPTY(ByVal str As String, ByVal start As Integer, ByRef endd As Integer) As String
        Dim elseifPartStart As Integer
        Dim elsePartEnd As Integer

        Dim ifPart As String
        Dim elsePart As String

        Dim condition As String
        Dim ifNotEmptyLevel As Integer
        Dim mcrName As String

        Dim macroend As Integer

        macroend = start

        endd = start

        ' From here on, positions count from the opening "$"; macroend keeps that sign's place in
        ' the caller's text for converting back.
        str = Mid(str, start)
        start = InStr(1, str, vbCr)

        If start = 0 Then
            addToLog("WARNING (template file): Wrong syntax of IFNOTEMPTY macro. Unfinished line.")
            ' Points one past the end of the caller's text, so the rest of the template is
            ' removed.
            endd = macroend + Len(str)
            Return ""
        End If

        ifPart = Left(str, start)
        ' Skips the 12 characters of "$IFNOTEMPTY$"; the condition is the first macro call on the
        ' rest of the header line.
        ifPart = Mid(ifPart, 13)


        condition = findMacroCall(ifPart, 1, Len(ifPart))

        Select Case condition
            Case "DOLIST", "IFNOTEMPTY", ""
                addToLog("WARNING (template file): Wrong argument """ & condition & """ of IFNOTEMPTY macro.")
                ' Ends the replaced span on the header's vbCr, so only the header line is dropped
                ' and the body stays as ordinary text.
                endd = macroend + start - 1
                Return ""
        End Select

        ' macroend now holds the caller's position of the first body character, and str starts
        ' there.
        macroend = macroend + start
        str = Mid(str, start + 1)
        start = 1

        'Searching for parts
        elseifPartStart = 0
        elsePartEnd = 0
        ifNotEmptyLevel = 0

        Dim tmp As String

        ' Only IFNOTEMPTY calls raise the nesting level, so an "$ELSEIF$" or "$END-IFNOTEMPTY$"
        ' belonging to an inner block is not taken as this block's. Each call found is skipped
        ' whole by moving start past endd.
        While start <= Len(str)
            endd = Len(str)
            tmp = findMacroCall(str, start, endd)
            If tmp Is Nothing Then
                start = Len(str) + 1
            Else
                mcrName = tmp
                Select Case mcrName
                    Case "IFNOTEMPTY"
                        ifNotEmptyLevel = ifNotEmptyLevel + 1
                    Case "ELSEIF"
                        If ifNotEmptyLevel = 0 Then
                            elseifPartStart = start
                        End If
                    Case "END-IFNOTEMPTY"

                        If ifNotEmptyLevel = 0 Then
                            elsePartEnd = start
                            ' Pushing endd to the end stops the scan at the first matching end
                            ' tag.
                            endd = Len(str)
                        Else
                            ifNotEmptyLevel = ifNotEmptyLevel - 1
                        End If

                End Select
                start = endd + 1
            End If
        End While

        If elsePartEnd = 0 Then
            addToLog("WARNING (template file): Wrong syntax of IFNOTEMPTY macro. $END-IFNOTEMPTY tag missing.")
            endd = macroend + Len(str) - 1
            Return ""
        End If


        ' Without "$ELSEIF$", the then-part runs up to the end tag, and the else-part, which
        ' starts 8 characters past the tag, comes out empty.
        If elseifPartStart = 0 Then
            elseifPartStart = elsePartEnd
        End If

        ifPart = Left(str, elseifPartStart - 1)

        elsePart = Left(str, elsePartEnd - 1)
        ' Skips the 8 characters of "$ELSEIF$".
        elsePart = Mid(elsePart, elseifPartStart + 8)

        ' "$END-IFNOTEMPTY$" is 16 characters, so its last one sits at macroend + elsePartEnd - 1
        ' + 15. For "$IFNOTEMPTY$ $A$", vbCr, "X$END-IFNOTEMPTY$": the vbCr is at 17, macroend
        ' becomes 18, the tag is found at 2, and endd is 18 + 2 + 14 = 34, the text's last
        ' character.
        endd = macroend + elsePartEnd + 14

        If isEmptyMacro(condition) Then
            ' The chosen part is expanded with replacement off, whatever replaceOn holds.
            evaluateIFNOTEMPTY = evaluateText(elsePart)
        Else
            evaluateIFNOTEMPTY = evaluateText(ifPart)
        End If

    End Function

    ''' <summary>
    ''' Expands a block made of a header "$DOLIST$ $LIST-NAME$", a body, and "$END-DOLIST$". The
    ''' named entry must hold a Collection; the body is expanded once per item with the LIST-ITEM
    ''' macros set to that item, and the results are joined. Everything the loop overwrites is saved
    ''' first and put back on both the normal and the error exit, so an enclosing DOLIST and the
    ''' text after the block see their own values again.
    ''' </summary>
    Private Function evaluateDOLIST(ByVal str As String, ByVal start As Integer, ByRef endd As Integer) As String
        On Error GoTo ErrHandler
        Dim listMacroEnd As Integer
        Dim itemStart As Integer

        Dim currentItem As ListItem
        Dim I As Integer

        Dim items As Object
        Dim item As String
        Dim shortName As String

        Dim listMacro As String
        Dim listBody As String
        Dim doListLevel As Integer

        Dim macroend As Integer
        Dim macroName As String

        Dim listObjectsLinks As Collection
        Dim listForms As Collection
        Dim listInterfaces As Collection
        Dim listStructures As Collection
        Dim listDelegates As Collection
        Dim listEnums As Collection
        Dim listConstructors As Collection
        Dim listProperties As Collection
        Dim listMethods As Collection
        Dim listEvents As Collection
        Dim listVariables As Collection
        Dim listConstants As Collection
        Dim listStdModules As Collection
        Dim listOverloaded As Collection

        Dim fullname As String
        '
        ' ARE TRASHCANS AND MUST NOT BE REPLACED BECAUSE OF THE MECHANISM OF HIDDEN TEMPLATES
        '
        Dim listItemFirst As String
        Dim listItemLast As String
        Dim listItemNumber As String
        Dim listItemParam As String
        Dim listItemConst As String
        Dim listItemValue As String
        Dim listItemFile As String
        Dim listItemText As String
        Dim listItemFullname As String
        Dim listItemLocation As String
        Dim listItemLabel As String
        Dim listItemType As String
        Dim listItemComment As String
        Dim listItemSummary As String

        Dim listItemHelpID As String

        ' The saved values are read with errors ignored, because an entry may hold a value that
        ' cannot go into a String.
        On Error Resume Next

        listItemFirst = src("LIST-ITEM-FIRST")
        listItemLast = src("LIST-ITEM-LAST")
        listItemNumber = src("LIST-ITEM-NUMBER")
        listItemParam = src("LIST-ITEM-PARAM")
        listItemConst = src("LIST-ITEM-CONSTANT")
        listItemFile = src("LIST-ITEM-FILE")
        listItemText = src("LIST-ITEM")
        listItemFullname = src("LIST-ITEM-FULLNAME")
        listItemLocation = src("LIST-ITEM-LOCATION")
        listItemLabel = src("LIST-ITEM-LABEL")
        listItemType = src("LIST-ITEM-TYPE")
        listItemComment = src("LIST-ITEM-COMMENT")
        listItemSummary = src("LIST-ITEM-SUMMARY")
        listItemHelpID = src("LIST-ITEM-HELPID")
        listItemValue = src("LIST-ITEM-VALUE")

        On Error GoTo ErrHandler

        ' Items of namespace and type lists replace these Collections inside the loop, so the
        ' outer values are kept here; a String stored under one of these names jumps to
        ' ErrHandler.
        listObjectsLinks = CType(src("OBJECTS-LINK-LIST"), Collection)

        listForms = CType(src("FORMS-LINK-LIST"), Collection)

        listInterfaces = CType(src("INTERFACES-LINK-LIST"), Collection)

        listStructures = CType(src("STRUCTURES-LINK-LIST"), Collection)
        listDelegates = CType(src("DELEGATES-LINK-LIST"), Collection)

        listEnums = CType(src("ENUMS-LINK-LIST"), Collection)
        listConstructors = CType(src("CONSTRUCTORS-LINK-LIST"), Collection)
        listProperties = CType(src("PROPS-LINK-LIST"), Collection)

        listMethods = CType(src("METHODS-LINK-LIST"), Collection)
        listEvents = CType(src("EVENTS-LINK-LIST"), Collection)
        listVariables = CType(src("VARS-LINK-LIST"), Collection)
        listConstants = CType(src("CONSTANTS-LINK-LIST"), Collection)
        listStdModules = CType(src("STDMODULES-LINK-LIST"), Collection)

        listOverloaded = CType(src("OVERLOAD-LINK-LIST"), Collection)


        endd = start

        macroend = start

        str = Mid(str, start)
        start = InStr(1, str, vbCr)

        If start = 0 Then
            evaluateDOLIST = ""
            addToLog("WARNING (template file): Wrong syntax of DOLIST macro. Unfinished line.")
            endd = macroend + Len(str)
            Exit Function
        End If

        listMacro = Left(str, start)
        ' Skips the 8 characters of "$DOLIST$"; the list name is the first macro call on the rest
        ' of the header line.
        listMacro = Mid(listMacro, 9)

        listMacro = findMacroCall(listMacro, 1, Len(listMacro))

        Select Case listMacro
            Case "DOLIST", "IFNOTEMPTY", ""
                evaluateDOLIST = ""
                addToLog("WARNING (template file): Wrong argument """ & listMacro & """ of DOLIST macro.")
                ' Only the header line, up to its vbCr, is dropped.
                endd = macroend + start - 1
                Exit Function
        End Select

        macroend = macroend + start
        str = Mid(str, start + 1)

        start = 1
        'Searching for 2 parts
        listMacroEnd = 0
        'For cycle for searching 2 parts
        doListLevel = 0

        Dim tmp As String
        ' Nested DOLIST calls raise the level, so an inner "$END-DOLIST$" is not matched to this
        ' block; IFNOTEMPTY nesting is not counted here.
        While start <= Len(str)
            endd = Len(str)
            tmp = findMacroCall(str, start, endd)
            If tmp Is Nothing Then
                start = Len(str) + 1
            Else
                macroName = tmp

                Select Case macroName
                    Case "DOLIST"
                        doListLevel = doListLevel + 1
                    Case "END-DOLIST"
                        If doListLevel = 0 Then
                            listMacroEnd = start
                            endd = Len(str)
                        Else
                            doListLevel = doListLevel - 1
                        End If
                End Select
                start = endd + 1
            End If

        End While

        If listMacroEnd = 0 Then
            evaluateDOLIST = ""
            addToLog("WARNING (template file): Wrong syntax of DOLIST macro. $END-DOLIST tag missing.")
            endd = macroend + Len(str) - 1
            Exit Function
        End If

        listBody = Left(str, listMacroEnd - 1)
        ' "$END-DOLIST$" is 12 characters, so its last one is at macroend + listMacroEnd - 1 + 11.
        endd = macroend + listMacroEnd + 10

        ' A list with no entry, or one that is not a Collection, turns the whole block into
        ' nothing, without a warning.
        If TypeName(src(listMacro)) <> "Collection" Then
            evaluateDOLIST = ""
            Exit Function
        End If

        'Compose the list
        items = src(listMacro)

        ' Cleared for these two lists and set back to True on the exits that follow.
        Select Case listMacro
            Case "SUPERCLASSES-LINK-LIST", "EXCEPTIONS-LIST"
                warnDeadLink = False
        End Select

        ' Parameter, set and superclass lists keep their stored order. Constants are sorted by
        ' ListItem.sortCollectionByName, and every other list by ListItem.sortCollection.
        Select Case listMacro
            Case "SET01-LIST", "SET02-LIST", "SET03-LIST", "PARAM-LIST", "SUPERCLASSES-LINK-LIST"
                'NEED NO SORTING
            Case "CONSTANTS-LINK-LIST"
                items = ListItem.sortCollectionByName(items)
            Case Else
                items = ListItem.sortCollection(items)
        End Select

        itemStart = 1

        For Each currentItem In items

            ' LIST-ITEM-FIRST and LIST-ITEM-LAST hold "1" or an empty string, which isEmptyMacro
            ' reads as set or not set, so a body can test them with IFNOTEMPTY; a one-item list
            ' has both set.
            If itemStart = 1 Then
                setMacroValue("LIST-ITEM-FIRST", "1")
            Else
                setMacroValue("LIST-ITEM-FIRST", "")
            End If
            If itemStart = items.count Then
                setMacroValue("LIST-ITEM-LAST", "1")
            Else
                setMacroValue("LIST-ITEM-LAST", "")
            End If
            setMacroValue("LIST-ITEM-NUMBER", CStr(itemStart))
            fullname = currentItem.label
            setMacroValue("LIST-ITEM-LABEL", fullname)

            ' Set and parameter lists fill only their own fields; for these lists the other
            ' LIST-ITEM macros keep whatever they held before.
            Select Case listMacro
                Case "SET01-LIST", "SET02-LIST", "SET03-LIST"

                    setMacroValue("LIST-ITEM-PARAM", currentItem.parameter)
                    setMacroValue("LIST-ITEM-CONSTANT", currentItem.constant)
                    setMacroValue("LIST-ITEM-VALUE", currentItem.constantValue)
                    setMacroValue("LIST-ITEM-LABEL", fullname)
                Case "PARAM-LIST"
                    setMacroValue("LIST-ITEM-PARAM", currentItem.parameter)

                Case Else

                    item = currentItem.name

                    setMacroValue("LIST-ITEM-FILE", currentItem.file)
                    setMacroValue("LIST-ITEM", item)
                    setMacroValue("LIST-ITEM-FULLNAME", currentItem.fullname)
                    setMacroValue("LIST-ITEM-LOCATION", currentItem.location)
                    setMacroValue("LIST-ITEM-LABEL", fullname)
                    setMacroValue("LIST-ITEM-TYPE", currentItem.type)
                    setMacroValue("LIST-ITEM-COMMENT", currentItem.comment)
                    setMacroValue("LIST-ITEM-SUMMARY", currentItem.summary)
                    setMacroValue("LIST-ITEM-HELPID", currentItem.helpID)
                    setMacroValue("LIST-ITEM-VALUE", currentItem.constantValue)

                    ' Exception names are cut to the part after the last dot, so
                    ' "System.IO.IOException" gives "IOException". A name with no dot is kept
                    ' whole, because InStrRev then returns 0.
                    If listMacro = "EXCEPTIONS-LIST" Then
                        shortName = item
                        On Error Resume Next
                        I = InStrRev(item, ".")
                        shortName = Mid(item, I + 1)

                        setMacroValue("LIST-ITEM", shortName)
                        On Error GoTo ErrHandler
                    End If

                    Dim tmpItemWrapRef As Wrapper
                    tmpItemWrapRef = currentItem.targetWrapper


                    ' An item with a target lets the body list that target's contents. An item of
                    ' NAMESPACES-LINK-LIST gets type lists from store and empty member lists. An
                    ' item of one of the type lists gets member and nested type lists from store,
                    ' with an empty module list.
                    If tmpItemWrapRef IsNot Nothing Then

                        Select Case listMacro
                            Case "NAMESPACES-LINK-LIST"
                                ' These writes replace the outer lists only for this item's body;
                                ' the values saved before the loop are put back afterwards.
                                setMacroValue("OBJECTS-LINK-LIST", store.getClassesList(tmpItemWrapRef))
                                setMacroValue("FORMS-LINK-LIST", store.getFormsList(tmpItemWrapRef))
                                setMacroValue("INTERFACES-LINK-LIST", store.getInterfacesList(tmpItemWrapRef))
                                setMacroValue("STRUCTURES-LINK-LIST", store.getStructuresList(tmpItemWrapRef))
                                setMacroValue("DELEGATES-LINK-LIST", store.getDelegatesList(tmpItemWrapRef))
                                setMacroValue("ENUMS-LINK-LIST", store.getEnumsList(tmpItemWrapRef))
                                setMacroValue("STDMODULES-LINK-LIST", store.getModulesList(tmpItemWrapRef))
                                setMacroValue("CONSTRUCTORS-LINK-LIST", New Collection())

                                setMacroValue("PROPS-LINK-LIST", New Collection())
                                setMacroValue("METHODS-LINK-LIST", New Collection())
                                setMacroValue("EVENTS-LINK-LIST", New Collection())
                                setMacroValue("VARS-LINK-LIST", New Collection())
                                setMacroValue("CONSTANTS-LINK-LIST", New Collection())

                            Case "FORMS-LINK-LIST", "OBJECTS-LINK-LIST", "INTERFACES-LINK-LIST", "STRUCTURES-LINK-LIST", "DELEGATES-LINK-LIST", "STDMODULES-LINK-LIST"

                                setMacroValue("OBJECTS-LINK-LIST", store.getClassesList(tmpItemWrapRef))
                                setMacroValue("FORMS-LINK-LIST", store.getFormsList(tmpItemWrapRef))
                                setMacroValue("INTERFACES-LINK-LIST", store.getInterfacesList(tmpItemWrapRef))
                                setMacroValue("STRUCTURES-LINK-LIST", store.getStructuresList(tmpItemWrapRef))
                                setMacroValue("DELEGATES-LINK-LIST", store.getDelegatesList(tmpItemWrapRef))
                                setMacroValue("ENUMS-LINK-LIST", store.getEnumsList(tmpItemWrapRef))
                                setMacroValue("STDMODULES-LINK-LIST", New Collection())

                                setMacroValue("CONSTRUCTORS-LINK-LIST", store.getConstructorsList(tmpItemWrapRef))
                                setMacroValue("PROPS-LINK-LIST", store.getPropsList(tmpItemWrapRef))
                                setMacroValue("METHODS-LINK-LIST", store.getMethodsList(tmpItemWrapRef))
                                setMacroValue("EVENTS-LINK-LIST", store.getEventsList(tmpItemWrapRef))
                                setMacroValue("VARS-LINK-LIST", store.getVariablesList(tmpItemWrapRef))
                                setMacroValue("CONSTANTS-LINK-LIST", store.getConstantsList(tmpItemWrapRef))

                        End Select

                        'For the future USE !!!!!!!
                        setMacroValue("OVERLOAD-LINK-LIST", store.getOverloadedList(tmpItemWrapRef))
                    End If
            End Select

            'parse the list item
            evaluateDOLIST = evaluateDOLIST & evaluateText(listBody, False)
            itemStart = itemStart + 1
        Next

        'RESTORE THE MACROS
        setMacroValue("LIST-ITEM-FIRST", listItemFirst)
        setMacroValue("LIST-ITEM-LAST", listItemLast)
        setMacroValue("LIST-ITEM-NUMBER", listItemNumber)
        setMacroValue("LIST-ITEM-PARAM", listItemParam)
        setMacroValue("LIST-ITEM-CONSTANT", listItemConst)
        setMacroValue("LIST-ITEM-FILE", listItemFile)
        setMacroValue("LIST-ITEM", listItemText)
        setMacroValue("LIST-ITEM-FULLNAME", listItemFullname)
        setMacroValue("LIST-ITEM-LOCATION", listItemLocation)
        setMacroValue("LIST-ITEM-LABEL", listItemLabel)
        setMacroValue("LIST-ITEM-TYPE", listItemType)
        setMacroValue("LIST-ITEM-COMMENT", listItemComment)
        setMacroValue("LIST-ITEM-SUMMARY", listItemSummary)
        setMacroValue("LIST-ITEM-HELPID", listItemHelpID)
        setMacroValue("LIST-ITEM-VALUE", listItemValue)

        setMacroValue("OBJECTS-LINK-LIST", listObjectsLinks)

        setMacroValue("FORMS-LINK-LIST", listForms)

        setMacroValue("INTERFACES-LINK-LIST", listInterfaces)
        setMacroValue("STRUCTURES-LINK-LIST", listStructures)
        setMacroValue("DELEGATES-LINK-LIST", listDelegates)
        setMacroValue("ENUMS-LINK-LIST", listEnums)

        setMacroValue("CONSTRUCTORS-LINK-LIST", listConstructors)

        setMacroValue("PROPS-LINK-LIST", listProperties)
        setMacroValue("METHODS-LINK-LIST", listMethods)

        setMacroValue("EVENTS-LINK-LIST", listEvents)
        setMacroValue("VARS-LINK-LIST", listVariables)
        setMacroValue("CONSTANTS-LINK-LIST", listConstants)

        setMacroValue("STDMODULES-LINK-LIST", listStdModules)

        setMacroValue("OVERLOAD-LINK-LIST", listOverloaded)

        warnDeadLink = True
        Exit Function

ErrHandler:
        ' An error anywhere in the loop yields no output for the whole block, even for items
        ' already expanded.
        evaluateDOLIST = ""
        'RESTORE THE MACROS
        setMacroValue("LIST-ITEM-FIRST", listItemFirst)
        setMacroValue("LIST-ITEM-LAST", listItemLast)
        setMacroValue("LIST-ITEM-NUMBER", listItemNumber)
        setMacroValue("LIST-ITEM-PARAM", listItemParam)
        setMacroValue("LIST-ITEM-CONSTANT", listItemConst)
        setMacroValue("LIST-ITEM-FILE", listItemFile)
        setMacroValue("LIST-ITEM", listItemText)
        setMacroValue("LIST-ITEM-FULLNAME", listItemFullname)
        setMacroValue("LIST-ITEM-LOCATION", listItemLocation)
        setMacroValue("LIST-ITEM-LABEL", listItemLabel)
        setMacroValue("LIST-ITEM-TYPE", listItemType)
        setMacroValue("LIST-ITEM-COMMENT", listItemComment)
        setMacroValue("LIST-ITEM-SUMMARY", listItemSummary)
        setMacroValue("LIST-ITEM-HELPID", listItemHelpID)
        setMacroValue("LIST-ITEM-VALUE", listItemValue)

        setMacroValue("OBJECTS-LINK-LIST", listObjectsLinks)
        setMacroValue("FORMS-LINK-LIST", listForms)
        setMacroValue("INTERFACES-LINK-LIST", listInterfaces)
        setMacroValue("STRUCTURES-LINK-LIST", listStructures)
        setMacroValue("DELEGATES-LINK-LIST", listDelegates)
        setMacroValue("ENUMS-LINK-LIST", listEnums)
        setMacroValue("CONSTRUCTORS-LINK-LIST", listConstructors)
        setMacroValue("PROPS-LINK-LIST", listProperties)
        setMacroValue("METHODS-LINK-LIST", listMethods)
        setMacroValue("EVENTS-LINK-LIST", listEvents)
        setMacroValue("VARS-LINK-LIST", listVariables)
        setMacroValue("CONSTANTS-LINK-LIST", listConstants)
        setMacroValue("STDMODULES-LINK-LIST", listStdModules)
        setMacroValue("OVERLOAD-LINK-LIST", listOverloaded)

        warnDeadLink = True
        Exit Function

    End Function ' END Evaluation routines

    ''' <summary>
    ''' A name counts as empty when its entry is missing, is an empty string, or is a Collection
    ''' with no items. A non-empty string, a non-empty Collection or any other type counts as not
    ''' empty, and any exception counts as empty.
    ''' </summary>
    Private Function isEmptyMacro(ByVal name As String) As Boolean
        'This function can execute for different
        'types of macroses. Therefore it should be guarded
        Dim arg As Object

        Try
            isEmptyMacro = False

            If TypeName(src(name)) = "String" Then
                arg = src(name)
                If arg = "" Then
                    isEmptyMacro = True
                End If
                Exit Function
            End If

            arg = src(name)
            ' Indexing a Hashtable with a missing key returns Nothing rather than throwing, so an
            ' undefined condition ends up here.
            If src(name) Is Nothing Then
                Return True
            End If

            If TypeName(arg) = "Collection" Then
                If arg.count = 0 Then Return True
                Return False
            End If

        Catch
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Returns a String macro's stored text without expanding any calls in it. A Collection or a
    ''' missing name gives the bare name, and an exception gives "$name$", as in evaluateMacro.
    ''' </summary>
    Public Function getMacroBody(ByVal macroName As String) As String
        Try
            If TypeName(src(macroName)) = "String" Then
                getMacroBody = CStr(src(macroName))
            Else
                Return macroName
            End If

        Catch
            Return "$" & macroName & "$"
        End Try
    End Function

#End Region

#End Region



End Class
