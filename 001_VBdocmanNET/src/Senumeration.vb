''' <summary>
''' Wraps an enumeration code element for documentation output, reading its namespace and access
''' through realMember and caching both on first use. compile first sets the basic macros, then
''' relabels each listed constant with its own description. It publishes that list as
''' CONSTANTS-LINK-LIST before evaluating the vbdoc-enumeration-body macro, so the list is in place
''' when the body is rendered.
''' </summary>
Public Class Senumeration
    Inherits Wrapper
    Friend ReadOnly Property realMember() As Object
        Get
            Try
                realMember = CType(member, EnvDTE.CodeEnum)
            Catch e As Exception
                ' Where the cast fails, the member is used late-bound.
                realMember = member
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property namespac() As EnvDTE.CodeNamespace
        Get
            Try
                If cachedNamespac Is Nothing Then
                    cachedNamespac = realMember.Namespace
                End If
                Return cachedNamespac
            Catch e As Exception
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property accessibility() As EnvDTE.vsCMAccess
        Get
            ' vsCMAccessAssemblyOrFamily serves as the not-yet-read marker, so the first call
            ' reads Access and stores either it or the default; a member whose access really is
            ' that value is read again on every call.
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

    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        ' An enumeration declared inside another type defaults to Public, a top-level one to
        ' Project (Friend) access.
        If isNested() Then
            getDefaultAccessibility = EnvDTE.vsCMAccess.vsCMAccessPublic
        Else
            getDefaultAccessibility = EnvDTE.vsCMAccess.vsCMAccessProject
        End If
    End Function

    Public Overrides Function compile() As String
        Me.compileBasicMacros()

        Dim s As String

        ' We relie on costanti because an enumeration cannot directly
        ' refer to external wrappers as constants,
        ' and we must attach a description to them in this
        ' listing context too.

        Try
            Dim c As ListItem
            Dim coll As Microsoft.VisualBasic.Collection = store.getConstantsList(Me)
            Dim w As Wrapper
            For Each c In coll
                Try
                    w = c.targetWrapper
                    s = w.getDescription(Nothing)
                    ' A blank description becomes one space, so a constant's label is never an
                    ' empty string.
                    If s = "" Then s = " "
                    c.label = s
                Catch e As Exception
                End Try
            Next
            store.template.setMacroValue("CONSTANTS-LINK-LIST", coll)
        Catch e As Exception
        End Try


        compile = store.template.evaluateMacro("vbdoc-enumeration-body", False)

    End Function
End Class
