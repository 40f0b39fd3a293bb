' Wraps an EnvDTE code class that stands for a module, reading its namespace and access through
' the class code model but giving no declaration source. Namespace and accessibility are read once
' and cached, and compile fills the shared macros and renders the object body template.
Option Explicit

Imports EnvDTE

Public Class Smodule
    Inherits Wrapper

    Friend ReadOnly Property realMember() As EnvDTE.CodeClass
        Get
            Try
                Return CType(member, EnvDTE.CodeClass)
            Catch ex As Exception
                Return member
            End Try
        End Get
    End Property

    Private cachedNamespac As EnvDTE.CodeNamespace = Nothing
    Public Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Try
                If cachedNamespac Is Nothing Then cachedNamespac = realMember.Namespace
                Return cachedNamespac
            Catch ex As Exception
            End Try
        End Get
    End Property

    Private cachedAccessibility As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
    Public ReadOnly Overrides Property accessibility() As EnvDTE.vsCMAccess
        Get
            ' vsCMAccessAssemblyOrFamily marks "not read yet". Default access becomes
            ' vsCMAccessProject, in line with a VB module declared without a modifier being
            ' Friend.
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

    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        Return EnvDTE.vsCMAccess.vsCMAccessProject
    End Function

    Public Overrides Function getSourceCode() As String
        Return "" 'Modules don't have declarations
    End Function

    Public Overrides Function compile() As String
        ' Unlike methods and namespaces, no MEMBER-NAME is set before this body is rendered.
        compileBasicMacros()
        Return store.template.evaluateMacro("vbdoc-object-body", False)
    End Function
End Class 'Smodule
