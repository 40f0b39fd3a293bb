' Wraps a variable from the code model, locating its source range and deciding whether it is
' documented as a property or as a plain variable. Parent, namespace and access level are cached
' on first use, and the default access level depends on the kind of cmo. compile chooses the
' property template for public members of a class or structure and the variable template
' otherwise.
Option Strict Off
Option Explicit On 

Public Class Svariable
    Inherits Wrapper


    Private cachedStartPoint As EnvDTE.EditPoint = Nothing
    Private cachedEndPoint As EnvDTE.EditPoint = Nothing
    Private cachedNamespac As EnvDTE.CodeNamespace = Nothing
    ''' <summary>
    ''' The value 64 marks the access level as not yet computed.
    ''' </summary>
    Private cachedAccessibility As EnvDTE.vsCMAccess = 64
    Private cachedParent As EnvDTE.CodeElement = Nothing

    Overrides Property startPoint() As EnvDTE.EditPoint
        Get
            Dim ep As EnvDTE.EditPoint = Nothing
            Try
                If Not cachedStartPoint Is Nothing Then Return cachedStartPoint
                ep = member.StartPoint.CreateEditPoint
                ' The point is moved to column 1 of the line that getFirstLine returns for it; if
                ' any step throws, Nothing or the partly positioned point is returned.
                ep.MoveToLineAndOffset(getFirstLine(ep, ep.Line), 1)
                ep.StartOfLine()
            Catch ex As Exception
            End Try
            Return ep
        End Get
        Set(ByVal Value As EnvDTE.EditPoint)
        End Set
    End Property

    Overrides Property endPoint() As EnvDTE.EditPoint
        Get
            Dim ep As EnvDTE.EditPoint = Nothing
            Try
                If Not cachedEndPoint Is Nothing Then Return cachedEndPoint
                ep = member.EndPoint.CreateEditPoint
                ' The member's end point is passed through getExpressionLastEp, and that point is
                ' returned.
                ep = getExpressionLastEp(ep)
            Catch ex As Exception
            End Try
            Return ep
        End Get
        Set(ByVal Value As EnvDTE.EditPoint)
        End Set
    End Property

    Overrides ReadOnly Property linkType() As String
        Get
            ' Prefix that marks field identifiers in cross-reference links.
            Return "F:"
        End Get
    End Property


    Friend ReadOnly Property realMember() As EnvDTE.CodeVariable
        Get
            Try
                Return CType(member, EnvDTE.CodeVariable)
            Catch
                Return CType(member, EnvDTE.CodeVariable)
            End Try
        End Get
    End Property


    Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Try
                If cachedNamespac Is Nothing Then
                    Dim cp As EnvDTE.CodeElement = getParent()
                    ' If the parent is not a code type, nothing is cached and the result is
                    ' Nothing.
                    If cp.IsCodeType Then cachedNamespac = CType(cp, EnvDTE.CodeType).Namespace
                End If
                Return cachedNamespac
            Catch ex As Exception

            End Try
        End Get
    End Property

    Overrides ReadOnly Property accessibility() As EnvDTE.vsCMAccess
        Get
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

    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        ' The default is private, except when cmo is a structure, which gives public, or an enum,
        ' which gives the enum's own access level.
        Dim a As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessPrivate
        Try
            If cmo.Kind = EnvDTE.vsCMElement.vsCMElementStruct Then
                a = EnvDTE.vsCMAccess.vsCMAccessPublic
            ElseIf cmo.Kind = EnvDTE.vsCMElement.vsCMElementEnum Then
                a = CType(cmo, EnvDTE.CodeEnum).Access

            End If

        Catch ex As Exception

        End Try
        Return a
    End Function

    Overrides Function compile() As String
        compileBasicMacros()
        If isProperty() Then
            Return store.template.evaluateMacro("vbdoc-property-body", False)
        Else
            Return store.template.evaluateMacro("vbdoc-variable-body", False)
        End If
    End Function


    ''' <summary>
    ''' Returns the parent of the current member
    ''' </summary>
    Public Function getParent() As EnvDTE.CodeElement
        If cachedParent Is Nothing Then
            Try
                ' The member itself is stored first, so it becomes its own parent if both Parent
                ' lookups fail.
                cachedParent = member
                cachedParent = realMember.Parent
            Catch ex As Exception
                Try
                    cachedParent = realMember.Parent.Parent
                Catch ex1 As Exception

                End Try
            End Try
        End If
        Return cachedParent
    End Function

    ''' <summary>
    ''' Determines if member is a property. This is determined to be a variable with an access
    ''' level of public with a parent that is of a CodeClass or CodeStructure.
    ''' </summary>
    ''' <returns>True if the member is a property.</returns>
    Public Function isProperty() As Boolean
        Try
            Dim ret As Boolean = False
            ' And and Or evaluate both sides, so getParent runs for each comparison; it is cached,
            ' so only the first call does the lookup, and an exception makes the function return
            ' False.
            If Me.accessibility = EnvDTE.vsCMAccess.vsCMAccessPublic And _
                (getParent.Kind = EnvDTE.vsCMElement.vsCMElementClass Or _
                getParent.Kind = EnvDTE.vsCMElement.vsCMElementStruct) Then
                ret = True
            End If
            Return ret
        Catch ex As Exception

        End Try
    End Function
End Class
