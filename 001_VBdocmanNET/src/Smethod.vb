' Wraps one EnvDTE code function so the documentation generator can identify, cross-link and
' render it. Most values are read lazily from the code model and kept in private cache fields, so
' each one reflects the model as it was on first access. getParamCollection feeds getParamList,
' and that text becomes part of uniqueId, of the overridden-member lookup keys and of the
' Implements resolution in SourceCodeParser, so all of these depend on one parameter format.
' Inherited comments come from Implements targets first and then from the base chain, and compile
' sets a display name before rendering the template.
Option Explicit

Imports EnvDTE

Public Class Smethod
    Inherits Wrapper

    ''' <summary>
    ''' A value of 0 means "not read yet", so a function whose kind really is 0 is read again from
    ''' the code model on every access.
    ''' </summary>
    Private cachedFunctionKind As EnvDTE.vsCMFunction = CType(0, vsCMFunction)
    Public ReadOnly Property functionKind() As vsCMFunction
        Get
            If cachedFunctionKind = 0 Then cachedFunctionKind = realMember.FunctionKind
            Return cachedFunctionKind
        End Get
    End Property

    ''' <summary>
    ''' Prefix for method links, the same "M:" kind letter that .NET XML documentation IDs use.
    ''' </summary>
    Public Overrides ReadOnly Property linkType() As String
        Get
            Return "M:"
        End Get
    End Property

    Public Overrides ReadOnly Property uniqueId() As String
        Get
            ' The result is built in steps in the property's own return variable: the full name,
            ' or the parent name plus ".#ctor" for a constructor, and then the parameter list. For
            ' example, a constructor of NS.C with one parameter of type T becomes "NS.C.#ctor(T)".
            ' An exception leaves whatever was built so far, or Nothing if the first step failed.
            Try
                uniqueId = fullName
                If functionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor Then uniqueId = parentName & ".#ctor"
                uniqueId = uniqueId & getParamList()
            Catch ex As Exception
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Typed view of the wrapped member; if the cast fails, the member object is returned
    ''' unchanged.
    ''' </summary>
    Friend ReadOnly Property realMember() As EnvDTE.CodeFunction
        Get
            Try
                Return CType(member, EnvDTE.CodeFunction)
            Catch ex As Exception
                Return member
            End Try
        End Get
    End Property

    Private cachedNamespac As EnvDTE.CodeNamespace = Nothing
    ''' <summary>
    ''' Namespace of the enclosing type, found through getParent. When the parent is not a code
    ''' type, nothing is cached and the lookup repeats on each access. Any exception yields Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Try
                If cachedNamespac Is Nothing Then
                    Dim parentEl As EnvDTE.CodeElement = getParent()
                    If parentEl.IsCodeType Then
                        cachedNamespac = CType(parentEl, EnvDTE.CodeType).Namespace
                    End If
                End If
                Return cachedNamespac
            Catch ex As Exception
            End Try
        End Get
    End Property

    ''' <summary>
    ''' vsCMAccessAssemblyOrFamily serves as the "not read yet" marker, so a method that really has
    ''' that access is read again on each access. Default access is replaced by
    ''' getDefaultAccessibility, which is Public here.
    ''' </summary>
    Private cachedAccessibility As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
    Public ReadOnly Overrides Property accessibility() As EnvDTE.vsCMAccess
        Get
            If cachedAccessibility = vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim tmp As vsCMAccess = realMember.Access
                If tmp = vsCMAccess.vsCMAccessDefault Then
                    cachedAccessibility = getDefaultAccessibility()
                Else
                    cachedAccessibility = tmp
                End If
            End If
            Return cachedAccessibility
        End Get
    End Property

    Private cachedParent As EnvDTE.CodeElement = Nothing
    ''' <summary>
    ''' Caches the parent after the first call. The member itself is stored first, so if reading
    ''' Parent fails and the Parent.Parent fallback fails too, the method acts as its own parent
    ''' instead of returning Nothing.
    ''' </summary>
    Public Function getParent() As EnvDTE.CodeElement
        If cachedParent Is Nothing Then
            Try
                cachedParent = member 'handy for extender methods
                cachedParent = CType(realMember.Parent, EnvDTE.CodeElement)
            Catch ex As Exception
                Try
                    cachedParent = CType(realMember.Parent.Parent, EnvDTE.CodeElement)
                Catch ex2 As Exception
                End Try
            End Try
        End If
        Return cachedParent
    End Function

    Public Overrides Function getOverridenMember() As Wrapper
        Dim Result As Wrapper = Nothing
        Try
            ' Only overridable members are searched. Each step up the chain looks up a stored
            ' method by base full name, ".", name and getParamList, which is the same shape
            ' uniqueId gives non-constructors. For example, Foo(T) in a class derived from NS.A is
            ' looked up as "NS.A.Foo(T)". The nearest match wins, a lookup that throws moves on to
            ' the next base, and a base that can't be read ends the walk with Nothing.
            If realMember.CanOverride Then
                Dim parentEl As EnvDTE.CodeElement = getParent()
                Select Case parentEl.Kind
                    Case EnvDTE.vsCMElement.vsCMElementClass
                        ' Bases.Item is 1-based, so this takes the first listed base; a parent
                        ' with no base throws here, and the outer handler then returns Nothing.
                        Dim base As EnvDTE.CodeClass = CType(CType(parentEl, EnvDTE.CodeClass).Bases.Item(1), EnvDTE.CodeClass)
                        While Not base Is Nothing
                            Try
                                Dim tmp As Smethod = CType(store.methods(base.FullName & "." & name & getParamList()), Smethod)
                                If Not tmp Is Nothing Then Result = tmp : GoTo xit
                            Catch ex As Exception
                            End Try
                            'inherit from only one class
                            Try
                                base = CType(base.Bases.Item(1), EnvDTE.CodeClass)
                            Catch ex As Exception
                                base = Nothing
                            End Try
                        End While
                    ' Same walk over interface bases; only the first base of each interface is
                    ' followed, so members from a second base interface are not reached.
                    Case EnvDTE.vsCMElement.vsCMElementInterface
                        Dim base As EnvDTE.CodeInterface = _
                            CType(CType(parentEl, EnvDTE.CodeInterface).Bases.Item(1), EnvDTE.CodeInterface)
                        While Not base Is Nothing
                            Try
                                Dim tmp As Smethod = CType(store.methods(base.FullName & "." & name & getParamList()), Smethod)
                                If Not tmp Is Nothing Then Result = tmp : GoTo xit
                            Catch ex As Exception
                            End Try
                            'inherit from only one class
                            Try
                                base = CType(base.Bases.Item(1), EnvDTE.CodeInterface)
                            Catch ex As Exception
                                base = Nothing
                            End Try
                        End While
                End Select
            End If
        Catch ex As Exception
        End Try
