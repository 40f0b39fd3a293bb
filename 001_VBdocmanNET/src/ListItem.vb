' Holds one entry of a documentation list: a reference to a code element or to a file, plus its
' label, comment, parameter and constant text and ordering data. The entry is stored as raw text
' in mname and resolved only when read. The name getter canonizes and parses that text as a link
' and caches the wrapper it finds in targetWrapper. Most read-only properties (type, fullname,
' location, helpID, summary) then read from that wrapper. A leading double quote in the raw text
' marks a file entry, which skips link resolution. Shared helpers clone whole collections and
' return new collections sorted by label or by resolved name.
Option Strict Off
Option Explicit On
Public Class ListItem
    Private mnumber As Integer
    Public Property number() As Integer
        Get
            Return mnumber
        End Get
        Set(ByVal Value As Integer)
            mnumber = Value
        End Set
    End Property
	
    Private mfirst As String
    Public Property first() As String
        Get
            Return mfirst
        End Get
        Set(ByVal Value As String)
            mfirst = Value
        End Set
    End Property
	
    Private mlast As String
    Public Property last() As String
        Get
            Return mlast
        End Get
        Set(ByVal Value As String)
            mlast = Value
        End Set
    End Property
	
    Private mlabel As String
    Public Property label() As String
        Get
            ' When the stored label is empty and dontAutoGenerateLabelIfEmpty is off, the resolved
            ' name is returned instead. The field itself stays empty, so the label keeps following
            ' the name.
            Dim warnDead As Boolean
            Try
                If mlabel = "" Then
                    ' Reading name can resolve a link. The global dead-link warning flag is
                    ' switched off for that read and restored afterwards, so asking for a label
                    ' does not raise the warning.
                    warnDead = Globals.warnDeadLink
                    Globals.warnDeadLink = False
                    If name <> "" And Not dontAutoGenerateLabelIfEmpty Then
                        label = name
                    Else
                        label = ""
                    End If
                    Globals.warnDeadLink = warnDead
                Else
                    label = mlabel
                End If
            Catch
            End Try
        End Get
        Set(ByVal Value As String)
            mlabel = Value
        End Set
    End Property
	
    Private mdontAuto As Boolean
    ''' <summary>
    ''' When set, label stays empty instead of borrowing the name, and name skips link parsing and
    ''' returns the stored text.
    ''' </summary>
    Public Property dontAutoGenerateLabelIfEmpty() As Boolean
        Get
            Return mdontAuto
        End Get
        Set(ByVal Value As Boolean)
            mdontAuto = Value
        End Set
    End Property
	
    Private mcomment As String
    Public Property comment() As String
        Get
            Return mcomment
        End Get
        Set(ByVal Value As String)
            mcomment = Value
        End Set
    End Property
	
    Private mtargetWrapper As Wrapper
    ''' <summary>
    ''' Either branch returns the cached field. It is filled by the constructors, by callers, or as
    ''' a side effect of reading name.
    ''' </summary>
    Public Property targetWrapper() As Wrapper
        Get
            If Not mtargetWrapper Is Nothing Then
                targetWrapper = mtargetWrapper
            Else
                Dim temp As String = name
                targetWrapper = mtargetWrapper
            End If
        End Get
        Set(ByVal Value As Wrapper)
            mtargetWrapper = Value
        End Set
    End Property
	
    ''' <summary>
    ''' For a file entry, returns the raw text after the leading double quote; for every other entry
    ''' it returns "". Example: the quote followed by notes.txt gives notes.txt.
    ''' </summary>
    Public ReadOnly Property file() As String
        Get
            Try
                file = ""
                If Left(mname, 1) <> """" Then
                    file = ""
                Else
                    file = Mid(mname, 2)
                End If
            Catch
            End Try
        End Get
    End Property
	
    Private mparameter As String
    Public Property parameter() As String
        Get
            Return mparameter
        End Get
        Set(ByVal Value As String)
            mparameter = Value
        End Set
    End Property
	
    Private mconstant As String
    Public Property constant() As String
        Get
            Return mconstant
        End Get
        Set(ByVal Value As String)
            mconstant = Value
        End Set
    End Property
	
    Private mconstantValue As String
    Public Property constantValue() As String
        Get
            Return mconstantValue
        End Get
        Set(ByVal Value As String)
            mconstantValue = Value
        End Set
    End Property
	
    Public ReadOnly Property helpID() As String
        Get
            Try
                helpID = ""
                ' With no target the call fails, and the catch returns "".
                helpID = targetWrapper.helpID
            Catch
                helpID = ""
            End Try
        End Get
    End Property
	
    Private mcompiledWrapper As Wrapper
    Public Property compiledWrapper() As Wrapper
        Get
            Return mcompiledWrapper
        End Get
        Set(ByVal Value As Wrapper)
            mcompiledWrapper = Value
        End Set
    End Property
	
    Private mname As String
    Public Property name() As String
        Get
            Dim encodedLink As String
            Dim target As Wrapper
            Try
                ' This branch runs on the first read when no target is known yet. Later reads take
                ' the Else branch, because the wrapper found here is cached.
                If mtargetWrapper Is Nothing Then
                    If Left(mname, 1) <> """" Then
                        ' The raw text is normalized against the store's compiled wrapper before
                        ' it is parsed.
                        name = Link.canonizeLink(Globals.store.compiledWrapper, mname)
                        If Not dontAutoGenerateLabelIfEmpty Then
                            ' parseLink returns the display name and leaves the matched wrapper in
                            ' target. With dontAutoGenerateLabelIfEmpty set this is skipped, so
                            ' target stays Nothing and the raw text is returned below.
                            name = Link.parseLink(name, encodedLink, target)
                        End If
                        ' Caching the result here lets type, fullname, location and the other
                        ' wrapper-based properties work after the first name read.
                        targetWrapper = target
                        ' When no element matched, the raw stored text is returned rather than the
                        ' canonized form.
                        If target Is Nothing Then
                            name = mname
                            GoTo Finish
                        End If
                    Else
                        ' For a file entry the path is returned without its marker quote.
                        name = Mid(mname, 2)
                        GoTo Finish
                    End If
                Else
                    ' Once a target is known, the element's own name wins over the stored text
                    ' unless auto generation is off. Any exception leaves whatever value was
                    ' assigned so far.
                    If Not dontAutoGenerateLabelIfEmpty Then
                        name = targetWrapper.name
                    Else
                        name = mname
                    End If
                End If
            Catch
            End Try
