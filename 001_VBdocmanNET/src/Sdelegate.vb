' Wraps a delegate's code-model element for the documentation generator. Its parameters are read
' once from realMember into a name-keyed Collection of Parameter objects. The VBdocman and XML
' comment skeletons and getTypesOfReturnAndArgs all reuse that collection, while getXMLParamList
' walks the raw parameters to build the XML-doc id suffix. The namespace comes straight from the
' delegate, and accessibility is resolved once through a marker value with a default that depends
' on nesting. compile fills the basic macros before evaluating the delegate template.
Option Strict Off
Option Explicit On 
Imports EnvDTE
Imports System.Diagnostics

Public Class Sdelegate
    Inherits Wrapper

#Region "Class variables"
    Dim cachedNamespac As EnvDTE.CodeNamespace
    Dim cachedAccessibility As EnvDTE.vsCMAccess
    ''' <summary>
    ''' Nothing until first built; an empty collection is not Nothing, so it is cached too.
    ''' </summary>
    Dim cachedParamCollection As Collection
#End Region

    Public Sub New()
        Me.cachedNamespac = Nothing
        ' vsCMAccessAssemblyOrFamily marks the accessibility as not yet computed, so accessibility
        ' re-reads it while the field still holds that value.
        Me.cachedAccessibility = vsCMAccess.vsCMAccessAssemblyOrFamily
        Me.cachedParamCollection = Nothing
    End Sub

    Friend ReadOnly Property realMember() As EnvDTE.CodeDelegate
        Get
            'Needed because of cast errors that occur in some cases
            Try
                ' If the cast throws, member is assigned unchanged.
                realMember = CType(member, CodeDelegate)
            Catch ex As Exception

                realMember = member
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Try
                If Me.cachedNamespac Is Nothing Then
                    ' Read directly from the delegate rather than through a parent lookup; a
                    ' Nothing result is looked up again on the next call.
                    Me.cachedNamespac = Me.realMember.Namespace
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
                ' A default access is replaced by getDefaultAccessibility, which depends on
                ' isNested.
                If tempAcc = vsCMAccess.vsCMAccessDefault Then
                    Me.cachedAccessibility = Me.getDefaultAccessibility
                Else
                    Me.cachedAccessibility = tempAcc
                End If
            End If
            accessibility = Me.cachedAccessibility
        End Get
    End Property

    Public Overrides Function getXMLParamList() As String
        Dim temp As String
        Dim currentParam As EnvDTE.CodeElement
        ' firstParam turns True after the first parameter, so commas go only between entries.
        Dim firstParam As Boolean = False

        If Me.realMember.Parameters.Count = 0 Then
            temp = ""
        Else
            temp = "("
            For Each currentParam In Me.realMember.Parameters
                If firstParam Then
                    temp = temp & ","
                End If
                ' XML-doc id form: full type name, square array brackets and '@' for ByRef. Two
                ' parameters with the second one ByRef give '(A,B@)'.
                temp = temp & CType(currentParam, CodeParameter).Type.AsFullName & Wrapper.getArrayParentheses(CType(currentParam, CodeParameter), "[", "]")
                If isByRef(currentParam) Then temp = temp & "@"
                firstParam = True
            Next
            temp = temp & ")"
        End If
        getXMLParamList = temp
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
                ' throws here, and that parameter is skipped.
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
            ' Starts with an empty line, then adds @param lines, @return and @exception per the
            ' flags, then the common tags; an exception returns Nothing.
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
            ' An empty summary, then one param element per cached parameter, the returns and
            ' exception placeholders, and finally the common XML tags.
            buffer = "<summary></summary>"
            temp.Add(buffer)
            If Globals.addParam Then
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
            If Globals.addException Then
                buffer = "<exception cref=""""></exception>"
                temp.Add(buffer)
            End If
            temp = Me.appendCommonXmlTags(temp)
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

                        ' Cuts the type at '(', so 'Integer()' becomes 'Integer' before coercion.
                        pos = InStr(buffer, "(")
                        If pos > 0 Then
                            buffer = Left(buffer, pos - 1)
                        End If
                        buffer = coerceToClassOrInterfaceName(buffer)
                        If Not buffer Is Nothing Then
                            listBuffer = New ListItem
                            listBuffer.name = buffer
                            ' Keyed by type name, so a repeated type, including a return type
                            ' equal to a parameter type, throws on Add and is skipped.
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
                ' The delegate's return type, under the same coercion and de-duplication as the
                ' parameters.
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

    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        ' A nested delegate defaults to Public, and any other delegate to project-level access.
        If Me.isNested Then
            getDefaultAccessibility = vsCMAccess.vsCMAccessPublic
        Else
            getDefaultAccessibility = vsCMAccess.vsCMAccessProject
        End If
    End Function

    Public Overrides Function compile() As String
        ' Macros are filled first so the delegate template can expand them.
        compileBasicMacros()
        'All the macros should be filled before. Let's process the different macros
        compile = Globals.store.template.evaluateMacro("vbdoc-delegate-body", False)
    End Function

End Class