xit:
        Return Result
    End Function

    Public Overrides Function generateVBdocmanComment() As Collection
        ' Returns the lines of a comment skeleton: an empty first line for the description, one
        ' "@param" line per parameter when addParam is set, then "@return" and "@exception" lines
        ' depending on their flags, and finally the common tags. A parameter that throws is left
        ' out; any other failure returns Nothing.
        Try
            generateVBdocmanComment = New Collection

            Dim line As String = ""
            generateVBdocmanComment.Add(line)

            If addParam Then
                For Each par As Parameter In getParamCollection
                    Try
                        line = "@param        " + par.paramName
                        generateVBdocmanComment.Add(line)
                    Catch ex As Exception
                    End Try
                Next par
            End If

            If addReturn Then
                line = "@return"
                generateVBdocmanComment.Add(line)
            End If

            If addException Then
                line = "@exception"
                generateVBdocmanComment.Add(line)
            End If

            generateVBdocmanComment = appendCommonVBdocmanTags(generateVBdocmanComment)

            Return generateVBdocmanComment
        Catch ex As Exception
            generateVBdocmanComment = Nothing
        End Try
    End Function

    Public Overrides Function getTypesOfReturnAndArgs() As Collection
        ' Collects the class or interface types named by the parameters (only when addParam is
        ' set) and by the return type, keyed by type name. An array suffix is cut at the first
        ' "(", so "Foo()" counts as "Foo". Adding a key that is already present throws and is
        ' caught, so two Foo parameters give a single entry.
        Try
            getTypesOfReturnAndArgs = New Collection
            If addParam Then
                For Each par As Parameter In getParamCollection()
                    Try
                        Dim tmp As String = par.paramType
                        Dim pos As Integer = InStr(tmp, "(")
                        If pos > 0 Then tmp = Left(tmp, pos - 1)
                        tmp = coerceToClassOrInterfaceName(tmp)
                        If Not tmp Is Nothing Then
                            Dim v As New ListItem
                            v.name = tmp
                            getTypesOfReturnAndArgs.Add(v, tmp)
                        End If
                    Catch ex As Exception
                    End Try
                Next par
            End If

            ' The return type is considered whether or not addParam is set, and it is dropped if
            ' it equals a parameter type already collected.
            Try
                Dim tmp As String = realMember.Type.AsFullName
                tmp = coerceToClassOrInterfaceName(tmp)
                If Not tmp Is Nothing Then
                    Dim v As New ListItem
                    v.name = tmp
                    getTypesOfReturnAndArgs.Add(v, tmp)
                End If
            Catch ex As Exception
            End Try

            Return getTypesOfReturnAndArgs
        Catch ex As Exception
        End Try
    End Function

    Public Overrides Function generateXmlComment() As Collection
        ' XML counterpart of generateVBdocmanComment: an empty summary, one empty param element
        ' per parameter name, then returns and exception elements depending on their flags, and
        ' finally the common XML tags.
        Try
            generateXmlComment = New Collection

            Dim line As String = "<summary></summary>"
            generateXmlComment.Add(line)

            If addParam Then
                For Each par As Parameter In getParamCollection
                    Try
                        line = "<param name=""" + par.paramName
                        line = line & """></param>"
                        generateXmlComment.Add(line)
                    Catch ex As Exception
                    End Try
                Next par
            End If

            If addReturn Then
                line = "<returns></returns>"
                generateXmlComment.Add(line)
            End If

            If addException Then
                line = "<exception cref=""""></exception>"
                generateXmlComment.Add(line)
            End If

            generateXmlComment = appendCommonXmlTags(generateXmlComment)

            Return generateXmlComment
        Catch ex As Exception
            generateXmlComment = Nothing
        End Try
    End Function

    Public Overrides Function getInheritedComment() As Collection
        getInheritedComment = New Collection
        ' Implements targets are tried in order first. Each one gives its own comment, or its
        ' inherited comment if its own is empty, and the first non-empty result is returned at
        ' once. Only after that is the overridden member tried in the same way. A listed wrapper
        ' that is not an Smethod makes the cast throw, which ends the search with whatever value
        ' was found so far.
        Try
            Dim col As Collection = SourceCodeParser.findMethodImplements(Me)
            For Each implemented As Wrapper In col
                Dim par As Smethod = CType(implemented, Smethod)
                If Not par Is Nothing Then
                    getInheritedComment = par.comment
                    If getInheritedComment Is Nothing OrElse getInheritedComment.Count = 0 Then
                        getInheritedComment = par.getInheritedComment
                    End If
                    If Not getInheritedComment Is Nothing AndAlso getInheritedComment.Count > 0 Then
                        GoTo xit
                    End If
                End If
            Next implemented

            Dim tmp As Smethod = CType(getOverridenMember(), Smethod)
            If Not tmp Is Nothing Then
                getInheritedComment = tmp.comment
                If getInheritedComment Is Nothing OrElse getInheritedComment.Count = 0 Then
                    getInheritedComment = tmp.getInheritedComment
                End If
            End If
