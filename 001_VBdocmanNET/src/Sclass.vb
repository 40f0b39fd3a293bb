''' <summary>
''' Describes a class element from the EnvDTE code model for documentation output. It resolves the
''' first direct base and finds that base's wrapper in the global store's class table. Subclass
''' tests are answered from the store's superclass list. The declaration text is rebuilt from the
''' source lines, taking in any following Inherits or Implements lines, and the implemented
''' interfaces are parsed from that text. Each result is cached in a private field the first time it
''' is computed as a non-Nothing value. compile chooses between two template macros depending on
''' whether the element is a module.
''' </summary>
Public Class Sclass
    Inherits Smodule

    ' CACHED VALUES:
    Private cachedBase As EnvDTE.CodeClass = Nothing
    Private cachedBaseFullName As String = Nothing
    Private cachedSuperClassWrapper As Wrapper = Nothing
    Private cachedDeclaration As String = Nothing
    Private cachedImplements As Collection = Nothing


    ' INHERITANCE

    ' the first direct base class, which should have vsCMElementClass or vsCMElementInvalid as its kind
    Public ReadOnly Property base() As EnvDTE.CodeClass
        Get
            Try
                If cachedBase Is Nothing Then
                    ' Bases is indexed from 1, so this takes the first listed base; any exception
                    ' is swallowed and the getter falls through, returning Nothing.
                    cachedBase = realMember.Bases.Item(1)
                End If
                Return cachedBase
            Catch ex As Exception
            End Try
        End Get
    End Property

    ' full name of base including namespace
    Public ReadOnly Property baseFullName() As String
        Get
            Try
                If cachedBaseFullName Is Nothing Then
                    ' When base is Nothing, reading FullName throws; the exception is caught,
                    ' Nothing is returned and the cache stays empty.
                    cachedBaseFullName = [base].FullName
                End If
                Return cachedBaseFullName
            Catch ex As Exception
            End Try
        End Get
    End Property

    ' can only be interface, type, class or module ...
    Friend Function findOrCreateSuperClassWrapper() As Sclass
        ' Non-class kinds give Nothing. Otherwise the result is the store's wrapper or, if the
        ' store has none but a base exists, a new Sclass built around the base; that new wrapper
        ' is neither stored nor cached here.
        Dim result As Sclass = Nothing
        Try

            If kind <> EnvDTE.vsCMElement.vsCMElementClass Then
                Return Nothing
            End If
            result = superClassWrapper
            Dim baseClass As EnvDTE.CodeClass = [base]

            If baseClass Is Nothing Then
                Return result
            End If

            If result Is Nothing Then
                result = New Sclass()
                ' member and cmo both point at the same base code element.
                result.member = baseClass
                result.cmo = baseClass


            End If


        Catch ex As Exception
        End Try
        Return result
    End Function

    ' true if superclass considered the superclass of this class - including indirectly
    Public Overrides Function isSubclassOf(ByVal superclass As String) As Boolean
        ' Only classes are checked; every other kind answers False without consulting the store.
        Dim result As Boolean = False
        If kind = EnvDTE.vsCMElement.vsCMElementClass Then
            result = isInSuperClassList(superclass)
        End If
        Return result

    End Function


    Private Function isInSuperClassList(ByVal classFullName As String) As Boolean
        Dim found As Boolean = False
        Dim li As ListItem

        Try

            ' Matching compares each item's label with the full name as an exact string. The scan
            ' does not stop at the first match, and an exception part way through keeps whatever
            ' was found so far.
            For Each li In Globals.store.getSuperClassesList(Me)
                If li.label = classFullName Then
                    found = True
                End If
            Next
        Catch ex As Exception
        End Try
        Return found
    End Function

    ' caching speeds up tremendously !!!
    Public Overrides ReadOnly Property superClassWrapper() As Wrapper
        Get
            Try
                If cachedSuperClassWrapper Is Nothing Then
                    Dim superClass As Wrapper = Nothing

                    ' The lookup is keyed by the base's full name. If it fails, the getter returns
                    ' Nothing without caching, so the lookup is repeated on the next call.
                    superClass = DirectCast(Globals.store.classes.Item(baseFullName), Wrapper)
                    cachedSuperClassWrapper = superClass
                    Return superClass
                Else
                    Return cachedSuperClassWrapper
                End If
            Catch ex As Exception
            End Try
        End Get
    End Property

    ' END INHERITANCE

    ' default of scope => public when nested, otherwise friend
    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        ' A nested class defaults to Public; a top-level one defaults to project scope, which is
        ' Friend.
        If isNested() Then
            Return EnvDTE.vsCMAccess.vsCMAccessPublic
        End If
        Return EnvDTE.vsCMAccess.vsCMAccessProject
    End Function

    ' everything up to but without body and keyword end class - first top down, then bottom up
    Public Overrides Function getDeclaration() As String
        Dim declaration As String = Nothing
        Try
            If cachedDeclaration IsNot Nothing Then
                Return cachedDeclaration
            End If
            Dim ep As EnvDTE.EditPoint = startPoint
            ' The declaration starts with the first line, with its trailing comment removed.
            declaration = getWholeLine(ep.Line, ep)
            declaration = cutTrailingComment(declaration)
            Try


                ' if next line is a continuation => take it too
                Dim lineNum As Integer = ep.Line
                ' lineNum is refreshed from ep after each read, so progress through the following
                ' lines depends on where getWholeLine leaves ep.
                Dim temp As String = getLine(lineNum, ep)

                ' Collection stops at the first line that is neither blank nor starts with
                ' Inherits or Implements. Blank lines keep the loop going but are not appended.
                While isPartOfDeclaration(temp)
                    ' don't modify StartPoint => unreliable
                    temp = getWholeLine(lineNum, ep)

                    If Globals.LTrimAlsoTabs(temp) <> "" Then
                        temp = cutTrailingComment("   " & temp)
                        ' Continuation lines are joined with vbCr and prefixed with three spaces,
                        ' e.g. "Public Class A" & vbCr & "   Inherits B".
                        declaration = declaration & vbCr & temp
                    End If


                    lineNum = ep.Line
                    temp = getLine(lineNum, ep)
                End While
            Catch ex As Exception
            End Try

            ' If the continuation loop throws, the lines collected so far are still normalized and
            ' cached.
            declaration = normalizeDeclaration(declaration)
            cachedDeclaration = declaration
        Catch ex As Exception
        End Try
        Return declaration
    End Function


    ' everything up to but without body and keyword end sub - first left to right, then top down, then bottom up
    Public Overrides Function getOneLineDeclaration() As String
        ' The declaration can span several lines; getImplements relies on this by splitting the
        ' result on vbCr.
        Return getDeclaration()
    End Function

    ' same like decl without function xxx
    Private Function isPartOfDeclaration(ByVal line As String) As Boolean
        Dim result As Boolean = False
        line = Globals.LTrimAlsoTabs(line)

        ' Each keyword must be followed by a space or a tab, so a name such as "InheritsX" does
        ' not count; an empty line after trimming also counts.
        If (Left(line, Len("Inherits") + 1) = "Inherits " Or Left(line, Len("Inherits") + 1) = "Inherits" & vbTab) Or (Left(line, Len("Implements") + 1) = "Implements " Or Left(line, Len("Implements") + 1) = "Implements" & vbTab) Or line = "" Then
            result = True

        End If

        Return result
    End Function

    ' cached, or created on the fly from the declaration
    ' cannot use EnvDTE.CodeClass.ImplementedInterfaces, because that returns only inheritde interfaces
    Public Overrides Function getImplements() As Collection
        Dim implemented As String, result As Collection

        Dim i As Long
        ' The collection is cached even when it is empty, so the declaration is parsed only once.
        If cachedImplements IsNot Nothing Then
            Return cachedImplements
        End If

        ' takes the implements
        result = New Collection()

        Dim lines As String() = Split(getOneLineDeclaration(), vbCr, -1, CompareMethod.Binary)

        Dim line As String


        For i = 0 To UBound(lines)

            Try
                line = LTrim(lines(i))
                line = Globals.LTrimAlsoTabs(line)


                ' An 11-character prefix "Implements " is required, and Mid from position 12 takes
                ' the rest, e.g. "Implements IFoo" gives "IFoo".
                If (Left(line, 11) = "Implements ") Then
                    implemented = LTrim(Mid(line, 12))
                    implemented = coerceToClassOrInterfaceName(implemented)
                    ' coerceToClassOrInterfaceName may return Nothing, in which case that line
                    ' adds no entry.
                    If Not implemented Is Nothing Then
                        Dim item As ListItem = New ListItem()
                        item.name = implemented
                        result.Add(item)
                    End If

                End If
            Catch ex As Exception
            End Try
        Next
        cachedImplements = result
        Return result

    End Function


    Public Overrides Function compile() As String
        ' Basic macros are compiled before the template is evaluated. Modules use
        ' "vbdoc-stdmodule-body", and every other kind uses "vbdoc-object-body".
        compileBasicMacros()
        If kind = EnvDTE.vsCMElement.vsCMElementModule Then
            Return Globals.store.template.evaluateMacro("vbdoc-stdmodule-body", False)

        End If

        Return Globals.store.template.evaluateMacro("vbdoc-object-body", False)

    End Function

End Class
