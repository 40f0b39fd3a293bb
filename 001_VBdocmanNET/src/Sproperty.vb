' Wraps a property from the code model for the documentation generator and answers its edit range,
' link prefix, identity, namespace, access level and parameter lists. Parent, namespace, access
' level, parameter list and parameter collection are each worked out on first use and then kept
' for the life of the object. getParamCollection parses the one-line declaration text, and its
' result feeds getParamList, uniqueId, both comment generators and the overridden-member lookup in
' the shared store. Inherited comments are sought first from implemented members and then along
' the first-base chain through getOverridenMember. compile sets the MEMBER-NAME macro before it
' evaluates the property template.
Option Strict On
Option Explicit On 

Public Class Sproperty
    Inherits Wrapper

    ''' <summary>
    ''' A start point that was set explicitly; when present, it takes precedence over the member's
    ''' own StartPoint in the getter.
    ''' </summary>
    Private mvarstartpoint As EnvDTE.EditPoint = Nothing
    ''' <summary>
    ''' Created lazily from the member's StartPoint and used only while no explicit start point has
    ''' been set.
    ''' </summary>
    Private cachedStartPoint As EnvDTE.EditPoint = Nothing
    Private mvarendpoint As EnvDTE.EditPoint = Nothing
    Private cachedEndPoint As EnvDTE.EditPoint = Nothing
    Private cachedNamespac As EnvDTE.CodeNamespace = Nothing
    ''' <summary>
    ''' The value 64 marks the access level as not yet computed; the accessibility getter replaces
    ''' it on first read.
    ''' </summary>
    Private cachedAccessibility As EnvDTE.vsCMAccess = CType(64, EnvDTE.vsCMAccess)
    Private cachedParent As EnvDTE.CodeElement = Nothing
    ''' <summary>
    ''' Nothing means the list has not been built yet; an empty string is a valid cached result for
    ''' a property without parameters.
    ''' </summary>
    Private cachedParamList As String = Nothing
    Private cachedParamCollection As Collection = Nothing
    Overrides Property startPoint() As EnvDTE.EditPoint
        Get

            If mvarstartpoint Is Nothing Then
                If cachedStartPoint Is Nothing Then cachedStartPoint = member.StartPoint.CreateEditPoint
                ' The getter hands out a fresh edit point, so a caller that moves it leaves the
                ' cached point unchanged.
                Return cachedStartPoint.CreateEditPoint
            Else
                Dim retep As EnvDTE.EditPoint
                ' The copy is placed at the assigned point's absolute character offset, which
                ' gives the caller an independent point at the same position.
                retep = mvarstartpoint.CreateEditPoint
                retep.MoveToAbsoluteOffset(mvarstartpoint.AbsoluteCharOffset)
                Return retep
            End If

        End Get
        Set(ByVal Value As EnvDTE.EditPoint)
            mvarstartpoint = Value
        End Set
    End Property

    Overrides Property endPoint() As EnvDTE.EditPoint
        Get

            If mvarendpoint Is Nothing Then
                If cachedEndPoint Is Nothing Then cachedEndPoint = member.EndPoint.CreateEditPoint
                ' Uses the same copy-on-read scheme as startPoint, so callers never move the
                ' stored point.
                Return cachedEndPoint.CreateEditPoint

            Else
                Dim retep As EnvDTE.EditPoint
                retep = mvarendpoint.CreateEditPoint
                retep.MoveToAbsoluteOffset(mvarendpoint.AbsoluteCharOffset)
                Return retep
            End If


        End Get
        Set(ByVal Value As EnvDTE.EditPoint)
            mvarendpoint = Value
        End Set
    End Property

    Overrides ReadOnly Property linkType() As String
        Get
            ' Prefix that marks property identifiers in cross-reference links.
            Return "P:"
        End Get
    End Property

    Overrides ReadOnly Property uniqueId() As String
        Get
            Try
                ' The full name is joined to the parenthesized parameter types, so Ns.C.Item and
                ' (Integer) give Ns.C.Item(Integer) and overloads stay distinct; if either part
                ' throws, the property yields Nothing.
                Dim ret As String = fullName
                ret &= getParamList()
                Return ret
            Catch ex As Exception
            End Try
        End Get
    End Property
    Friend ReadOnly Property realMember() As EnvDTE.CodeProperty
        Get
            Try
                Return CType(member, EnvDTE.CodeProperty)
            Catch
                Return CType(member, EnvDTE.CodeProperty)
            End Try
        End Get
    End Property

    Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Try
                If cachedNamespac Is Nothing Then
                    ' The namespace comes from the enclosing type; if the parent is not a code
                    ' type, nothing is cached, and every read repeats the lookup and returns
                    ' Nothing.
                    Dim cp As EnvDTE.CodeElement = getParent()
                    If cp.IsCodeType Then cachedNamespac = CType(cp, EnvDTE.CodeType).Namespace
                End If
                Return cachedNamespac
            Catch ex As Exception

            End Try
        End Get
    End Property

    Overrides ReadOnly Property accessibility() As EnvDTE.vsCMAccess
        Get
            ' A Default access level is resolved through getDefaultAccessibility, so callers
            ' always get a concrete level, and the result is kept for later reads.
            If cachedAccessibility = 64 Then
                Dim access As EnvDTE.vsCMAccess = realMember.Access
                If access = EnvDTE.vsCMAccess.vsCMAccessDefault Then
                    cachedAccessibility = getDefaultAccessibility()
                Else
                    cachedAccessibility = access
                End If
            End If
            Return cachedAccessibility
        End Get
    End Property


    'returns the parent of the current member
    Public Function getParent() As EnvDTE.CodeElement
        If cachedParent Is Nothing Then
            Try
                ' The member itself is stored first, so if both Parent lookups fail it serves as
                ' its own parent; whatever ends up here is cached and never retried.
                cachedParent = member
                cachedParent = CType(realMember.Parent, EnvDTE.CodeElement)
            Catch ex As Exception
                Try
                    ' Reached only when the direct parent cannot be cast to CodeElement; the
                    ' grandparent is tried instead.
                    cachedParent = CType(realMember.Parent.Parent, EnvDTE.CodeElement)
                Catch ex1 As Exception

                End Try
            End Try
        End If
        Return cachedParent
    End Function

    Overrides Function getOverridenMember() As Wrapper
        Dim ret As Wrapper = Nothing
        Try
            'for the parent class, search through the bases
            Dim parent As EnvDTE.CodeElement = Me.getParent
            ' Only class and interface parents are searched; any other kind, a type with no first
            ' base, or any exception gives Nothing.
            Select Case parent.Kind

                Case EnvDTE.vsCMElement.vsCMElementClass
                    Dim baseClass As EnvDTE.CodeClass
                    ' Only the first base is followed at each level. The loop ends when
                    ' Bases.Item(1) throws, which sets baseClass to Nothing.
                    baseClass = CType(CType(parent, EnvDTE.CodeClass).Bases.Item(1), EnvDTE.CodeClass)
                    Dim member As Sproperty
                    While Not baseClass Is Nothing

                        Try
                            ' Each ancestor is looked up in the shared store by its full name,
                            ' this property's name and its parameter list, e.g.
                            ' Base.Item(Integer); a missing key throws, and the walk moves on to
                            ' the next ancestor.
                            member = CType(store.properties.Item(baseClass.FullName & "." & Me.name & Me.getParamList), Sproperty)
                            If Not member Is Nothing Then
                                Return member
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' Steps to the first base of the current ancestor; when that base has
                            ' no first base, Item throws and the loop ends.
                            baseClass = CType(baseClass.Bases.Item(1), EnvDTE.CodeClass)
                        Catch ex1 As Exception
                            baseClass = Nothing
                        End Try
                    End While
                Case EnvDTE.vsCMElement.vsCMElementInterface

                    Dim baseInterface As EnvDTE.CodeInterface
                    ' Interfaces follow the same first-base walk as classes, with the same key
                    ' shape.
                    baseInterface = CType(CType(parent, EnvDTE.CodeInterface).Bases.Item(1), EnvDTE.CodeInterface)
                    Dim member As Sproperty
                    While Not baseInterface Is Nothing

                        Try
                            member = CType(store.properties.Item(baseInterface.FullName & "." & Me.name & Me.getParamList), Sproperty)
                            If Not member Is Nothing Then
                                Return member
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            baseInterface = CType(baseInterface.Bases.Item(1), EnvDTE.CodeInterface)
                        Catch ex1 As Exception
                            baseInterface = Nothing
                        End Try
                    End While
            End Select
        Catch ex As Exception
        End Try
        Return ret


    End Function

    Overrides Function getInheritedComment() As Collection
        Dim ret As New Collection
        Try
            ' Implemented members are tried in order; each candidate's own comment is used, or its
            ' inherited comment when its own is empty, and the first non-empty result is returned.
            Dim memlist As Collection = SourceCodeParser.findMethodImplements(Me)
            Dim wlist As Wrapper
            'first try to find the inherited comment from the implements list
            Dim member As Sproperty
            For Each wlist In memlist
                member = CType(wlist, Sproperty)
                If Not member Is Nothing Then
                    ret = member.comment
                    If ret Is Nothing OrElse ret.Count = 0 Then ret = member.getInheritedComment
                    If Not ret Is Nothing AndAlso ret.Count > 0 Then Return ret
                End If
            Next
            ' Falls back to the overridden member found through the base chain; the comment
            ' returned from here may still be empty.
            member = CType(getOverridenMember(), Sproperty)
            If Not member Is Nothing Then
                ret = member.comment
                If ret Is Nothing OrElse ret.Count = 0 Then ret = member.getInheritedComment
            End If
        Catch ex As Exception
        End Try
        Return ret

    End Function

    Overrides Function getXMLParamList() As String
        ' With a resolved code-model member, the types come from an accessor's parameters;
        ' otherwise they are parsed from the declaration text.
        If hasCorrectMember Then
            Dim ret As String
            Dim comma As Boolean = False
            Dim fun As EnvDTE.CodeFunction
            Try
                ' The getter's parameters are used when it exists; if reading it throws, the
                ' setter is used instead.
                fun = realMember.Getter
            Catch ex As Exception
                fun = Nothing
            End Try
            Dim col As New Collection
            If fun Is Nothing Then
                fun = realMember.Setter
                ' The setter's last parameter is the assigned value, not an index, so the loop
                ' stops at Count - 1; a setter taking (index, value) contributes only index.
                For i As Integer = 1 To fun.Parameters.Count - 1
                    col.Add(fun.Parameters.Item(i))
                Next
            Else
                For Each par As EnvDTE.CodeElement In fun.Parameters
                    col.Add(par)
                Next
            End If
            If col.Count = 0 Then
                ret = ""
            Else
                ret = "("
                Dim c As EnvDTE.CodeElement
                Dim param As EnvDTE.CodeParameter
                For Each c In col
                    param = CType(c, EnvDTE.CodeParameter)
                    If comma Then ret &= ","
                    ' Full type names with square-bracket array markers, separated by commas
                    ' without spaces, which is the form XML documentation IDs use.
                    ret &= param.Type.AsFullName
                    ret &= getArrayParentheses(param, "[", "]")
                    comma = True
                Next
                ret &= ")"
            End If
            Return ret
        Else

            Dim col As Collection = Parameter.parseParamsFromDeclaration(getOneLineDeclaration(), DTE)
            Dim ret As String
            If col.Count = 0 Then
                ret = ""
            Else
                ret = "("
                Dim c As Parameter
                Dim par As String
                Dim needsComma As Boolean = False
                For Each c In col
                    If needsComma Then ret &= ","
                    par = c.paramType
                    ' Converts text types to ID form: Integer(,) becomes Integer[,], then the
                    ' first comma gives Integer[0:,], then every comma gives Integer[0:,0:].
                    par = Replace(par, "(", "[")
                    par = Replace(par, ")", "]")
                    par = Replace(par, ",", "0:,", 1, 1)
                    par = Replace(par, ",", ",0:")
                    ret &= par
                    needsComma = True
                Next
                ret &= ")"

            End If
            Return ret
        End If
    End Function

    Overrides Function getParamList() As String
        ' Built from the text-parsed types with ", " between them, e.g. (Integer, String), or an
        ' empty string when there are no parameters.
        If Not cachedParamList Is Nothing Then Return cachedParamList
        If Me.getParamCollection.Count = 0 Then
            getParamList = ""

            cachedParamList = getParamList 'cache result
        Else
            getParamList = "("
            Dim comma As Boolean
            For Each p As Parameter In Me.getParamCollection
                If comma Then getParamList &= ", "
                getParamList &= p.paramType
                comma = True
            Next
            getParamList &= ")"
            cachedParamList = getParamList

        End If


    End Function

    Overrides Function getParamListShort() As String
        ' Picks the accessor the same way getXMLParamList does, but emits short type names,
        ' parenthesized array markers and ", " separators for display.
        If hasCorrectMember Then
            Dim ret As String
            Dim comma As Boolean = False
            Dim fun As EnvDTE.CodeFunction
            Try
                fun = realMember.Getter
            Catch ex As Exception
                fun = Nothing
            End Try
            Dim col As New Collection
            If fun Is Nothing Then
                fun = realMember.Setter
                For i As Integer = 1 To fun.Parameters.Count - 1
                    col.Add(fun.Parameters.Item(i))
                Next
            Else
                For Each par As EnvDTE.CodeElement In fun.Parameters
                    col.Add(par)
                Next
            End If
            If col.Count = 0 Then
                ret = ""
            Else
                ret = "("
                Dim c As EnvDTE.CodeElement
                Dim param As EnvDTE.CodeParameter
                For Each c In col
                    param = CType(c, EnvDTE.CodeParameter)
                    If comma Then ret &= ", "
                    ret &= param.Type.AsString
                    ret &= getArrayParentheses(param, "(", ")")
                    comma = True
                Next
                ret &= ")"
            End If
            Return ret
        Else
            ' vb.net has problems.  We must rely on text in order to determine
            ' return types
            Dim col As New Collection
            ' The parser is called without DTE here, unlike the text path in getXMLParamList.
            Dim dec As String = getOneLineDeclaration()

            col = Parameter.parseParamsFromDeclaration(dec, Nothing)
            Dim ret As String
            If col.Count = 0 Then
                ret = ""
            Else
                ret = "("
                Dim c As Parameter
                Dim needsComma As Boolean = False
                For Each c In col
                    If needsComma Then ret &= ", "
                    ret &= c.paramType
                    needsComma = True
                Next
                ret &= ")"

            End If
            Return ret

        End If
    End Function

    Overrides Function getParamCollection() As Collection
        Dim ret As New Collection
        ' On a cache hit the new Collection is discarded; a parse failure caches an empty
        ' collection, so the declaration is not parsed again.
        If Not cachedParamCollection Is Nothing Then Return cachedParamCollection
        Try
            ret = Parameter.parseParamsFromDeclaration(getOneLineDeclaration(), Nothing)
        Catch ex As Exception
        End Try
        cachedParamCollection = ret
        Return ret
    End Function

    Overrides Function generateVBdocmanComment() As Collection
        Try
            Dim ret As New Collection
            Dim line As String
            line = ""
            ' The first entry is an empty line, placed ahead of any tag lines.
            ret.Add(line)
            If Globals.addParam Then
                ' One @param line per parsed parameter; a parameter that throws is skipped, and an
                ' exception anywhere else makes the function return Nothing.
                For Each p As Parameter In Me.getParamCollection
                    Try
                        line = "@param        " & p.paramName
                        ret.Add(line)
                    Catch ex As Exception

                    End Try
                Next
            End If

            If Globals.addReturn Then
                line = "@return"
                ret.Add(line)
            End If
            If Globals.addException Then
                line = "@exception"
                ret.Add(line)
            End If
            ret = appendCommonVBdocmanTags(ret)
            Return ret
        Catch ex As Exception

        End Try
    End Function
    Overrides Function getTypesOfReturnAndArgs() As Collection
        Try
            Dim ret As New Collection

            If Globals.addParam Then
                For Each parm As Parameter In Me.getParamCollection
                    Try
                        Dim s As String = parm.paramType
                        ' Array suffixes are cut off, e.g. String() becomes String, before the
                        ' name is coerced to a class or interface name.
                        Dim i As Integer = InStr(s, "(")
                        If i > 0 Then s = Left(s, i - 1)
                        s = coerceToClassOrInterfaceName(s)
                        If Not s Is Nothing Then
                            Dim l As New ListItem
                            l.name = s
                            ' Entries are keyed by type name, so a second parameter of the same
                            ' type makes Add throw, and the inner Catch skips it.
                            ret.Add(l, s)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            Try
                ' The property's own type is added the same way; if a parameter already added that
                ' type, the duplicate key throws and the type is skipped.
                Dim s As String = realMember.Type.AsFullName
                s = coerceToClassOrInterfaceName(s)

                If Not s Is Nothing Then
                    Dim l As New ListItem
                    l.name = s
                    ret.Add(l, s)
                End If
            Catch ex As Exception
            End Try

            Return ret
        Catch ex As Exception

        End Try
    End Function

    Overrides Function generateXmlComment() As Collection
        Try
            Dim ret As New Collection
            ret.Add("<summary></summary>")
            If Globals.addParam Then
                For Each p As Parameter In Me.getParamCollection
                    Try
                        Dim line As String
                        ' A parameter named index yields <param name="index"></param>.
                        line = "<param name=" & Chr(34) & p.paramName
                        line &= Chr(34) & "></param>"
                        ret.Add(line)
                    Catch ex As Exception

                    End Try
                Next
            End If

            If Globals.addReturn Then
                Dim line As String
                line = "<returns></returns>"
                ret.Add(line)
            End If
            If Globals.addException Then
                Dim line As String
                ' Only the tags enabled in Globals are added before the shared tags are appended;
                ' any exception makes the function return Nothing.
                line = "<exception cref=""""></exception>"
                ret.Add(line)
            End If
            ret = appendCommonXmlTags(ret)
            Return ret
        Catch ex As Exception

        End Try
    End Function

    Overrides Function isNested() As Boolean
        ' Properties are always reported as nested.
        Return True
    End Function

    Overrides Function compile() As String
        compileBasicMacros()
        Dim r As String = parentName
        'strips out everything to the left of the last. (including the .) for namespace
        Dim i As Integer = InStrRev(r, ".")
        r = Mid(r, i + 1)
        r &= "." & Me.name
        ' With parentName Ns.Outer.C and name Item the result is C.Item, and the parameter list,
        ' e.g. (Integer), is appended only when overloads exist.
        If Me.existsOverloaded Then
            r &= " " & getParamList()
        End If
        store.template.setMacroValue("MEMBER-NAME", r)
        Return store.template.evaluateMacro("vbdoc-property-body", False)
    End Function

End Class
