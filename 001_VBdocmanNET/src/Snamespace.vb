' Wraps an EnvDTE code namespace that serves as its own namespace and always reports public
' access. compile puts the full name into MEMBER-NAME before rendering the namespace body. The
' root flag, which is set from outside, decides whether the declaration is built as "Namespace "
' plus the full name or taken from the base class.
Option Explicit

Imports EnvDTE

Public Class Snamespace
    Inherits Wrapper

    Private isRoot As Boolean = False

    Public Property isRootNamespace() As Boolean
        Get
            Return isRoot
        End Get
        Set(ByVal Value As Boolean)
            isRoot = Value
        End Set
    End Property

    Public Overrides ReadOnly Property linkType() As String
        Get
            ' Namespace link prefix, the "N:" kind letter of XML documentation IDs.
            Return "N:"
        End Get
    End Property

    Friend ReadOnly Property realMember() As EnvDTE.CodeNamespace
        Get
            Try
                Return CType(member, EnvDTE.CodeNamespace)
            Catch ex As Exception
                Return member
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Return realMember
        End Get
    End Property

    Public Overrides ReadOnly Property accessibility() As EnvDTE.vsCMAccess
        Get
            Return getDefaultAccessibility()
        End Get
    End Property

    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        Return EnvDTE.vsCMAccess.vsCMAccessPublic
    End Function

    Public Overrides Function compile() As String
        compileBasicMacros()
        store.template.setMacroValue("MEMBER-NAME", fullName)
        Return store.template.evaluateMacro("vbdoc-namespace-body", False)
    End Function

    Public Overrides Function getSourceCode() As String
        ' A namespace contributes no source text of its own.
        Return ""
    End Function

    Public Overrides Function getDeclaration() As String
        If isRootNamespace Then
            Return "Namespace " & fullName
        Else
            Return MyBase.getDeclaration
        End If
    End Function
End Class 'Snamespace
