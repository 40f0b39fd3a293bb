''' <summary>
''' Wraps an interface code element for documentation, following its first base interface for
''' inheritance checks and scanning the source after its start point for the declaration text. base,
''' baseFullName, the super-interface wrapper, the declaration and the implements list are each
''' cached after first use. isSubclassOf walks up the chain through findOrCreateSuperClassWrapper,
''' which prefers a wrapper from store.interfaces and otherwise builds a bare Sinterface around the
''' base element. getImplements parses the cached declaration, while getWhoImplements matches this
''' full name against the implements lists of a shared, lazily built set of classes and interfaces.
''' </summary>
Public Class Sinterface
    Inherits Wrapper
    Public ReadOnly Property base() As EnvDTE.CodeInterface
        Get
            If cachedBase Is Nothing Then
                ' Only the first entry of the 1-based Bases collection is used; for an interface
                ' with no base this throws, which callers such as isSubclassOf catch.
                cachedBase = CType(realMember.Bases.Item(1), EnvDTE.CodeInterface)
            End If
            Return cachedBase
        End Get
    End Property

    Public ReadOnly Property baseFullName() As String
        Get
            If cachedBaseFullName Is Nothing Then
                cachedBaseFullName = base.FullName
            End If
            Return cachedBaseFullName
        End Get
    End Property

    Friend ReadOnly Property realMember() As EnvDTE.CodeInterface
        Get
            Try
                realMember = CType(member, EnvDTE.CodeInterface)
            Catch e As Exception
                realMember = CType(member, EnvDTE.CodeInterface)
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
            ' vsCMAccessAssemblyOrFamily means access has not been read yet; a Default access is
            ' replaced by getDefaultAccessibility, e.g. Project for a top-level interface.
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

    Private cachedBase As EnvDTE.CodeInterface = Nothing
    Private cachedBaseFullName As String = Nothing
    Private cachedNamespac As EnvDTE.CodeNamespace = Nothing
    Private cachedAccessibility As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily

    Friend Function findOrCreateSuperClassWrapper() As Sinterface
        Try
            findOrCreateSuperClassWrapper = CType(superClassWrapper, Sinterface)
            Dim baseInterface As EnvDTE.CodeInterface = base
            If baseInterface Is Nothing Then Exit Function
            ' Without a stored wrapper, a new Sinterface is built with member and cmo both set to
            ' the base element; it is returned but not added to store.interfaces here.
            If findOrCreateSuperClassWrapper Is Nothing Then
                findOrCreateSuperClassWrapper = New Sinterface
                findOrCreateSuperClassWrapper.member = CType(baseInterface, EnvDTE.CodeElement)
                findOrCreateSuperClassWrapper.cmo = CType(baseInterface, EnvDTE.CodeElement)
            End If
        Catch e As Exception
        End Try
    End Function

    ' --------------------------------------------------------------------------
    '  INHERITANCE
    '  Check whether this interface is the subclass of a given interface,
    '  considering more hierarchical levels.
    ' --------------------------------------------------------------------------
    Public Overrides Function isSubclassOf(ByVal superclass As String) As Boolean
        ' Example: with I3 inheriting I2 inheriting I1, I3.isSubclassOf(NS.I1) sees base NS.I2,
        ' moves to the I2 wrapper and matches there; at an interface without a base the lookup
        ' throws and False is returned.
        isSubclassOf = False
        Try
            ' In hierarchical levels above the first one, we must check
            ' intermediate entities to reach the superclass:
            If baseFullName = superclass Then
                isSubclassOf = True
            Else
                Dim baseInterface As Sinterface = findOrCreateSuperClassWrapper()
                isSubclassOf = baseInterface.isSubclassOf(superclass)
            End If
        Catch e As Exception
        End Try
    End Function

    Private cachedSuperClassWrapper As Wrapper = Nothing
    Public Overrides ReadOnly Property superClassWrapper() As Wrapper
        Get
            Try
                If cachedSuperClassWrapper Is Nothing Then
                    ' Assigned Nothing first so a missing key, which throws, leaves the property
                    ' returning Nothing; only a successful lookup is cached, so a failed one is
                    ' retried next time.
                    superClassWrapper = Nothing
                    superClassWrapper = CType(store.interfaces.Item(baseFullName), Wrapper)
                    cachedSuperClassWrapper = superClassWrapper
                Else
                    superClassWrapper = cachedSuperClassWrapper
                End If
            Catch e As Exception
            End Try
        End Get
    End Property

    Protected Overrides Function getDefaultAccessibility() As EnvDTE.vsCMAccess
        If isNested() Then
            getDefaultAccessibility = EnvDTE.vsCMAccess.vsCMAccessPublic
        Else
            getDefaultAccessibility = EnvDTE.vsCMAccess.vsCMAccessProject
        End If
    End Function

    Public Overrides Function getSourceCode() As String
        ' Always an empty string for interfaces.
        getSourceCode = ""
    End Function

    ' --------------------------------------------------------------------------
    '  DECLARATION
    '  Get the declaration lines composing the interface top.
    ' --------------------------------------------------------------------------
    Private cachedDeclaration As String = Nothing
    Public Overrides Function getDeclaration() As String
        Try
            ' A cached declaration is returned without touching the editor; a failure below leaves
            ' nothing cached.
            If cachedDeclaration IsNot Nothing Then
                getDeclaration = cachedDeclaration
                Exit Function
            End If
            Dim ep As EnvDTE.EditPoint = startPoint
            ' The declaration starts with the whole line at startPoint, minus any trailing
            ' comment.
            getDeclaration = Wrapper.getWholeLine(ep.Line, ep)
            getDeclaration = Wrapper.cutTrailingComment(getDeclaration)
            Try
                Dim linenum As Integer = ep.Line
                Dim line As String = Wrapper.getLine(linenum, ep)
                ' Following lines are appended while they are Inherits or Implements clauses or
                ' blank, and linenum is re-read from ep after each helper call so the scan
                ' advances as the helpers move the edit point. Non-blank lines are indented three
                ' spaces and joined with vbCr.
                While isPartOfDeclaration(line)
                    line = Wrapper.getWholeLine(linenum, ep)
                    If Globals.LTrimAlsoTabs(line) <> "" Then
                        line = Wrapper.cutTrailingComment("   " & line)
                        getDeclaration &= vbCr & line
                    End If
                    linenum = ep.Line
                    line = Wrapper.getLine(linenum, ep)
                End While
            Catch e As Exception
            End Try
            ' A failure inside the scan keeps the lines already gathered, which are still
            ' normalized and cached.
            getDeclaration = Wrapper.normalizeDeclaration(getDeclaration)
            cachedDeclaration = getDeclaration
        Catch e As Exception
        End Try
    End Function
    Private Function isPartOfDeclaration(ByVal line As String) As Boolean
        isPartOfDeclaration = False
        line = Globals.LTrimAlsoTabs(line)
        ' After leading spaces and tabs are removed, a keyword must be followed by a space or tab,
        ' so Inherits IFoo counts but InheritsX does not; empty lines also count, so blank lines
        ' in the header do not stop the scan.
        If Left(line, Len("Inherits") + 1) = "Inherits " Or _
           Left(line, Len("Inherits") + 1) = "Inherits" & vbTab Or _
           Left(line, Len("Implements") + 1) = "Implements " Or _
           Left(line, Len("Implements") + 1) = "Implements" & vbTab Or _
           line = "" Then
            isPartOfDeclaration = True
        End If
    End Function

    Public Overrides Function getOneLineDeclaration() As String
        ' The one-line form is the full, possibly multi-line declaration.
        getOneLineDeclaration = getDeclaration()
    End Function

    ' --------------------------------------------------------------------------
    '  GET LIST OF IMPLEMENTED INTERFACES, FILLED WITH FULL NAMES
    '  If something goes wrong there, return empty list.
    ' --------------------------------------------------------------------------
    Private cachedImplements As Microsoft.VisualBasic.Collection = Nothing
    Public Overrides Function getImplements() As Microsoft.VisualBasic.Collection

        If cachedImplements IsNot Nothing Then
            getImplements = cachedImplements
            Exit Function
        End If

        getImplements = New Microsoft.VisualBasic.Collection
        Dim temp As String

        For Each interf As String In Split(getOneLineDeclaration, vbCr)
            Try
                temp = LTrim(interf)
                temp = Globals.LTrimAlsoTabs(temp)
                ' Each vbCr-separated line starting with Implements and a space contributes the
                ' text after that keyword, e.g. Implements NS.IFoo gives NS.IFoo once
                ' coerceToClassOrInterfaceName accepts it.
                If Left(temp, 11) = "Implements " Then
                    temp = LTrim(Mid(temp, 12))
                    temp = coerceToClassOrInterfaceName(temp)
                    If temp IsNot Nothing Then
                        Dim li As ListItem = New ListItem
                        li.name = temp
                        getImplements.Add(li)
                    End If
                End If
            Catch e As Exception
            End Try
        Next

        ' The list is cached even when empty or only partly filled.
        cachedImplements = getImplements

    End Function

    ' --------------------------------------------------------------------------
    '  GET LIST OF WRAPPERS (FULL NAME) OF WRAPPERS HAVING NAME AS
    '  IMPLEMENTED INTERFACE
    ' --------------------------------------------------------------------------
    Public Overrides Function getWhoImplements() As Microsoft.VisualBasic.Collection
        getWhoImplements = New Microsoft.VisualBasic.Collection
        Dim x As Wrapper
        Try
            ' The full set of classes and interfaces is built once from DTE and kept in Globals,
            ' shared by every wrapper that calls this.
            If Globals.allClassesAndInterfaces Is Nothing _
            Then Globals.allClassesAndInterfaces = CodeStore.getAllClassesAndInterfaces(DTE)
            For Each x In Globals.allClassesAndInterfaces
                ' A wrapper is listed when any name in its implements list equals this interface's
                ' fullName exactly; an exception stops the scan and returns what was found so far.
                If isItemInCollection(fullName, x.getImplements) Then
                    Dim li As New ListItem
                    li.name = x.fullName
                    getWhoImplements.Add(li)
                End If
            Next
        Catch e As Exception
        End Try
    End Function

    Public Function isItemInCollection(ByVal name As String, ByVal col As Microsoft.VisualBasic.Collection) As Boolean
        ' A Nothing collection, or no match, leaves the default False as the result.
        If col IsNot Nothing Then
            For Each x As ListItem In col
                If name = x.name Then Return True
            Next
        End If
    End Function

    Public Overrides Function compile() As String

        ' Basic macros must be set before vbdoc-interface-body is evaluated.
        Me.compileBasicMacros()

        ' Macro evaluation (basically implemented in Template object,
        ' but can be redefined (e.g. in Sinterface class):
        compile = store.template.evaluateMacro("vbdoc-interface-body", False)

    End Function

End Class
