' Part of VSHost, the stand-in for Visual Studio .NET. Visual Studio's code model for a VB file,
' built from the syntax tree of the Visual Basic parser (Microsoft.CodeAnalysis.VisualBasic).
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic
Imports Microsoft.CodeAnalysis.VisualBasic.Syntax

''' <summary>
''' The code elements of one file, parsed again whenever its text has changed.
''' </summary>
Public Class HostFileCodeModel
    Inherits StandIn

    Private ReadOnly item As HostProjectItem
    Private parsedVersion As Integer = -1
    Private elements As HostCollection

    Public Sub New(ByVal item As HostProjectItem)
        Me.item = item
    End Sub

    Public ReadOnly Property CodeElements() As HostCollection
        Get
            Dim doc As HostDocument = item.Document
            If parsedVersion <> doc.version Then
                parsedVersion = doc.version
                elements = New HostCollection
                Dim root As CompilationUnitSyntax = CType(VisualBasicSyntaxTree.ParseText(doc.text).GetRoot(), CompilationUnitSyntax)
                For Each statement As StatementSyntax In root.Members
                    Dim el As HostCodeElement = HostCodeElement.create(statement, Nothing, item)
                    If Not el Is Nothing Then elements.Add(el)
                Next
            End If
            Return elements
        End Get
    End Property
End Class


''' <summary>
''' A type as the code model gives it: the name as written, its full .NET name and its kind.
''' </summary>
Public Class HostTypeRef
    Inherits StandIn

    Private Shared ReadOnly keywords As String() = {"Integer", "System.Int32", "10", "Long", "System.Int64", "11", "Short", "System.Int16", "9", _
        "Byte", "System.Byte", "7", "String", "System.String", "5", "Boolean", "System.Boolean", "15", "Single", "System.Single", "12", _
        "Double", "System.Double", "13", "Decimal", "System.Decimal", "14", "Char", "System.Char", "8", "Object", "System.Object", "6", _
        "Date", "System.DateTime", "1", "SByte", "System.SByte", "0", "UShort", "System.UInt16", "0", "UInteger", "System.UInt32", "0", "ULong", "System.UInt64", "0"}

    Public ReadOnly AsString As String
    Public ReadOnly TypeKind As vsCMTypeRef
    Public ReadOnly Rank As Integer
    Public ReadOnly ElementType As HostTypeRef
    Private ReadOnly project As HostProject

    Private Sub New(ByVal written As String, ByVal kind As vsCMTypeRef, ByVal rank As Integer, ByVal element As HostTypeRef, ByVal project As HostProject)
        AsString = written
        TypeKind = kind
        Me.Rank = rank
        ElementType = element
        Me.project = project
    End Sub

    ''' <summary>
    ''' The type of a declaration: its As clause, and the array ranks written after the name.
    ''' </summary>
    Friend Shared Function create(ByVal type As TypeSyntax, ByVal nameRanks As IEnumerable(Of Integer), ByVal project As HostProject, Optional ByVal isSub As Boolean = False) As HostTypeRef
        Dim t As HostTypeRef
        If isSub Then
            t = New HostTypeRef("", vsCMTypeRef.vsCMTypeRefVoid, 0, Nothing, project)
        ElseIf type Is Nothing Then
            t = New HostTypeRef("Object", vsCMTypeRef.vsCMTypeRefObject, 0, Nothing, project)
        ElseIf TypeOf type Is ArrayTypeSyntax Then
            Dim arr As ArrayTypeSyntax = CType(type, ArrayTypeSyntax)
            t = create(arr.ElementType, Nothing, project)
            For i As Integer = arr.RankSpecifiers.Count - 1 To 0 Step -1
                t = New HostTypeRef(t.AsString & "()", vsCMTypeRef.vsCMTypeRefArray, arr.RankSpecifiers(i).Rank, t, project)
            Next
        Else
            Dim written As String = type.ToString()
            If TypeOf type Is NullableTypeSyntax Then written = CType(type, NullableTypeSyntax).ElementType.ToString()
            Dim i As Integer = Array.IndexOf(keywords, written)
            Dim kind As vsCMTypeRef = vsCMTypeRef.vsCMTypeRefCodeType
            If i >= 0 AndAlso i Mod 3 = 0 Then kind = CType(CInt(keywords(i + 2)), vsCMTypeRef)
            t = New HostTypeRef(written, kind, 0, Nothing, project)
        End If
        If Not nameRanks Is Nothing Then
            For Each r As Integer In nameRanks
                t = New HostTypeRef(t.AsString & "()", vsCMTypeRef.vsCMTypeRefArray, r, t, project)
            Next
        End If
        Return t
    End Function

    ''' <summary>
    ''' The .NET name: System types for the VB keywords, the full name of a type of the project,
    ''' else the name as written.
    ''' </summary>
    Public ReadOnly Property AsFullName() As String
        Get
            If TypeKind = vsCMTypeRef.vsCMTypeRefArray Then Return ElementType.AsFullName
            If TypeKind = vsCMTypeRef.vsCMTypeRefVoid Then Return "System.Void"
            Dim i As Integer = Array.IndexOf(keywords, AsString)
            If i >= 0 AndAlso i Mod 3 = 0 Then Return keywords(i + 1)
            Dim found As HostCodeElement = project.findType(AsString)
            If Not found Is Nothing Then Return found.FullName
            Return AsString
        End Get
    End Property
End Class

''' <summary>
''' One element of the code model: namespace, type, member or parameter.
''' </summary>
Public Class HostCodeElement
    Inherits StandIn

    Public Kind As vsCMElement
    Public Name As String
    Public Access As vsCMAccess = vsCMAccess.vsCMAccessDefault
    Public FunctionKind As vsCMFunction
    Public IsConstant As Boolean
    Public CanOverride As Boolean
    Public Type As HostTypeRef
    Public ReadOnly Members As New HostCollection
    Public ReadOnly Parameters As New HostCollection
    Public Getter As HostCodeElement
    Public Setter As HostCodeElement
    Friend baseNames As New List(Of String)
    Friend containerElement As HostCodeElement
    Friend startPt As HostPoint
    Friend endPt As HostPoint
    Friend item As HostProjectItem
    Friend rootOf As HostProject

    Public ReadOnly Property FullName() As String
        Get
            If Kind = vsCMElement.vsCMElementParameter Then Return Name
            Dim container As String = ""
            If Not containerElement Is Nothing Then
                container = containerElement.FullName
            ElseIf Not rootOf Is Nothing Then
                Return Name
            Else
                container = item.ContainingProject.rootNamespace
            End If
            If container = "" Then Return Name
            Return container & "." & Name
        End Get
    End Property

    Public ReadOnly Property Children() As HostCollection
        Get
            If Kind = vsCMElement.vsCMElementFunction Or Kind = vsCMElement.vsCMElementDelegate Then Return Parameters
            Return Members
        End Get
    End Property

    Public ReadOnly Property IsCodeType() As Boolean
        Get
            Select Case Kind
                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule, vsCMElement.vsCMElementStruct, _
                     vsCMElement.vsCMElementInterface, vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementDelegate
                    Return True
            End Select
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The containing element; for a type outside any Namespace block, the project's root
    ''' namespace.
    ''' </summary>
    Public ReadOnly Property Parent() As Object
        Get
            If Not containerElement Is Nothing Then Return containerElement
            If rootOf Is Nothing Then Return item.ContainingProject.rootNamespaceElement
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property [Namespace]() As HostCodeElement
        Get
            Dim p As Object = Parent
            While Not p Is Nothing AndAlso CType(p, HostCodeElement).Kind <> vsCMElement.vsCMElementNamespace
                p = CType(p, HostCodeElement).Parent
            End While
            Return CType(p, HostCodeElement)
        End Get
    End Property

    Public ReadOnly Property Bases() As HostCollection
        Get
            Dim result As New HostCollection
            For Each baseName As String In baseNames
                Dim found As HostCodeElement = item.ContainingProject.findType(baseName)
                If found Is Nothing Then
                    found = New HostCodeElement
                    found.Kind = Kind
                    found.Name = baseName
                    found.rootOf = item.ContainingProject
                    found.item = item
                End If
                result.Add(found)
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property StartPoint() As HostPoint
        Get
            If startPt Is Nothing Then Throw New COMException("The element has no position in the source.")
            Return startPt
        End Get
    End Property

    Public ReadOnly Property EndPoint() As HostPoint
        Get
            If endPt Is Nothing Then Throw New COMException("The element has no position in the source.")
            Return endPt
        End Get
    End Property

    Public ReadOnly Property ProjectItem() As HostProjectItem
        Get
            Return item
        End Get
    End Property

    Public ReadOnly Property DTE() As HostDTE
        Get
            Return item.ContainingProject.DTE
        End Get
    End Property

    ''' <summary>
    ''' The innermost element of the given kind whose span holds the offset, or Nothing.
    ''' </summary>
    Friend Shared Function findAt(ByVal elements As HostCollection, ByVal offset As Integer, ByVal kind As vsCMElement) As HostCodeElement
        For Each el As HostCodeElement In elements
            If el.startPt Is Nothing OrElse offset < el.startPt.offset OrElse offset > el.endPt.offset Then Continue For
            Dim inner As HostCodeElement = findAt(el.Members, offset, kind)
            If inner Is Nothing Then inner = findAt(el.Parameters, offset, kind)
            If Not inner Is Nothing Then Return inner
            If el.Kind = kind Then Return el
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The element for one statement of the syntax tree; Nothing for statements that the code
    ''' model does not list (Imports, Option, attributes of the file).
    ''' </summary>
    Friend Shared Function create(ByVal node As StatementSyntax, ByVal container As HostCodeElement, ByVal item As HostProjectItem) As HostCodeElement
        Dim el As New HostCodeElement
        el.containerElement = container
        el.item = item
        Dim project As HostProject = item.ContainingProject
        Dim modifiers As SyntaxTokenList = Nothing
        Dim params As ParameterListSyntax = Nothing
        Dim children As IEnumerable(Of StatementSyntax) = Nothing

        If TypeOf node Is NamespaceBlockSyntax Then
            Dim ns As NamespaceBlockSyntax = CType(node, NamespaceBlockSyntax)
            el.Kind = vsCMElement.vsCMElementNamespace
            el.Name = ns.NamespaceStatement.Name.ToString()
            children = ns.Members
        ElseIf TypeOf node Is TypeBlockSyntax Then
            Dim tb As TypeBlockSyntax = CType(node, TypeBlockSyntax)
            If TypeOf node Is ClassBlockSyntax Then
                el.Kind = vsCMElement.vsCMElementClass
                el.baseNames.Add("System.Object")
            ElseIf TypeOf node Is ModuleBlockSyntax Then
                el.Kind = vsCMElement.vsCMElementModule
            ElseIf TypeOf node Is StructureBlockSyntax Then
                el.Kind = vsCMElement.vsCMElementStruct
            Else
                el.Kind = vsCMElement.vsCMElementInterface
            End If
            el.Name = tb.BlockStatement.Identifier.ValueText
            modifiers = tb.BlockStatement.Modifiers
            For Each inh As InheritsStatementSyntax In tb.Inherits
                If el.Kind = vsCMElement.vsCMElementClass Then el.baseNames.Clear()
                For Each t As TypeSyntax In inh.Types
                    el.baseNames.Add(t.ToString())
                Next
            Next
            children = tb.Members
        ElseIf TypeOf node Is EnumBlockSyntax Then
            Dim eb As EnumBlockSyntax = CType(node, EnumBlockSyntax)
            el.Kind = vsCMElement.vsCMElementEnum
            el.Name = eb.EnumStatement.Identifier.ValueText
            modifiers = eb.EnumStatement.Modifiers
            children = eb.Members
        ElseIf TypeOf node Is EnumMemberDeclarationSyntax Then
            el.Kind = vsCMElement.vsCMElementVariable
            el.Name = CType(node, EnumMemberDeclarationSyntax).Identifier.ValueText
            el.IsConstant = True
            el.Type = HostTypeRef.create(Nothing, Nothing, project)
        ElseIf TypeOf node Is DelegateStatementSyntax Then
            Dim d As DelegateStatementSyntax = CType(node, DelegateStatementSyntax)
            el.Kind = vsCMElement.vsCMElementDelegate
            el.Name = d.Identifier.ValueText
            modifiers = d.Modifiers
            params = d.ParameterList
            el.Type = HostTypeRef.create(If(d.AsClause Is Nothing, Nothing, d.AsClause.Type), Nothing, project, d.SubOrFunctionKeyword.ValueText = "Sub")
        ElseIf TypeOf node Is MethodBlockSyntax OrElse TypeOf node Is MethodStatementSyntax Then
            Dim m As MethodStatementSyntax = If(TypeOf node Is MethodBlockSyntax, CType(CType(node, MethodBlockSyntax).SubOrFunctionStatement, MethodStatementSyntax), CType(node, MethodStatementSyntax))
            Dim isSub As Boolean = m.SubOrFunctionKeyword.ValueText = "Sub"
            el.Kind = vsCMElement.vsCMElementFunction
            el.Name = m.Identifier.ValueText
            el.FunctionKind = If(isSub, vsCMFunction.vsCMFunctionSub, vsCMFunction.vsCMFunctionFunction)
            modifiers = m.Modifiers
            params = m.ParameterList
            el.Type = HostTypeRef.create(If(m.AsClause Is Nothing, Nothing, m.AsClause.Type), Nothing, project, isSub)
        ElseIf TypeOf node Is ConstructorBlockSyntax Then
            Dim c As SubNewStatementSyntax = CType(node, ConstructorBlockSyntax).SubNewStatement
            el.Kind = vsCMElement.vsCMElementFunction
            el.Name = "New"
            el.FunctionKind = vsCMFunction.vsCMFunctionConstructor
            modifiers = c.Modifiers
            params = c.ParameterList
            el.Type = HostTypeRef.create(Nothing, Nothing, project, True)
        ElseIf TypeOf node Is PropertyBlockSyntax OrElse TypeOf node Is PropertyStatementSyntax Then
            Dim p As PropertyStatementSyntax = If(TypeOf node Is PropertyBlockSyntax, CType(node, PropertyBlockSyntax).PropertyStatement, CType(node, PropertyStatementSyntax))
            el.Kind = vsCMElement.vsCMElementProperty
            el.Name = p.Identifier.ValueText
            modifiers = p.Modifiers
            params = p.ParameterList
            el.Type = HostTypeRef.create(If(TypeOf p.AsClause Is SimpleAsClauseSyntax, CType(p.AsClause, SimpleAsClauseSyntax).Type, Nothing), Nothing, project)
            Dim hasGet As Boolean = Not p.Modifiers.Any(SyntaxKind.WriteOnlyKeyword)
            Dim hasSet As Boolean = Not p.Modifiers.Any(SyntaxKind.ReadOnlyKeyword)
            If TypeOf node Is PropertyBlockSyntax Then
                hasGet = False : hasSet = False
                For Each acc As AccessorBlockSyntax In CType(node, PropertyBlockSyntax).Accessors
                    If acc.Kind() = SyntaxKind.GetAccessorBlock Then el.Getter = el.accessor(acc, vsCMFunction.vsCMFunctionPropertyGet, p.ParameterList, Nothing)
                    If acc.Kind() = SyntaxKind.SetAccessorBlock Then el.Setter = el.accessor(acc, vsCMFunction.vsCMFunctionPropertySet, p.ParameterList, acc.AccessorStatement.ParameterList)
                Next
            End If
            If hasGet Then el.Getter = el.accessor(node, vsCMFunction.vsCMFunctionPropertyGet, p.ParameterList, Nothing)
            If hasSet Then el.Setter = el.accessor(node, vsCMFunction.vsCMFunctionPropertySet, p.ParameterList, Nothing)
        ElseIf TypeOf node Is EventBlockSyntax OrElse TypeOf node Is EventStatementSyntax Then
            Dim ev As EventStatementSyntax = If(TypeOf node Is EventBlockSyntax, CType(node, EventBlockSyntax).EventStatement, CType(node, EventStatementSyntax))
            el.Kind = vsCMElement.vsCMElementEventsDeclaration
            el.Name = ev.Identifier.ValueText
            modifiers = ev.Modifiers
            params = ev.ParameterList
            el.Type = HostTypeRef.create(If(ev.AsClause Is Nothing, Nothing, ev.AsClause.Type), Nothing, project, ev.AsClause Is Nothing)
        ElseIf TypeOf node Is DeclareStatementSyntax Then
            Dim d As DeclareStatementSyntax = CType(node, DeclareStatementSyntax)
            el.Kind = vsCMElement.vsCMElementDeclareDecl
            el.Name = d.Identifier.ValueText
            modifiers = d.Modifiers
            params = d.ParameterList
            el.Type = HostTypeRef.create(If(d.AsClause Is Nothing, Nothing, d.AsClause.Type), Nothing, project, d.SubOrFunctionKeyword.ValueText = "Sub")
        ElseIf TypeOf node Is FieldDeclarationSyntax Then
            ' One element for each name; the first is returned and the others are added to the
            ' container beside it.
            Dim f As FieldDeclarationSyntax = CType(node, FieldDeclarationSyntax)
            Dim first As HostCodeElement = Nothing
            For Each d As VariableDeclaratorSyntax In f.Declarators
                For Each n As ModifiedIdentifierSyntax In d.Names
                    Dim v As New HostCodeElement
                    v.containerElement = container
                    v.item = item
                    v.Kind = vsCMElement.vsCMElementVariable
                    v.Name = n.Identifier.ValueText
                    v.Access = accessOf(f.Modifiers)
                    v.IsConstant = f.Modifiers.Any(SyntaxKind.ConstKeyword)
                    Dim ranks As New List(Of Integer)
                    If Not n.ArrayBounds Is Nothing Then ranks.Add(n.ArrayBounds.Arguments.Count)
                    For Each r As ArrayRankSpecifierSyntax In n.ArrayRankSpecifiers
                        ranks.Add(r.Rank)
                    Next
                    v.Type = HostTypeRef.create(If(TypeOf d.AsClause Is SimpleAsClauseSyntax, CType(d.AsClause, SimpleAsClauseSyntax).Type, If(TypeOf d.AsClause Is AsNewClauseSyntax, CType(CType(d.AsClause, AsNewClauseSyntax).NewExpression, ObjectCreationExpressionSyntax).Type, Nothing)), ranks, project)
                    v.setSpan(node, item)
                    If first Is Nothing Then first = v Else container.Members.Add(v)
                Next
            Next
            Return first
        Else
            Return Nothing
        End If

        If modifiers.Count > 0 Then
            el.Access = accessOf(modifiers)
            el.CanOverride = modifiers.Any(SyntaxKind.OverridableKeyword) Or modifiers.Any(SyntaxKind.OverridesKeyword) Or modifiers.Any(SyntaxKind.MustOverrideKeyword)
        End If
        el.setSpan(node, item)
        If Not params Is Nothing Then el.addParameters(params)
        If Not children Is Nothing Then
            For Each child As StatementSyntax In children
                Dim c As HostCodeElement = create(child, el, item)
                If Not c Is Nothing Then el.Members.Add(c)
            Next
        End If
        Return el
    End Function

    ''' <summary>
    ''' A property's Get or Set as a function; the Set takes the property's parameters and the
    ''' value.
    ''' </summary>
    Private Function accessor(ByVal node As SyntaxNode, ByVal kind As vsCMFunction, ByVal params As ParameterListSyntax, ByVal valueParams As ParameterListSyntax) As HostCodeElement
        Dim f As New HostCodeElement
        f.containerElement = Me
        f.item = item
        f.Kind = vsCMElement.vsCMElementFunction
        f.Name = Name
        f.FunctionKind = kind
        f.Access = Access
        f.Type = Type
        f.setSpan(node, item)
        If Not params Is Nothing Then f.addParameters(params)
        If kind = vsCMFunction.vsCMFunctionPropertySet Then
            If valueParams Is Nothing OrElse valueParams.Parameters.Count = 0 Then
                Dim v As New HostCodeElement
                v.Kind = vsCMElement.vsCMElementParameter
                v.Name = "Value"
                v.Type = Type
                v.item = item
                v.containerElement = f
                f.Parameters.Add(v)
            Else
                f.addParameters(valueParams)
            End If
        End If
        Return f
    End Function

    Private Sub addParameters(ByVal list As ParameterListSyntax)
        For Each p As ParameterSyntax In list.Parameters
            Dim el As New HostCodeElement
            el.Kind = vsCMElement.vsCMElementParameter
            el.Name = p.Identifier.Identifier.ValueText
            el.containerElement = Me
            el.item = item
            Dim ranks As New List(Of Integer)
            For Each r As ArrayRankSpecifierSyntax In p.Identifier.ArrayRankSpecifiers
                ranks.Add(r.Rank)
            Next
            el.Type = HostTypeRef.create(If(p.AsClause Is Nothing, Nothing, p.AsClause.Type), ranks, item.ContainingProject)
            el.setSpan(p, item)
            Parameters.Add(el)
        Next
    End Sub

    Private Sub setSpan(ByVal node As SyntaxNode, ByVal item As HostProjectItem)
        startPt = item.Document.pointAt(node.SpanStart)
        endPt = item.Document.pointAt(node.Span.End)
    End Sub

    Private Shared Function accessOf(ByVal modifiers As SyntaxTokenList) As vsCMAccess
        Dim isFriend As Boolean = modifiers.Any(SyntaxKind.FriendKeyword)
        If modifiers.Any(SyntaxKind.ProtectedKeyword) Then Return If(isFriend, vsCMAccess.vsCMAccessProjectOrProtected, vsCMAccess.vsCMAccessProtected)
        If isFriend Then Return vsCMAccess.vsCMAccessProject
        If modifiers.Any(SyntaxKind.PublicKeyword) Then Return vsCMAccess.vsCMAccessPublic
        If modifiers.Any(SyntaxKind.PrivateKeyword) Then Return vsCMAccess.vsCMAccessPrivate
        Return vsCMAccess.vsCMAccessDefault
    End Function
End Class
