' Wraps a constant's code-model element so the documentation template can render it. The start and
' end edit points bound the constant's text, and constantValue cuts the initializer out of the
' one-line declaration. Namespace, accessibility and parent are looked up lazily and kept in
' fields: getParent feeds namespac, and realMember feeds both accessibility and getParent. compile
' runs compileBasicMacros before evaluating the constant template, so the macros are filled first.
' Most getters swallow exceptions and then return Nothing or an empty value instead of failing.
Option Strict Off
Option Explicit On 
Imports EnvDTE
Imports System.Diagnostics

Public Class Sconstant
    Inherits Wrapper

#Region "Class variables"
    Dim cachedStartPoint As EnvDTE.EditPoint
    Dim cachedEndPoint As EnvDTE.EditPoint
    Dim cachedNamespac As EnvDTE.CodeNamespace
    Dim cachedAccessibility As EnvDTE.vsCMAccess
    Dim cachedParent As EnvDTE.CodeElement
#End Region

    Public Sub New()
        Me.cachedStartPoint = Nothing
        Me.cachedEndPoint = Nothing
        Me.cachedNamespac = Nothing
        ' vsCMAccessAssemblyOrFamily marks the accessibility as not yet computed, so accessibility
        ' keeps recomputing while the field still holds that value.
        Me.cachedAccessibility = vsCMAccess.vsCMAccessAssemblyOrFamily
        Me.cachedParent = Nothing
    End Sub


    Public Overrides Property startPoint() As EnvDTE.EditPoint
        Get
            Try
                If Not Me.cachedStartPoint Is Nothing Then
                    startPoint = Me.cachedStartPoint
                    Exit Property
                End If
                ' Starts from the member's own start point, jumps to the line that getFirstLine
                ' reports for it at column 1, then to the start of that line, so the range begins
                ' at the start of a line.
                startPoint = member.StartPoint.CreateEditPoint
                startPoint.MoveToLineAndOffset(getFirstLine(startPoint, startPoint.Line), 1)
                startPoint.StartOfLine()
            Catch ex As Exception
                'just catch the exception
            End Try
        End Get
        Set(ByVal Value As EnvDTE.EditPoint)
            'Do nothing
        End Set
    End Property


    Public Overrides Property endPoint() As EnvDTE.EditPoint
        Get
            Try
                If Not Me.cachedEndPoint Is Nothing Then
                    endPoint = Me.cachedEndPoint
                    Exit Property
                End If
                ' The end is moved to wherever getExpressionLastEp says the expression finishes.
                endPoint = member.EndPoint.CreateEditPoint
                endPoint = getExpressionLastEp(endPoint)
            Catch ex As Exception
                'just catch the exception 
            End Try
        End Get
        Set(ByVal Value As EnvDTE.EditPoint)
            'Do nothing
        End Set
    End Property

    Public ReadOnly Property constantValue() As String
        Get
            Try
                constantValue = ""
                Dim temp As String = getOneLineDeclaration()
                Dim pos As Integer
                ' InStr gives 0 when there is no '=', so Mid from position 1 keeps the whole
                ' declaration. For example, 'Const Max As Integer = 10' yields '10' after
                ' trimming.
                pos = InStr(temp, "=")
                temp = Mid(temp, pos + 1)
                temp = Trim(temp)
                constantValue = temp
            Catch ex As Exception
                'Just eat it
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property linkType() As String
        Get
            linkType = "F:"
        End Get
    End Property

    Friend ReadOnly Property realMember() As EnvDTE.CodeVariable
        Get
            'Needed because of cast errors that occur in some cases
            Try
                ' If the cast throws, member is returned as it is.
                realMember = CType(member, CodeVariable)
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
                    ' Only a parent that is a code type yields a namespace; otherwise the field
                    ' stays Nothing and the lookup is repeated on the next call.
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
                ' A default access is replaced by getDefaultAccessibility, which depends on the
                ' kind of the container.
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
                ' Seeded with the member itself, so if both parent lookups below throw, getParent
                ' returns the member rather than Nothing.
                Me.cachedParent = Me.member
                'In some cases the late binding takes place and causes exceptions.
                'Forcing the early binding avoid this problem
                Me.cachedParent = Me.realMember.Parent
            Catch ex As Exception
                Try
                    ' Fallback used when reading Parent throws: it tries the grandparent instead.
                    Me.cachedParent = Me.realMember.Parent.Parent
                Catch ex2 As Exception
                End Try
            End Try
        End If
        getParent = Me.cachedParent
    End Function


    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        ' Private unless cmo is a structure; an exception while reading Kind leaves it Private.
        getDefaultAccessibility = vsCMAccess.vsCMAccessPrivate
        Try
            If Me.cmo.Kind = vsCMElement.vsCMElementStruct Then
                'It's a structure constant and it's public by default
                getDefaultAccessibility = vsCMAccess.vsCMAccessPublic
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Overrides Function compile() As String
        compileBasicMacros()
        'All the macros should be filled before. Let's process the different macros
        compile = Globals.store.template.evaluateMacro("vbdoc-constant-body", False)
    End Function

End Class
