' Wraps a structure from the code model, taking its namespace straight from the structure and
' caching both the namespace and the resolved access level. A Default access level becomes public
' when the structure is nested and project access otherwise. compile fills the common macros
' before it evaluates the structure template.
Option Strict On
Option Explicit On 

Public Class Sstructure
    Inherits Wrapper
    Private cachedNamespac As EnvDTE.CodeNamespace = Nothing
    ''' <summary>
    ''' The value 64 marks the access level as not yet computed; the accessibility getter replaces
    ''' it on first read.
    ''' </summary>
    Private cachedAccessibility As EnvDTE.vsCMAccess = CType(64, EnvDTE.vsCMAccess)

    Friend ReadOnly Property realMember() As EnvDTE.CodeStruct
        Get
            Try
                Return CType(member, EnvDTE.CodeStruct)
            Catch
                Return CType(member, EnvDTE.CodeStruct)
            End Try
        End Get
    End Property
    Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Try
                If cachedNamespac Is Nothing Then
                    ' If this read throws, the getter returns Nothing and tries again on the next
                    ' call.
                    cachedNamespac = realMember.Namespace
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
            Return CType(cachedAccessibility, EnvDTE.vsCMAccess)
        End Get
    End Property

    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        If isNested() Then
            Return EnvDTE.vsCMAccess.vsCMAccessPublic
        Else
            Return EnvDTE.vsCMAccess.vsCMAccessProject
        End If
    End Function

    Overrides Function compile() As String
        compileBasicMacros()
        Return store.template.evaluateMacro("vbdoc-structure-body", False)

    End Function


End Class