xit:
        Catch ex As Exception
        End Try
    End Function

    Public Overrides Function getXMLParamList() As String
        ' Builds the XML documentation ID form: full type names joined by commas with no spaces,
        ' array brackets from getArrayParentheses, and "@" after ByRef parameters. For example, a
        ' ByRef NS.T followed by an NS.U gives "(NS.T@,NS.U)". No parameters give "" rather than
        ' "()".
        If realMember.Parameters.Count = 0 Then
            getXMLParamList = ""
            Exit Function
        End If

        ' Despite its name, first becomes True once a parameter has been written, so every
        ' parameter except the first is preceded by a separator.
        Dim first As Boolean = False

        getXMLParamList = "("
        For Each CodeElement As EnvDTE.CodeElement In realMember.Parameters
            Dim par As EnvDTE.CodeParameter = CType(CodeElement, EnvDTE.CodeParameter)
            If first Then getXMLParamList = getXMLParamList & ","
            getXMLParamList = getXMLParamList & par.Type.AsFullName
            getXMLParamList = getXMLParamList & getArrayParentheses(par, "[", "]")
            If isByRef(par) Then getXMLParamList = getXMLParamList & "@"
            first = True
        Next CodeElement
        getXMLParamList = getXMLParamList & ")"
    End Function

    Private cachedParamList As String = Nothing
    ''' <summary>
    ''' Joins the paramType values with ", ", for example "(T, U)", or returns "" when there are
    ''' none. The "" result is cached too, because only Nothing means "not built yet". The store
    ''' keys used in lookups contain this text, so its format must stay in step with theirs.
    ''' </summary>
    Public Overrides Function getParamList() As String
        If Not cachedParamList Is Nothing Then Return cachedParamList

        Dim first As Boolean = False

        If getParamCollection.Count = 0 Then
            getParamList = ""
            cachedParamList = getParamList
            Exit Function
        End If

        getParamList = "("
        For Each par As Parameter In getParamCollection()
            If first Then getParamList = getParamList & ", "
            getParamList = getParamList + par.paramType
            first = True
        Next par
        getParamList = getParamList & ")"
        cachedParamList = getParamList
    End Function

    ''' <summary>
    ''' Display variant, not cached: types as written in source, with VB-style array parentheses.
    ''' </summary>
    Public Overrides Function getParamListShort() As String
        If realMember.Parameters.Count = 0 Then
            getParamListShort = ""
            Exit Function
        End If

        Dim first As Boolean = False

        getParamListShort = "("
        For Each CodeElement As EnvDTE.CodeElement In realMember.Parameters
            Dim par As EnvDTE.CodeParameter = CType(CodeElement, EnvDTE.CodeParameter)
            If first Then getParamListShort = getParamListShort & ", "
            getParamListShort = getParamListShort & par.Type.AsString
            getParamListShort = getParamListShort & getArrayParentheses(par, "(", ")")
            first = True
        Next CodeElement
        getParamListShort = getParamListShort & ")"
    End Function

    Private cachedParamCollection As Collection = Nothing
    ''' <summary>
    ''' Parameter wrappers keyed by name, built once. A parameter that fails to wrap, or whose name
    ''' is already present, throws and is left out, so the count can be lower than the code model's.
    ''' </summary>
    Public Overrides Function getParamCollection() As Collection
        If Not cachedParamCollection Is Nothing Then Return cachedParamCollection

        getParamCollection = New Collection

        For Each CodeElement As EnvDTE.CodeElement In realMember.Parameters
            Dim par As Parameter
            Try
                par = New Parameter(CType(CodeElement, EnvDTE.CodeParameter))
                getParamCollection.Add(par, par.paramName)
            Catch ex As Exception
            End Try
        Next CodeElement

        cachedParamCollection = getParamCollection
    End Function

    Public Overrides Function isNested() As Boolean
        Return True 'we cannot call generated methods from vb code
    End Function

    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        Return EnvDTE.vsCMAccess.vsCMAccessPublic
    End Function

    ''' <summary>
    ''' MEMBER-NAME must be set before the body macro is evaluated. The parent's short name is the
    ''' text after its last dot, so "NS.Outer.C" gives "C"; with no dot, InStrRev returns 0 and the
    ''' whole name is kept. The parameter list is added only for overloads, giving for example "C
    ''' Constructor (T)" or "C.Foo (T)".
    ''' </summary>
    Public Overrides Function compile() As String
        compileBasicMacros()
        Dim pname As String = parentName
        Dim pos As Integer = InStrRev(pname, ".")
        pname = Mid(pname, pos + 1)

        If functionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
            Dim name_ As String = pname & " Constructor "
            If existsOverloaded() Then name_ += getParamList()

            store.template.setMacroValue("MEMBER-NAME", name_)
            Return store.template.evaluateMacro("vbdoc-constructor-body", False)
        Else
            Dim name_ As String = pname & "." & name
            If existsOverloaded() Then name_ = name_ & " " & getParamList()

            store.template.setMacroValue("MEMBER-NAME", name_)
            Return store.template.evaluateMacro("vbdoc-method-body", False)
        End If
    End Function
End Class 'Smethod
