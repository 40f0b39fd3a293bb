' Wraps a procedure's code-model element, which is cast to CodeFunction, for the documentation
' generator. Parameters are read once from realMember into a name-keyed Collection of Parameter
' objects. getParamList, uniqueId, both comment generators and getTypesOfReturnAndArgs all build
' on that cached collection, while getXMLParamList and getParamListShort walk
' realMember.Parameters directly. Namespace, parent and accessibility are computed lazily, as in
' the sibling wrappers. compile fills the basic macros, overrides MEMBER-NAME with a
' scope-qualified name, then evaluates the method template.
Option Strict Off
Option Explicit On 
Imports EnvDTE

Public Class Sdeclare
    Inherits Wrapper

#Region "Class variables"
    Dim cachedNamespac As EnvDTE.CodeNamespace
    Dim cachedAccessibility As EnvDTE.vsCMAccess
    Dim cachedParent As EnvDTE.CodeElement
    ''' <summary>
    ''' Nothing means not built yet. An empty result, either '' or an empty Collection, is not
    ''' Nothing, so it is still cached.
    ''' </summary>
    Dim cachedParamList As String
    Dim cachedParamCollection As Collection
#End Region

    Public Sub New()
        Me.cachedNamespac = Nothing
        ' vsCMAccessAssemblyOrFamily marks the accessibility as not yet computed.
        Me.cachedAccessibility = vsCMAccess.vsCMAccessAssemblyOrFamily
        Me.cachedParent = Nothing
        Me.cachedParamList = Nothing
        Me.cachedParamCollection = Nothing
    End Sub

    Public Overrides ReadOnly Property uniqueId() As String
        Get
            Try
                ' The full name followed by the parenthesised parameter types, e.g. '(Integer,
                ' String)', so overloads get distinct ids; with no parameters the id is just the
                ' full name.
                uniqueId = Me.fullName
                uniqueId = uniqueId & Me.getParamList
            Catch ex As Exception
                'just catch the exception
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property linkType() As String
        Get
            linkType = "M:"
        End Get
    End Property

    ''' <summary>
    ''' Typed Object, so callers reach Parameters, Access, Parent and Type late-bound; a failed cast
    ''' returns member unchanged.
    ''' </summary>
    Friend ReadOnly Property realMember() As Object
        Get
            'Needed because of cast errors that occur in some cases
            Try
                realMember = CType(member, CodeFunction)
            Catch ex As Exception
                'Change the approach
                realMember = member
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Try
                If Me.cachedNamespac Is Nothing Then
                    Dim el As CodeElement = Me.getParent
                    ' Only a code-type parent yields a namespace; otherwise Nothing is returned
                    ' and the lookup is repeated on the next call.
                    If el.IsCodeType Then Me.cachedNamespac = CType(el, EnvDTE.CodeType).Namespace
                End If
                Return Me.cachedNamespac
            Catch ex As Exception
                'just catch the exception    
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property accessibility() As EnvDTE.vsCMAccess
        Get
            If Me.cachedAccessibility = vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim tempAcc As EnvDTE.vsCMAccess
                tempAcc = Me.realMember.Access
                ' A default access falls back to getDefaultAccessibility.
                If tempAcc = vsCMAccess.vsCMAccessDefault Then
                    Me.cachedAccessibility = Me.getDefaultAccessibility
                Else
                    Me.cachedAccessibility = tempAcc
                End If
            End If
            accessibility = Me.cachedAccessibility
        End Get
    End Property

    Public Function getParent() As EnvDTE.CodeElement
        If Me.cachedParent Is Nothing Then
            Try
                ' Seeded with the member itself, so the member is returned if both parent reads
                ' below throw.
                Me.cachedParent = Me.member
                'In some cases the late binding takes place and causes exceptions.
                'Forcing the early binding avoid this problem
                Me.cachedParent = Me.realMember.Parent
            Catch ex As Exception
                Try
                    ' Fallback used when reading Parent throws: it tries the grandparent.
                    Me.cachedParent = Me.realMember.Parent.Parent
                Catch ex2 As Exception
                End Try
            End Try
        End If
        getParent = Me.cachedParent
    End Function

    Public Overrides Function getXMLParamList() As String
        Dim temp As String
        Dim currentParam As EnvDTE.CodeElement
        ' firstParam turns True once the first parameter is written, so commas go only between
        ' entries.
        Dim firstParam As Boolean = False

        If Me.realMember.Parameters.Count = 0 Then
            temp = ""
        Else
            temp = "("
            For Each currentParam In Me.realMember.Parameters
                If firstParam Then
                    temp = temp & ","
                End If
                ' XML-doc id form: full type name, square array brackets, no space after commas,
                ' and '@' for a ByRef parameter. Two parameters with the second one ByRef give
                ' '(A,B@)'.
                temp = temp & CType(currentParam, CodeParameter).Type.AsFullName & Wrapper.getArrayParentheses(CType(currentParam, CodeParameter), "[", "]")
                If isByRef(currentParam) Then temp = temp & "@"
                firstParam = True
            Next
            temp = temp & ")"
        End If
        getXMLParamList = temp
    End Function

    Public Overrides Function getParamList() As String
        If Me.cachedParamList Is Nothing Then
            Dim tempString As String
            Dim firstParam As Boolean
            firstParam = False
            ' No parameters: '' is cached and returned at once, so the collection is not walked
            ' again.
            If Me.getParamCollection.Count = 0 Then
                getParamList = ""
                Me.cachedParamList = getParamList
                Exit Function
            Else
                tempString = "("
                For Each p As Parameter In Me.getParamCollection
                    If firstParam Then
                        tempString = tempString & ", "
                    End If
                    ' Joins each Parameter's paramType with ', '.
                    tempString = tempString & p.paramType
                    firstParam = True
                Next
                tempString = tempString & ")"
                getParamList = tempString
                Me.cachedParamList = tempString
            End If
        Else
            getParamList = Me.cachedParamList
        End If
    End Function

    Public Overrides Function getParamListShort() As String
        Dim temp As String
        Dim currentParam As EnvDTE.CodeElement
        Dim firstParam As Boolean = False
        If Me.realMember.Parameters.Count = 0 Then
            temp = ""
        Else
            temp = "("
            For Each currentParam In Me.realMember.Parameters
                If firstParam Then
                    temp = temp & ", "
                End If
                ' Short display form: the type as written, round array parentheses, a ', '
                ' separator and no ByRef mark; this result is not cached.
                temp = temp & CType(currentParam, CodeParameter).Type.AsString & Wrapper.getArrayParentheses(CType(currentParam, CodeParameter), "(", ")")
                firstParam = True
            Next
            temp = temp & ")"
        End If
        getParamListShort = temp
    End Function

    Public Overrides Function getParamCollection() As Collection
        Dim temp As EnvDTE.CodeElement
        Dim tempParam As Parameter


        If Not Me.cachedParamCollection Is Nothing Then
            Return Me.cachedParamCollection
        End If


        getParamCollection = New Collection
        For Each temp In Me.realMember.Parameters
            Try
                tempParam = New Parameter(CType(temp, CodeParameter))
                ' Keyed by parameter name. A failed Parameter construction or a duplicate name
                ' throws inside the Try, and that parameter is left out.
                getParamCollection.Add(tempParam, tempParam.paramName)
            Catch ex As Exception
                'just catch the exception
            End Try
        Next temp

        Me.cachedParamCollection = getParamCollection

    End Function

    Public Overrides Function generateVBdocmanComment() As Collection
        'This method will generate the right vbdocman comment for this element
        Try
            Dim temp As New Collection
            Dim buffer As String
            ' Order is an empty first line, then one @param per cached parameter when addParam is
            ' set, then @return and @exception as flagged, then the common tags. Any other
            ' exception makes the function return Nothing.
            buffer = ""
            temp.Add(buffer)
            If addParam Then
                Dim p As Parameter
                For Each p In Me.getParamCollection
                    Try
                        buffer = "@param        " + p.paramName
                        temp.Add(buffer)
                    Catch ex As Exception
                        'just catch the exception
                        'falling to the next one
                    End Try
                Next
            End If
            If addReturn Then
                buffer = "@return"
                temp.Add(buffer)
            End If
            If addException Then
                buffer = "@exception"
                temp.Add(buffer)
            End If
            temp = Me.appendCommonVBdocmanTags(temp)
            Return temp
        Catch ex As Exception
            'just catch the exception
        End Try
    End Function


    Public Overrides Function generateXmlComment() As Collection
        'This method will generate the right XML comment for this element
        Try
            Dim temp As New Collection
            Dim buffer As String
            ' Same order as the VBdocman form: an empty summary, a param element per parameter,
            ' the returns and exception placeholders, then the common XML tags.
            buffer = "<summary></summary>"
            temp.Add(buffer)
            If addParam Then
                Dim p As Parameter
                For Each p In Me.getParamCollection
                    Try
                        buffer = "<param name=""" + p.paramName
                        buffer = buffer & """></param>"
                        temp.Add(buffer)
                    Catch ex As Exception
                        'just catch the exception
                        'falling to the next one
                    End Try
                Next
            End If
            If addReturn Then
                buffer = "<returns></returns>"
                temp.Add(buffer)
            End If
            If addException Then
                buffer = "<exception cref=""""></exception>"
                temp.Add(buffer)
            End If
            temp = appendCommonXmlTags(temp)
            Return temp
        Catch ex As Exception
            'just catch the exception
        End Try
    End Function

    Public Overrides Function getTypesOfReturnAndArgs() As Collection
        Try
            getTypesOfReturnAndArgs = New Collection
            If Globals.addParam Then
                Dim p As Parameter
                For Each p In Me.getParamCollection
                    Dim buffer As String
                    Dim listBuffer As ListItem
                    Dim pos As Integer
                    Try
                        buffer = p.paramType

                        ' Cuts everything from '(' on, so an array type such as 'Integer()'
                        ' becomes 'Integer' before coercion.
                        pos = InStr(buffer, "(")
                        If pos > 0 Then
                            buffer = Left(buffer, pos - 1)
                        End If
                        ' When coerceToClassOrInterfaceName returns Nothing, the type is dropped
                        ' from the list.
                        buffer = coerceToClassOrInterfaceName(buffer)
                        If Not buffer Is Nothing Then
                            listBuffer = New ListItem
                            listBuffer.name = buffer
                            ' Keyed by type name, so a repeated type throws on Add and is skipped
                            ' by the Catch. The return type below is skipped the same way if it
                            ' matches a parameter type.
                            getTypesOfReturnAndArgs.Add(listBuffer, buffer)
                        End If
                    Catch ex As Exception
                        'just catch the exception
                        'falling to the next one
                    End Try
                Next
            End If
            'Return type
            Try
                Dim buffer As String
                Dim listBuffer As ListItem
                ' The return type is read late-bound from realMember's Type.
                buffer = Me.realMember.Type.AsFullName
                buffer = coerceToClassOrInterfaceName(buffer)
                If Not buffer Is Nothing Then
                    listBuffer = New ListItem
                    listBuffer.name = buffer
                    getTypesOfReturnAndArgs.Add(listBuffer, buffer)
                End If
            Catch ex As Exception
                'just catch the exception
            End Try
        Catch ex As Exception
        End Try
    End Function

    Public Overrides Function isNested() As Boolean
        isNested = True
    End Function

    Public Overrides Function compile() As String
        Dim buffer As String
        compileBasicMacros()
        Dim scopeName As String = Me.parentName
        ' Keeps only the last dotted segment of parentName. InStrRev gives 0 when there is no dot,
        ' so Mid keeps the whole name. Parent 'NS.Module1' with name 'Foo' gives 'Module1.Foo'.
        Dim pos As Integer = InStrRev(scopeName, ".")
        scopeName = Mid(scopeName, pos + 1)
        buffer = scopeName & "." & Me.name
        ' Overloads append the cached parameter list, e.g. 'Module1.Foo (Integer)', so each
        ' overload gets its own heading.
        If Me.existsOverloaded Then
            buffer = buffer & " " & Me.getParamList
        End If
        ' Set after compileBasicMacros, so the template sees this value when it is evaluated.
        Globals.store.template.setMacroValue("MEMBER-NAME", buffer)

        compile = Globals.store.template.evaluateMacro("vbdoc-method-body", False)
        compile = Globals.store.template.evaluateMacro("vbdoc-method-body", False)
    End Function

End Class