Finish: 
        End Get
        Set(ByVal Value As String)
            mname = Value
        End Set
    End Property
	
    Public ReadOnly Property type() As String
        Get
            Try
                type = ""
                ' Dispatches on the runtime class name of the target, and the get...Type helpers
                ' produce the text. No target, an unlisted class or an error each give "".
                Select Case TypeName(targetWrapper)
                    Case "Sclass"
                        ' Forms and class-kind elements use the class text; other Sclass elements
                        ' use the module text.
                        If targetWrapper.isForm Then
                            type = getClassType()
                        Else
                            If targetWrapper.kind = EnvDTE.vsCMElement.vsCMElementClass Then
                                type = getClassType()
                            Else
                                type = getModuleType()
                            End If
                        End If
                    Case "Sevent"
                        type = getEventType()
                    Case "Sproperty"
                        type = getPropertyType()
                    Case "Svariable"
                        If CType(targetWrapper, Svariable).isProperty Then
                            type = getPropertyType()
                        Else
                            type = getVariableType()
                        End If
                    Case "Sconstant"
                        type = getConstantType()
                    Case "Smethod", "Sdeclare"
                        ' Constructors get no type text and keep "".
                        If CType(targetWrapper, Smethod).functionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
                            type = getMethodType()
                        End If
                    Case "Sdelegate"
                        type = getDelegateType()
                    Case "Senumeration"
                        type = getEnumerationType()
                    Case "Sinterface"
                        type = getInterfaceType()
                    Case "Sstructure"
                        type = getStructureType()
                    Case "Snamespace"
                        type = getNamespaceType()
                End Select
            Catch e As Exception
                type = ""
            End Try
        End Get
    End Property
	
	'full name of the wrapper
    Public ReadOnly Property fullname() As String
        Get
            Try
                fullname = ""
                ' With no target the call fails and the catch decides: a file entry reports its
                ' path, and anything else reports "".
                fullname = targetWrapper.fullName
            Catch e As Exception
                If file <> "" Then 'file item?
                    fullname = name
                Else : fullname = ""
                End If
            End Try
        End Get
    End Property
	
    Public ReadOnly Property location() As String
        Get
            Try
                location = ""
                ' Uses the same fallback as fullname: the wrapper's encoded link, the file path
                ' for a file entry, otherwise "".
                location = targetWrapper.encodedLink
            Catch e As Exception
                If file <> "" Then 'file item?
                    location = name
                Else : location = ""
                End If
            End Try
        End Get
    End Property
	
    Public ReadOnly Property toStringAsReference() As String
        Get
            ' Rebuilds the textual form of the entry by restoring the file quote and appending a
            ' non-empty label in brackets. Example: a quote followed by notes.txt with no stored
            ' label gets the label notes.txt, so the result is the quote, notes.txt, then "
            ' [notes.txt]".
            If file <> "" Then
                toStringAsReference = """" & name
            Else
                toStringAsReference = name
            End If
            If label <> "" Then
                toStringAsReference = toStringAsReference & " [" & label & "]"
            End If
        End Get
    End Property
	
    Public ReadOnly Property toStringAsInteresting() As String
        Get
            ' The resolved name, followed by a space and the comment when the comment is
            ' non-empty.
            toStringAsInteresting = name
            If comment <> "" Then
                toStringAsInteresting = toStringAsInteresting & " " & comment
            End If
        End Get
    End Property
	
    Public ReadOnly Property summary() As String
        Get
            Try
                summary = ""
                ' Items without a target, or a failing description call, give "".
                If Not targetWrapper Is Nothing Then
                    summary = targetWrapper.getDescription(Nothing)
                End If
            Catch
            End Try
        End Get
    End Property
	
    Public Sub New()
        MyBase.New()
        ' Each string field starts as "", so the many comparisons with "" elsewhere need no
        ' Nothing checks. The number starts at 1.
        mnumber = 1
        mfirst = ""
        mlast = ""
        mlabel = ""
        mdontAuto = False
        mcomment = ""
        mtargetWrapper = Nothing
        mparameter = ""
        mconstant = ""
        mconstantValue = ""
        mname = ""
    End Sub
	
    Public Sub New(ByVal target As Wrapper)
        Me.New()
        ' With the target set up front, name reads the wrapper's name instead of resolving stored
        ' text.
        targetWrapper = target
    End Sub
	
    Public Sub New(ByVal target As Wrapper, ByVal label As String)
        Me.New()
        targetWrapper = target
        ' Me is needed because the label argument shadows the property of the same name.
        Me.label = label
    End Sub
	
    Public Sub New(ByVal parameterName As String, ByVal label As String)
        Me.New()
        ' This entry has only a parameter name and label, with no target, so name stays "" unless
        ' set later.
        parameter = parameterName
        Me.label = label
    End Sub
	
	'this initializer sets up a listItem for constants
    Public Sub New(ByVal parameterName As String, ByVal constantName As String, ByVal constantValue As String, ByVal label As String)
        Me.New()
        ' No target is set; the entry carries the parameter, constant name, constant value and
        ' label as plain text.
        parameter = parameterName
        constant = constantName
        Me.constantValue = constantValue
        Me.label = label
    End Sub
	
    Public Function getClone() As ListItem
        Dim warnDead As Boolean
        warnDead = Globals.warnDeadLink
        Try
            Globals.warnDeadLink = False
            getClone = New ListItem
            getClone.targetWrapper = targetWrapper
            getClone.comment = comment
            getClone.compiledWrapper = compiledWrapper
            getClone.constant = constant
            getClone.constantValue = constantValue
            getClone.dontAutoGenerateLabelIfEmpty = dontAutoGenerateLabelIfEmpty
            getClone.first = first
            getClone.label = label
            getClone.last = last
            ' The resolved name, not the raw mname, is stored in the clone. A file entry keeps its
            ' leading quote, which name drops.
            If file <> "" Then
                getClone.name = """" & name
            Else
                getClone.name = name
            End If
            getClone.number = number
            getClone.parameter = parameter
            Globals.warnDeadLink = warnDead
        Catch e As Exception
            Globals.warnDeadLink = warnDead
        End Try
    End Function
	
    Public Shared Function cloneListItems(ByVal col As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        Dim item As ListItem
        ' Returns copies in the original order. An error stops the loop, and the copies made so
        ' far are returned.
        Try
            cloneListItems = New Microsoft.VisualBasic.Collection
            For Each item In col
                cloneListItems.Add(item.getClone)
            Next item
        Catch e As Exception
        End Try
    End Function
	
    Public Shared Function sortCollection(ByVal items As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        Dim itemArray() As ListItem
        Dim length As Integer
        Dim index As Integer
        ' Copies the 1-based Collection into a 0-based array, sorts it by label, and adds the same
        ' item objects to a new collection, leaving the input collection unchanged. Empty input
        ' returns an empty collection. Array.Sort does not keep the original order of items with
        ' equal labels.
        sortCollection = New Microsoft.VisualBasic.Collection
        Try
            length = items.Count
            If length = 0 Then GoTo Finish
            ReDim itemArray(length - 1)
            For index = 0 To length - 1
                ' Collection indexes start at 1, hence index + 1.
                itemArray(index) = items.Item(index + 1)
            Next index
            Array.Sort(itemArray, New ListItemComparer)
            For index = 0 To length - 1
                sortCollection.Add(itemArray(index))
            Next
        Catch e As Exception
        End Try
Finish: 
    End Function
	
    Public Shared Function sortCollectionByName(ByVal items As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        Dim itemArray() As ListItem
        Dim length As Integer
        Dim index As Integer
        ' Same steps as sortCollection, but keyed on the resolved name. Reading name during the
        ' sort can resolve links and cache a target on each item, and the dead-link flag is not
        ' silenced here.
        sortCollectionByName = New Microsoft.VisualBasic.Collection
        Try
            length = items.Count
            If length = 0 Then GoTo Finish
            ReDim itemArray(length - 1)
            For index = 0 To length - 1
                itemArray(index) = items.Item(index + 1)
            Next index
            Array.Sort(itemArray, New ListItemNameComparer)
            For index = 0 To length - 1
                sortCollectionByName.Add(itemArray(index))
            Next
        Catch e As Exception
        End Try
Finish: 
    End Function
	
    Public Class ListItemComparer
		Implements System.Collections.IComparer
        Public Overloads Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim item1 As ListItem
            Dim item2 As ListItem
            Try
                ' If either cast fails, 0 is returned and the pair is treated as equal.
                Compare = 0
                item1 = CType(a, ListItem)
                item2 = CType(b, ListItem)
                ' StrComp without a compare argument compares in binary mode, so case matters:
                ' Zeta sorts before alpha.
                Compare = StrComp(item1.label, item2.label)
            Catch e As Exception
            End Try
        End Function
    End Class
	
    Public Class ListItemNameComparer
		Implements System.Collections.IComparer
        Public Overloads Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim item1 As ListItem
            Dim item2 As ListItem
            Try
                Compare = 0
                item1 = CType(a, ListItem)
                item2 = CType(b, ListItem)
                ' Uses binary StrComp on the resolved names; a failed cast gives 0, as in
                ' ListItemComparer.
                Compare = StrComp(item1.name, item2.name)
            Catch e As Exception
            End Try
        End Function
    End Class
End Class
