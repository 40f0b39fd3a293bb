''' <summary>
''' Wraps an event declaration, read as a CodeFunction, and produces its documentation: the
''' parameter part of its XML documentation ID, comment skeletons, referenced types and the rendered
''' body. Namespace, access, parent and parameter list are each computed once and cached in private
''' fields, and getParent feeds both namespac and getOverridenMember. getInheritedComment first
''' searches the members found by SourceCodeParser.findMethodImplements, then the same-named event
''' up the base chain, recursing until a non-empty comment turns up. compile sets the basic macros
''' before evaluating vbdoc-event-body.
''' </summary>
Public Class Sevent
    Inherits Wrapper

    Public Overrides ReadOnly Property linkType() As String
        Get
            ' E: is the prefix that .NET XML documentation IDs use for events.
            linkType = "E:"
        End Get
    End Property

    Friend ReadOnly Property realMember() As EnvDTE.CodeFunction
        Get
            Try
                realMember = CType(member, EnvDTE.CodeFunction)
            Catch e As Exception
                realMember = CType(member, EnvDTE.CodeFunction)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Try
                ' The namespace comes from the parent type; when the parent is not a code type
                ' nothing is cached, Nothing is returned and the lookup is tried again on the next
                ' call.
                If cachedNamespac Is Nothing Then
                    Dim parent As EnvDTE.CodeElement = getParent()
                    If parent.IsCodeType Then cachedNamespac = CType(parent, EnvDTE.CodeType).Namespace
                End If
                Return cachedNamespac
            Catch e As Exception
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property accessibility() As EnvDTE.vsCMAccess
        Get
            ' vsCMAccessAssemblyOrFamily marks the value as not yet read; any other stored value
            ' is returned without touching the code model.
            If cachedAccessibility = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily Then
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

    Private cachedNamespac As EnvDTE.CodeNamespace = Nothing
    Private cachedAccessibility As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
    Private cachedParent As EnvDTE.CodeElement = Nothing

    Public Function getParent() As EnvDTE.CodeElement
        If cachedParent Is Nothing Then
            Try
                ' member is stored first so that, if both parent casts below fail, the wrapped
                ' element itself is cached and returned as the parent.
                cachedParent = member
                cachedParent = CType(realMember.Parent, EnvDTE.CodeElement)
            Catch e As Exception
                Try
                    ' When the direct Parent cannot be cast to a CodeElement, the grandparent is
                    ' tried instead.
                    cachedParent = CType(realMember.Parent.Parent, EnvDTE.CodeElement)
                Catch ee As Exception
                End Try
            End Try
        End If
        getParent = cachedParent
    End Function

    Public Overrides Function getOverridenMember() As Wrapper
        getOverridenMember = Nothing
        Try
            Dim parent As EnvDTE.CodeElement = getParent()
            Dim sp As Sevent
            Dim cc As EnvDTE.CodeClass
            Dim ci As EnvDTE.CodeInterface
            ' Only class and interface parents are searched, and any other kind returns Nothing.
            ' Each step follows just the first entry of Bases, and the chain ends when
            ' Bases.Item(1) throws.
            Select Case parent.Kind

                Case EnvDTE.vsCMElement.vsCMElementClass
                    ' look in the superclass hierarchy:
                    cc = CType(CType(parent, EnvDTE.CodeClass).Bases.Item(1), EnvDTE.CodeClass)
                    While cc IsNot Nothing
                        Try
                            ' store.events is keyed by the full type name plus the event name,
                            ' e.g. base class NS.Base and event Changed give NS.Base.Changed; a
                            ' missing key throws and the search moves one level up.
                            sp = CType(store.events.Item(cc.FullName & "." & name), Sevent)
                            If sp IsNot Nothing Then
                                getOverridenMember = sp
                                Exit Function
                            End If
                        Catch e As Exception
                        End Try
                        Try
                            cc = CType(cc.Bases.Item(1), EnvDTE.CodeClass)
                        Catch ee As Exception
                            cc = Nothing
                        End Try
                    End While

                Case EnvDTE.vsCMElement.vsCMElementInterface
                    ' check the implemented interfaces:
                    ci = CType(CType(parent, EnvDTE.CodeInterface).Bases.Item(1), EnvDTE.CodeInterface)
                    While ci IsNot Nothing
                        Try
                            sp = CType(store.events.Item(ci.FullName & "." & name), Sevent)
                            If sp IsNot Nothing Then
                                getOverridenMember = sp
                                Exit Function
                            End If
                        Catch e As Exception
                        End Try
                        Try
                            ci = CType(ci.Bases.Item(1), EnvDTE.CodeInterface)
                        Catch ee As Exception
                            ci = Nothing
                        End Try
                    End While

            End Select
        Catch e As Exception
        End Try
    End Function

    Public Overrides Function getInheritedComment() As Microsoft.VisualBasic.Collection
        ' Starts as an empty collection, so a failure before any assignment returns an empty
        ' result rather than Nothing.
        getInheritedComment = New Microsoft.VisualBasic.Collection
        Try
            Dim s As Wrapper
            Dim sp As Sevent
            Dim [implements] As Microsoft.VisualBasic.Collection = SourceCodeParser.findMethodImplements(Me)
            ' Implemented members are tried before the overridden one, and the first whose own or
            ' inherited comment is non-empty ends the search.
            For Each s In [implements]
                sp = CType(s, Sevent)
                If sp IsNot Nothing Then
                    getInheritedComment = sp.comment
                    If getInheritedComment Is Nothing _
                    OrElse getInheritedComment.Count = 0 Then getInheritedComment = sp.getInheritedComment()
                    If Not getInheritedComment Is Nothing _
                    AndAlso getInheritedComment.Count > 0 Then Exit Function
                End If
            Next
            sp = CType(getOverridenMember(), Sevent)
            If sp IsNot Nothing Then
                getInheritedComment = sp.comment
                If getInheritedComment Is Nothing _
                OrElse getInheritedComment.Count = 0 Then getInheritedComment = sp.getInheritedComment()
            End If
        Catch e As Exception
        End Try
    End Function

    Public Overrides Function getXMLParamList() As String
        ' we get all parameters separated by a comma:
        If realMember.Parameters.Count = 0 Then
            ' An event without parameters yields an empty string, so the ID gets no parentheses at
            ' all.
            getXMLParamList = ""
        Else
            getXMLParamList = "("
            Dim first As Boolean = False
            For Each ceParam As EnvDTE.CodeElement In realMember.Parameters
                Dim codeParam As EnvDTE.CodeParameter = CType(ceParam, EnvDTE.CodeParameter)
                ' first is False only before the first parameter, so commas go between entries;
                ' e.g. a ByVal Integer followed by a ByRef String gives
                ' (System.Int32,System.String@), where @ marks ByRef and array parameters get
                ' bracket suffixes from getArrayParentheses.
                If first Then getXMLParamList &= ","
                getXMLParamList &= codeParam.Type.AsFullName
                getXMLParamList &= Wrapper.getArrayParentheses(codeParam, "[", "]")
                If Wrapper.isByRef(codeParam) Then getXMLParamList &= "@"
                first = True
            Next
            getXMLParamList &= ")"
        End If
    End Function

    Private cachedParamCollection As Microsoft.VisualBasic.Collection = Nothing
    Public Overrides Function getParamCollection() As Microsoft.VisualBasic.Collection

        ' The collection is built once per wrapper, even when empty, and later calls return the
        ' same instance.
        If cachedParamCollection IsNot Nothing Then
            getParamCollection = cachedParamCollection
            Exit Function
        End If

        getParamCollection = New Microsoft.VisualBasic.Collection
        Dim p As Parameter
        For Each ceParam As EnvDTE.CodeElement In realMember.Parameters
            Try
                p = New Parameter(CType(ceParam, EnvDTE.CodeParameter))
                ' Parameters are keyed by name, so a duplicate name or a parameter that cannot be
                ' wrapped throws and is skipped.
                getParamCollection.Add(p, p.paramName)
            Catch e As Exception
            End Try
        Next

        cachedParamCollection = getParamCollection
    End Function

    Public Overrides Function generateVBdocmanComment() As Microsoft.VisualBasic.Collection
        ' Any exception makes the function return Nothing rather than a partial list.
        Try
            Dim lines As Microsoft.VisualBasic.Collection
            lines = New Microsoft.VisualBasic.Collection
            Dim line As String = ""

            ' An empty first line precedes the tags, and which tags follow depends on the Globals
            ' switches.
            lines.Add(line)

            If Globals.addParam Then
                Dim p As Parameter
                For Each p In getParamCollection()
                    Try
                        line = "@param        " & p.paramName
                        lines.Add(line)
                    Catch e As Exception
                    End Try
                Next
            End If

            If Globals.addReturn Then
                line = "@return"
                lines.Add(line)
            End If

            If Globals.addException Then
                line = "@exception"
                lines.Add(line)
            End If

            lines = appendCommonVBdocmanTags(lines)

            Return lines
        Catch e As Exception
        End Try
    End Function

    Public Overrides Function generateXmlComment() As Microsoft.VisualBasic.Collection
        Try
            Dim xmlComment As Microsoft.VisualBasic.Collection
            xmlComment = New Microsoft.VisualBasic.Collection
            Dim st As String = "<summary></summary>"

            xmlComment.Add(st)

            If Globals.addParam Then
                Dim p As Parameter
                For Each p In getParamCollection()
                    Try
                        ' Chr(34) supplies the double quotes around the parameter name in the name
                        ' attribute.
                        st = "<param name=" & Chr(34) & p.paramName
                        st &= Chr(34) & "></param>"
                        xmlComment.Add(st)
                    Catch e As Exception
                    End Try
                Next
            End If

            If Globals.addReturn Then
                st = "<returns></returns>"
                xmlComment.Add(st)
            End If

            If Globals.addException Then
                ' The cref attribute is left as an empty pair of quotes.
                st = "<exception cref=" & Chr(34) & Chr(34) & "></exception>"
                xmlComment.Add(st)
            End If

            xmlComment = appendCommonXmlTags(xmlComment)

            Return xmlComment

        Catch e As Exception
        End Try

    End Function

    Public Overrides Function getTypesOfReturnAndArgs() As Microsoft.VisualBasic.Collection
        Try
            ' Results are ListItems keyed by type name, so a type used by several parameters or by
            ' the return value appears once; the duplicate Add throws and is skipped.
            getTypesOfReturnAndArgs = New Microsoft.VisualBasic.Collection
            Dim p As Parameter, s As String, res As ListItem

            If Globals.addParam Then
                For Each p In getParamCollection()
                    Try
                        s = p.paramType
                        ' new Notation:
                        Dim pos As Integer = InStr(s, "(")
                        ' Text from the first parenthesis on is dropped, e.g. String() becomes
                        ' String, before the name is coerced; a Nothing result means the type is
                        ' not listed.
                        If pos > 0 Then s = Left(s, pos - 1)
                        s = coerceToClassOrInterfaceName(s)
                        If s IsNot Nothing Then
                            res = New ListItem
                            res.name = s
                            getTypesOfReturnAndArgs.Add(res, s)
                        End If
                    Catch e As Exception
                    End Try
                Next
            End If

            Try
                ' The event's Type is added as the return type in the same way, and a failure here
                ' keeps the parameter types already gathered.
                s = realMember.Type.AsFullName
                s = coerceToClassOrInterfaceName(s)
                If s IsNot Nothing Then
                    res = New ListItem
                    res.name = s
                    getTypesOfReturnAndArgs.Add(res, s)
                End If
            Catch e As Exception
            End Try
        Catch e As Exception
        End Try
    End Function

    Public Overrides Function compile() As String
        ' Basic macros are set before the template body is evaluated so the body can use them.
        Me.compileBasicMacros()

        ' macro evaluation:
        compile = store.template.evaluateMacro("vbdoc-event-body", False)
    End Function

End Class
