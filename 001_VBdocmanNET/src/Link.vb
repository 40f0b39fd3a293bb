' Converts between wrappers and the link strings that refer to them. getWrapperFromLink strips a
' link's type prefix, then tries an exact unique-id lookup in store.all, then relative,
' namespace-qualified and name-based searches, logging warnings along the way. parseLink and
' canonizeLink build on it. The encode functions build identifier-safe strings, and
' coerceToClassOrInterfaceFullName maps VB type keywords to System names or searches a lazily
' built list of classes and interfaces. Caught errors yield the input link, Nothing or a partial
' string instead of an exception.
Option Strict Off

Imports System
Imports EnvDTE

Public Class Link

    Public Shared Function getXMLLinkFromWrapper(ByVal wrapper As Wrapper) As String
        'Gets the encoded XML link to member.
        'The encoded link is by changin backslash in parameters (if any) by "%5C" to avoid backslash in XML member name
        Dim link As String
        ' For example, linkType "M:" and uniqueId "Ns.C.F(String)" give "M:Ns.C.F(String)".
        ' Everything from the first "(" onward is then replaced by getXMLParamList. A link without
        ' parentheses is returned as concatenated.
        link = wrapper.linkType & wrapper.uniqueId

        Dim i As Integer
        i = InStr(link, "(")
        If i > 0 Then
            link = Left(link, i - 1)
            link = link & wrapper.getXMLParamList
        End If
        Return link
    End Function

    Public Shared Function getLinkFromWrapper(ByVal wrapper As Wrapper) As String
        'Gets the link to member
        Dim link As String
        ' Unlike getXMLLinkFromWrapper, no type prefix is added and the parameters stay as they
        ' are in uniqueId.
        link = wrapper.uniqueId
        Return link
    End Function

    Public Shared Function encodeLinkCharacters(ByVal link As String) As String
        Dim i As Integer
        Dim c, r As String
        ' ASCII letters and digits pass through unchanged. Every other character becomes "_" plus
        ' its UTF-16 code as four uppercase hex digits, so "a.b" becomes "a_002Eb". For an empty
        ' link the loop never runs and r stays Nothing.
        For i = 1 To Len(link)
            c = Mid(link, i, 1)
            Select Case c
                Case "a" To "z"
                Case "A" To "Z"
                Case "0" To "9"
                Case Else
                    c = "_" & Format(AscW(c), "X4")
            End Select
            r = r & c
        Next
        Return r
    End Function


    Public Shared Function encodeLink(ByVal wrapper As Wrapper) As String
        Dim s As String
        Dim h As String
        Try
            ' "X16" pads to 16 uppercase hex digits, so numericId 255 gives
            ' "topic_00000000000000FF". If reading or formatting numericId throws, only "topic_"
            ' is returned.
            s = "topic_"
            'buils numeric ID to gas uniqe XML ID
            h = Format(wrapper.numericId, "X16")
            s = s & h
        Catch ex As Exception

        End Try
        Return s
    End Function

    ''' <summary>
    ''' A link starting with a double quote is literal text: parent gets everything after that
    ''' quote, and the link comes back unchanged. Any other link is resolved against
    ''' store.compiledWrapper. On success, wrapper is the target, parent is its parentName and the
    ''' name is returned. Otherwise parent is empty and the link itself is returned.
    ''' </summary>
    Public Shared Function parseLink(ByVal link As String, ByRef parent As String, ByRef wrapper As Wrapper) As String
        'In the link self specified an product name/class/type/member name is given.
        'The product is can be with none or more namespaces separated by "." and atribute atatched to member if this one was overloaded
        'The type is specified by atatching "T:", "P:", "F:" or "M:" before Product namespace.class.member specification
        'Paraneters have to be comas separated if specified inside brackets.
        'For constructros member name has to be "#Ctor"
        Dim result As String
        Try
            result = link
            parent = ""
            If Left(link, 1) = """" Then
                parent = Mid(link, 2)

            Else
                wrapper = getWrapperFromLink(store.compiledWrapper, link)
                If wrapper Is Nothing Then
                    parent = ""
                Else
                    parent = wrapper.parentName
                    result = wrapper.name
                End If
            End If
        Catch
            parent = ""
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the resolved target's uniqueId, so prefixed, relative and namespace-relative forms
    ''' of one member collapse to the same string. Quoted, dead and unresolved links come back
    ''' unchanged.
    ''' </summary>
    Public Shared Function canonizeLink(ByVal wrapper As Wrapper, ByVal link As String) As String
        Dim result As String
        Try
            Dim target As Wrapper = getWrapperFromLink(wrapper, link)
            If target Is Nothing Then
                result = link
            Else
                result = getLinkFromWrapper(target)
            End If
        Catch
            result = link
        End Try
        Return result
    End Function

    ''' <summary>
    ''' wrapper is the member that contains the link. It supplies parentName and namespace for
    ''' relative forms, and its uniqueId appears in log messages. The result is Nothing for quoted,
    ''' dead or unresolved links.
    ''' </summary>
    Public Shared Function getWrapperFromLink(ByVal wrapper As Wrapper, ByVal link As String) As Wrapper
        Dim strLink As String
        Dim strPrefix As String
        Dim res As Wrapper
        Dim unresolved As Boolean = False

        Try
            If Left(link, 1) = """" Then
                Return Nothing
            End If
            strPrefix = Left(link, 2)
            strLink = link

            ' The six recognized prefixes are stripped. "!:" marks a known dead link and is logged
            ' without checking warnDeadLink. Any other start counts as unprefixed, so strPrefix is
            ' cleared and the whole link becomes the key.
            Select Case strPrefix
                Case "N:", "T:", "P:", "F:", "M:", "E:"
                    strLink = Mid(link, 3)
                Case "!:"
                    addToLog("Warning: The dead link '" & link & "' was found in '" & wrapper.uniqueId & "' member.")
                    Return Nothing
                Case Else
                    strPrefix = ""
            End Select

            '--------------------------------------------------
            'tries to find member witj such uniqueID
            Try
                ' The indexed lookup throws when the key is absent, and that exception is the
                ' not-found signal. Every fallback below runs only inside this Catch, so an exact
                ' unique-id match returns at once and skips the prefix check.
                res = store.all(strLink)
            Catch verr As Exception

                unresolved = True

                ' For example, ".Foo" inside a member whose parentName is "Ns.C" is retried as
                ' "Ns.C.Foo".
                If Left(strLink, 1) = "." Then
                    'relative link to the current parent.
                    strLink = wrapper.parentName & strLink
                    Try
                        res = store.all(strLink)
                        unresolved = False
                    Catch
                        unresolved = True
                    End Try

                ElseIf InStr(strLink, ".") = 0 Then
                    ' A bare name is accepted only as a type. It is qualified with the containing
                    ' member's namespace and matched against store.classes, so "T:Foo" in
                    ' namespace Ns looks for the class "Ns.Foo".
                    Select Case strPrefix
                        Case "T:", ""
                            'Nomential identifires are not considered in this
                            'kind of links. Only links to defined classes and interfaces
                            'are put to See Also section
                            res = getClassWithFullName(wrapper.namespac.FullName & "." & strLink)
                            If Not res Is Nothing Then unresolved = False
                        Case Else
                            'Relative link is not allowed to type with no perent namespace specified.
                            addToLog("Warning: The link '" & link & "' in '" & wrapper.uniqueId & "' member has wrong syntax. Reference type in this case can be only 'T:'.")
                            Return Nothing
                    End Select

                Else
                    ' A dotted name is retried under the containing namespace, so "C.Foo" from
                    ' namespace Ns becomes "Ns.C.Foo". A throw here leaves unresolved set.
                    Try
                        'Try to resolve type related link
                        res = store.all(wrapper.namespac.FullName & "." & strLink)
                        If Not res Is Nothing Then unresolved = False
                    Catch
                    End Try
                End If

                ' This last fallback applies only to links without a parameter list and searches
                ' by fullName. An unprefixed link tries methods before properties, while prefixes
                ' such as T: or F: get no search here.
                If unresolved Then
                    'try to find methods without type prefix.
                    'check if type is not explicitly specified -
                    'assumes that the prreper type is method
                    If InStr(strLink, "(") = 0 Then
                        Select Case strPrefix
                            Case ""
                                res = getMethodWithFullName(strLink)
                                If res Is Nothing Then
                                    res = getPropertyWithFullName(strLink)
                                End If
                                If Not res Is Nothing Then unresolved = False
                            Case "M:"
                                res = getMethodWithFullName(strLink)
                                If Not res Is Nothing Then unresolved = False
                            Case "P:"
                                res = getPropertyWithFullName(strLink)
                                If Not res Is Nothing Then unresolved = False
                        End Select
                    End If
                End If

                If unresolved Then
                    ' Unlike the "!:" case, this warning depends on warnDeadLink, but Nothing is
                    ' returned either way.
                    If warnDeadLink Then
                        addToLog("Warning: The dead link '" & link & "' was found in '" & wrapper.uniqueId & "' member.")
                    End If
                    Return Nothing
                End If

                ' A prefix that disagrees with the found member's linkType is only logged, and the
                ' member is still returned.
                If strPrefix <> "" And Not res Is Nothing Then
                    If res.linkType <> strPrefix Then
                        addToLog("Warning: Incorrect link type '" & strPrefix & "' in '" & link & "' specified in '" & wrapper.uniqueId & "' member. " & res.linkType & " was found instead.")
                    End If
                End If
            End Try
        Catch
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Returns the first member whose fullName matches exactly, or Nothing. The three private
    ''' functions below repeat this scan over store.classes, store.methods and store.properties.
    ''' </summary>
    Public Shared Function getMemberWithFullName(ByVal fullName As String) As Wrapper
        Dim found As Wrapper = Nothing
        For Each aWrapper As Wrapper In store.all
            If aWrapper.fullName = fullName Then
                found = aWrapper
                Exit For
            End If
        Next
        Return found
    End Function

    Private Shared Function getClassWithFullName(ByVal fullName As String) As Wrapper
        Dim found As Wrapper = Nothing
        For Each aWrapper As Wrapper In store.classes
            If aWrapper.fullName = fullName Then
                found = aWrapper
                Exit For
            End If
        Next
        Return found
    End Function

    Private Shared Function getMethodWithFullName(ByVal fullName As String) As Wrapper
        Dim found As Wrapper = Nothing
        For Each aWrapper As Wrapper In store.methods
            If aWrapper.fullName = fullName Then
                found = aWrapper
                Exit For
            End If
        Next
        Return found
    End Function

    Private Shared Function getPropertyWithFullName(ByVal fullName As String) As Wrapper
        Dim found As Wrapper = Nothing
        For Each aWrapper As Wrapper In store.properties
            If aWrapper.fullName = fullName Then
                found = aWrapper
                Exit For
            End If
        Next
        Return found
    End Function

    Public Shared Function coerceToClassOrInterfaceFullName(ByVal link As String, ByVal VBinstance As DTE) As String
        'Coerces fullname of Module, class or interface to fullname of class or interface.
        'For example, returns interface declaring member overridden in a type specified by link
        coerceToClassOrInterfaceFullName = link
        Try
            Dim found As Wrapper
            ' VB type keywords are answered directly, so "Integer" gives "System.Int32", and Exit
            ' Try skips the lookup below.
            Select Case link
                Case "Object"
                    coerceToClassOrInterfaceFullName = "System.Object"
                    Exit Try
                Case "Byte"
                    coerceToClassOrInterfaceFullName = "System.Byte"
                    Exit Try
                Case "Short"
                    coerceToClassOrInterfaceFullName = "System.Int16"
                    Exit Try
                Case "Integer"
                    coerceToClassOrInterfaceFullName = "System.Int32"
                    Exit Try
                Case "Long"
                    coerceToClassOrInterfaceFullName = "System.Int64"
                    Exit Try
                Case "Single"
                    coerceToClassOrInterfaceFullName = "System.Single"
                    Exit Try
                Case "Double"
                    coerceToClassOrInterfaceFullName = "System.Double"
                    Exit Try
                Case "Boolean"
                    coerceToClassOrInterfaceFullName = "System.Boolean"
                    Exit Try
                Case "Char"
                    coerceToClassOrInterfaceFullName = "System.Char"
                    Exit Try
                Case "Decimal"
                    coerceToClassOrInterfaceFullName = "System.Decimal"
                    Exit Try
                Case "String"
                    coerceToClassOrInterfaceFullName = "System.String"
                    Exit Try
            End Select

            ' The list of classes and interfaces is built here only while it is Nothing, so the
            ' first call that reaches this point fills it and later calls reuse it.
            If allClassesAndInterfaces Is Nothing Then
                allClassesAndInterfaces = CodeStore.getAllClassesAndInterfaces(VBinstance)
            End If
            found = Wrapper.getWrapperFromCollectionByLink(link, allClassesAndInterfaces)
            ' If nothing is found or an exception occurs, the function returns link as passed,
            ' because the return value was set to it at the start.
            If Not found Is Nothing Then coerceToClassOrInterfaceFullName = found.fullName
        Catch
        End Try
    End Function

End Class
