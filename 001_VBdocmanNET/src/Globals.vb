''' <summary>
''' Holds state shared across the add-in: comment-generation switches, project and output settings,
''' the running log with its progress dialog, and small helpers. Messages go through addToLog into
''' both the log string and mProgressDlg. findTokenNotInQuote and getEndOfStringConst scan VB source
''' text while skipping quoted literals, including doubled quotes inside them. The getXxxType
''' functions ask store.template for a label and keep a fixed English word if that call cannot
''' complete. sortCollection orders strings by the text after their first carriage return, using a
''' randomised in-place quicksort.
''' </summary>
Module Globals

    'Enumerations
    Enum commentStyle
        ''' <summary>
        ''' bothComments equals vbdocmanComment Or xmlComment (1 Or 2 = 3), so the four values cover
        ''' every combination of the two single styles.
        ''' </summary>
        noneComment = 0
        vbdocmanComment = 1
        xmlComment = 2
        bothComments = 3
    End Enum

    Public mfrmAddIn As frmAddIn
    'Add comments option
    Public addSee, addParam, addReturn, addDescription, addRem, addSame, addExample As Boolean
    ''' <summary>
    ''' In this comma form every name in the list takes the trailing As type, so each of these names
    ''' is a Boolean or a String, as its line states.
    ''' </summary>
    Public addException, addAuthor, addRevision, addVersion, addIncludeSource As Boolean
    Public addUser1, addUser2, addUser3, addUser4, addUser5 As Boolean
    Public user1Name, user2Name, user3Name, user4Name, user5Name As String
    Public user1Default, user2Default, user3Default, user4Default, user5Default As String
    Public user1Label, user2Label, user3Label, user4Label, user5Label As String
    Public comNonCommented, comPublic, comPrivate, comFriend, comProtected, comProtectedFriend As Boolean
    Public comConstant, comEvent, comMethod, comModule, comStdModule, comObject, comForm As Boolean
    Public comProperty, comVariable, comEnumeration, comStructure, comDelegate, comInterface As Boolean
    Public comAttribute, comEventDecl, comDeclare As Boolean
    Public comModules As Collection
    Public comContextID As Boolean

    Public comWriteDescription As Boolean
    Public indentMode As Integer
    Public addingMode As Integer

    'Project Property settings
    Public titlePageText As String
    Public pageFooterText As String
    Public insertSourceGlobal As Integer
    Public unbreakSourceLines As Boolean

    Public commentStyleRecognize, commentStyleProduce As commentStyle
    Public xmlCommentLinePrefix As String

    'Options Property settings
    Public outputPath As String
    Public templatePath As String
    Public templateFolder As String
    Public autoUpdateParams As Integer

    Public wordWrapLength As Integer

    'Output Property settings
    Public autoInsertEOL As Integer

    Public hxcompPath As String

    'Custom variables
    Public customVar1 As String
    Public customVar2 As String
    Public customVar3 As String

    ''' <summary>
    ''' These match the character codes of carriage return and tab.
    ''' </summary>
    Public Const vbKeyReturn = 13
    Public Const vbKeyTab = 9
    ''' <summary>
    ''' Compared as literal text; a backslash has no escape meaning inside a VB string.
    ''' </summary>
    Public Const newFileDelimiter = "~!@#$%^&*()|+_\?><;vbdocman':"

    Public helpFile As String = "vbdocmanNET.chm"

    'Internal global variables
    Public store As CodeStore
    Public log As String

    Friend allClassesAndInterfaces As Collection = Nothing

    Public stopped As Boolean
    Public mProgressDlg As New ProgressDlg
    Public isLastProjectInGroup As Boolean
    Public appPath As String
    Public groupLog As String

    ''' <summary>
    ''' These two tables are opposite lookups of the same pairs, so code that adds an entry to one
    ''' needs to add the reversed entry to the other for the two to agree.
    ''' </summary>
    Public wrapperNamesToIds As New Collections.Hashtable
    Public IdsTowrapperNames As New Collections.Hashtable

    Public showFormsSeparate As Boolean = False
    Public showInherited As Boolean = True

    Public warnDeadLink As Boolean = True

    ''' <summary>
    ''' Remembers the previous message so that addToLog can drop a warning that repeats the one just
    ''' logged.
    ''' </summary>
    Friend lastLog As String = ""
    ''' <summary>
    ''' Appends the message and a carriage return to log, and also shows it in the progress dialog.
    ''' </summary>
    Public Sub addToLog(ByVal message As String)
        'Prevent repeated occurences of warning messages
        If Left(message, Len("Warning: ")) = "Warning: " Then
            If lastLog <> message Then
                log = log + message + vbCr
                mProgressDlg.addMessage(message)
            End If
        Else
            log = log + message + vbCr
            mProgressDlg.addMessage(message)
        End If
        ' Updated for every message, including dropped ones and non-warnings, which is why any
        ' different message in between resets the repeat check.
        lastLog = message
    End Sub

    ''' <summary>
    ''' The result is Nothing when no project is selected or when the project's Kind matches neither
    ''' of the two accepted GUIDs. Any exception is swallowed, leaving whatever value was assigned
    ''' before it.
    ''' </summary>
    Public Function getActiveProject(ByVal VBInstance As EnvDTE.DTE) As EnvDTE.Project
        Try
            Dim prjs As System.Array
            prjs = VBInstance.ActiveSolutionProjects
            getActiveProject = Nothing
            If prjs.GetLength(0) > 0 Then
                ' With several projects selected, the project that owns the active document is
                ' taken instead of any entry of the array.
                If prjs.GetLength(0) > 1 Then
                    getActiveProject = VBInstance.ActiveDocument.ProjectItem.ContainingProject 'In a solution with more projects you have to use this
                Else
                    getActiveProject = prjs(0) 'But it crashes in a solution with a single project
                End If
            End If

            ' Only two project kinds are kept. Any other kind is reset to Nothing.
            If getActiveProject.Kind <> "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}" Then
                If getActiveProject.Kind = "{13B7A3EE-4614-11D3-9BC7-00C04F79DE25}" Then
                Else
                    getActiveProject = Nothing
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' startFrom moves past each leading space or tab. For " " &amp; vbTab &amp; "ab", i=1 gives
    ''' startFrom 2, i=2 gives 3, and i=3 exits, so Mid(str, 3) returns "ab". An empty or all-blank
    ''' string yields "".
    ''' </summary>
    Public Function LTrimAlsoTabs(ByVal str As String) As String
        Dim i As Integer
        Dim startFrom As Integer = 1
        For i = 1 To Len(str)
            Select Case Mid(str, i, 1)
                Case " ", vbTab
                    startFrom = i + 1
                Case Else
                    Exit For
            End Select
        Next
        LTrimAlsoTabs = Mid(str, startFrom)
    End Function

    'This function returns the start position of token, found not in string constant
    Public Function findTokenNotInQuote(ByVal str As String, ByVal token As String, Optional ByVal From As Integer = 1) As Integer
        ' Returns the 1-based position of the first match that lies outside any string literal, or
        ' 0 if there is none. For x = "a,b", c with token ",", the quote at 5 jumps i to the
        ' closing quote at 9, so the result is 10, not 7. A token is tested before the quote
        ' check, so a token that begins with a quote can match at that quote.
        Dim tokenLength As Integer
        Dim i As Integer
        tokenLength = Len(token)
        i = From
        findTokenNotInQuote = 0
        Try
            While i <= Len(str)
                If Mid(str, i, tokenLength) = token Then
                    findTokenNotInQuote = i
                    Exit Function
                End If
                'Look for a string constant too
                If Mid(str, i, 1) = """" Then
                    Dim tmp As Integer
                    tmp = i
                    i = getEndOfStringConst(str, i)
                    ' getEndOfStringConst returns 0 for an unterminated literal. Scanning then
                    ' resumes just after the opening quote, so text inside an unclosed literal can
                    ' still match.
                    If i = 0 Then
                        i = tmp
                    End If
                End If
                i += 1
            End While
        Catch ex As Exception
            ' For example, a From below 1 makes Mid throw, and the function then returns 0.
            findTokenNotInQuote = 0
        End Try
    End Function

    'This function returns the location of the first """" which terminates a string constant
    Public Function getEndOfStringConst(ByVal str As String, ByVal start As Integer) As Integer
        ' start is the opening quote's position. A doubled quote is an escaped quote, so i takes
        ' one extra step and the loop's Next skips the pair. For "a""b" with start 1, positions
        ' 3–4 are skipped and 6 is returned. The result is 0 when no closing quote exists.
        Dim i As Integer
        For i = start + 1 To Len(str)
            If Mid(str, i, 2) = """""" Then
                i = i + 1
            ElseIf Mid(str, i, 1) = """" Then
                getEndOfStringConst = i
                Exit Function
            End If
        Next
        getEndOfStringConst = 0
    End Function


    ''' <summary>
    ''' The default label is assigned before the template call, so if store or its template is
    ''' missing, or evaluateMacro throws, the function still returns "Class". Each getXxxType below
    ''' uses the same pattern with its own macro and default.
    ''' </summary>
    Public Function getClassType() As String
        Try
            getClassType = "Class"
            getClassType = store.template.evaluateMacro("TYPE-CLASS", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getModuleType() As String
        Try
            getModuleType = "Module"
            getModuleType = store.template.evaluateMacro("TYPE-MODULE", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getEventType() As String
        Try
            getEventType = "Event"
            getEventType = store.template.evaluateMacro("TYPE-EVENT", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getPropertyType() As String
        Try
            getPropertyType = "Property"
            getPropertyType = store.template.evaluateMacro("TYPE-PROPERTY", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getVariableType() As String
        Try
            getVariableType = "Variable"
            getVariableType = store.template.evaluateMacro("TYPE-VARIABLE", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getConstantType() As String
        Try
            getConstantType = "Constant"
            getConstantType = store.template.evaluateMacro("TYPE-CONSTANT", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getMethodType() As String
        Try
            getMethodType = "Method"
            getMethodType = store.template.evaluateMacro("TYPE-METHOD", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getDelegateType() As String
        Try
            getDelegateType = "Delegate"
            getDelegateType = store.template.evaluateMacro("TYPE-DELEGATE", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getEnumerationType() As String
        Try
            getEnumerationType = "Enumeration"
            getEnumerationType = store.template.evaluateMacro("TYPE-ENUMERATION", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getInterfaceType() As String
        Try
            getInterfaceType = "Interface"
            getInterfaceType = store.template.evaluateMacro("TYPE-INTERFACE", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getStructureType() As String
        Try
            getStructureType = "Structure"
            getStructureType = store.template.evaluateMacro("TYPE-STRUCTURE", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getNamespaceType() As String
        Try
            getNamespaceType = "Namespace"
            getNamespaceType = store.template.evaluateMacro("TYPE-NAMESPACE", False)
        Catch ex As Exception
        End Try
    End Function

    Public Function getConstructorType() As String
        Try
            getConstructorType = "Constructor"
            getConstructorType = store.template.evaluateMacro("TYPE-CONSTRUCTOR", False)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Compares with Is, so it finds the same object instance rather than an equal value. A Nothing
    ''' collection gives False.
    ''' </summary>
    Public Function isInCollection(ByVal obj As Object, ByVal col As Collection) As Boolean
        If Not col Is Nothing Then
            Dim item As Object
            For Each item In col
                If obj Is item Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

#Region "Sort collection alphabetically"
    ''' <summary>
    ''' Copies the 1-based collection into a 0-based String array through CStr, sorts it, and
    ''' returns a new Collection. The argument's collection object is not changed. col must not be
    ''' Nothing, and an empty collection returns Nothing rather than an empty collection.
    ''' </summary>
    Public Function sortCollection(ByVal col As Collection) As Collection
        Dim count As Integer
        count = col.Count()
        If count = 0 Then
            Exit Function
        End If
        Dim values(count - 1) As String
        Dim i As Integer
        For i = 0 To count - 1
            values(i) = CStr(col(i + 1))
        Next i

        Quicksort(values, 0, count - 1)

        col = New Collection
        For i = 0 To count - 1
            col.Add(values(i))
        Next i

        sortCollection = col

    End Function
    ''' <summary>
    ''' Sorts values(min..max) in place, and the caller sees the result because the array is shared
    ''' by reference. The pivot is lifted out, leaving a hole that alternates between lo and hi. For
    ''' c,a,b with the pivot at index 0: b fills the hole at 0, lo passes over a, and c lands at 2,
    ''' giving b,a,c before recursing on 0..1.
    ''' </summary>
    Public Sub Quicksort(ByVal values() As String, ByVal min As Integer, ByVal max As Integer)
        ' If min >= max, the list has 0 or 1 items
        ' and cannot be sorted.
        If min >= max Then Exit Sub

        ' Pick a random item as the pivot and
        ' move values(min) into its place.
        Dim randomIndex As Integer = CInt(Int(Rnd() * (max - min + 1) + min))
        ' Rnd is in [0,1), so randomIndex lies in min..max. For min 2 and max 5, Rnd*4+2 is in
        ' [2,6), and Int gives 2 to 5.
        Dim pivot As String = values(randomIndex)
        values(randomIndex) = values(min)

        ' Move items less than the pivot to the
        ' left. Move others to the right.
        Dim lo As Integer = min
        Dim hi As Integer = max
        Do
            ' Scans down past items not below the pivot. The first smaller item moves into the
            ' hole at lo.
            Do While strGE(values(hi), pivot)
                hi = hi - 1
                If hi <= lo Then Exit Do
            Loop

            If hi <= lo Then
                values(lo) = pivot
                Exit Do
            End If

            values(lo) = values(hi)
            lo = lo + 1

            ' Scans up past items below the pivot. The first item not below it moves into the hole
            ' at hi.
            Do While strL(values(lo), pivot)
                lo = lo + 1
                If lo >= hi Then Exit Do
            Loop

            If lo >= hi Then
                lo = hi
                values(hi) = pivot
                Exit Do
            End If

            values(hi) = values(lo)
        Loop

        ' Recursively sort the two sublists.
        Quicksort(values, min, lo - 1)
        Quicksort(values, lo + 1, max)
    End Sub

    ''' <summary>
    ''' Compares only the link labels, without regard to case (CompareMethod.Text). StrComp returns
    ''' -1, 0 or 1, so this is true for 0 or 1.
    ''' </summary>
    Public Function strGE(ByVal s1 As String, ByVal s2 As String) As Boolean
        Dim comp As Integer
        comp = StrComp(getLinkLabel(s1), getLinkLabel(s2), CompareMethod.Text)
        If comp = 1 Or comp = 0 Then
            strGE = True
        Else
            strGE = False
        End If
    End Function

    Public Function strL(ByVal s1 As String, ByVal s2 As String) As Boolean
        If StrComp(getLinkLabel(s1), getLinkLabel(s2), CompareMethod.Text) = -1 Then
            strL = True
        Else
            strL = False
        End If
    End Function

    ''' <summary>
    ''' Returns the text after the first carriage return. Without one, InStr gives 0 and the whole
    ''' string is returned, so "id" &amp; vbCr &amp; "Label" sorts as "Label".
    ''' </summary>
    Private Function getLinkLabel(ByVal link As String) As String
        getLinkLabel = Mid(link, InStr(1, link, vbCr) + 1)
    End Function

    ''' <summary>
    ''' Adds col2's items to col1 and returns col1 itself, so the first argument is modified and no
    ''' new collection is made.
    ''' </summary>
    Friend Function concatCollections(ByVal col1 As Collection, ByVal col2 As Collection) As Collection
        Dim item As Object
        For Each item In col2
            col1.Add(item)
        Next
        Return col1
    End Function
#End Region

End Module
