Option Strict Off
Option Explicit On 
Imports System.Xml
Imports System.IO
Imports EnvDTE
Imports VSLangProj

''' <summary>
''' Values read from member are cached on first access and not refreshed by this class; only the
''' start point is replaced after a comment is inserted. Wrap the element again after the code
''' changes.
''' </summary>
Public Class Wrapper
	'super-type for all wrapper objects
	
	' The wrappers provide access to information and operations that can be
	' computed from the code elements.
	
	' This class is the super-class of Sclass, Smethod, Sproperty, Sconstant,
	' Svariable, Sevent, Sattribute, Snamespace,...
	
	' *************************************************************************
	'  Code for caching results
	' *************************************************************************
	
	' We memorize the results of some functions to avoid unnecessary
	' reiteration of searches in the source code file.
	' This technique is based on the last-then-current technique.
	
	' The current result is memorized along with the key-parameters.
	' Before a new computation the last memorized key-parameters are
	' compared with the new parameters.
	' If the keys are identical the result is taken from the cache and no new
	' computation is performed. If the the keys are different a new computation
	' is performed and the cache is updated with the new key and result.
	
	' Take a look at the getDescription() function (inside the Wrapper class).
	
	' A virtual function (in a Sub-Wrapper class) has to be cached if and only
	' if it satisfies the two conditions:
	' 1. The return variable is the base for the comparisons.
	' 	 For instance, the comment string is the base for the cache of the
	' 	 getDescription() function.
	' 2. The function may be invoked many times for the current wrapper.
	
	' If one of the preceeding conditions is not verified, the caching
	' is not necessary.
	
	Friend cachedDescription As String = Nothing
	Friend cachedParams As Collection = Nothing
	Friend cachedAppliesList As Collection = Nothing
	Friend cachedPropsList As Collection = Nothing
	Friend cachedMethodsList As Collection = Nothing
	Friend cachedEventsList As Collection = Nothing
	Friend cachedConstructorsList As Collection = Nothing
	Friend cachedStructuresList As Collection = Nothing
	Friend cachedInterfacesList As Collection = Nothing
	Friend cachedDelegatesList As Collection = Nothing
	Friend cachedEnumsList As Collection = Nothing
	Friend cachedFormsList As Collection = Nothing
	Friend cachedClassesList As Collection = Nothing
	Friend cachedModulesList As Collection = Nothing
	Friend cachedVariablesList As Collection = Nothing
	Friend cachedConstantsList As Collection = Nothing
	Friend cachedSuperClassesList As Collection = Nothing
	Friend cachedSubClassesList As Collection = Nothing
	Friend cachedOverloadedList As Collection = Nothing
	Friend cachedNamespacesList As Collection = Nothing
	Private cachedKind As vsCMElement = CType(0, vsCMElement)
	Private cachedDTE As EnvDTE.DTE = Nothing
	Private cachedName As String = Nothing
	Private cachedFullName As String = Nothing
	Private mchildrenWrappers As Collection = New Collection
	Private cachedhasCorrectMember As Integer = 0
	Private cachedStartPoint As EditPoint = Nothing
	Private cachedEndPoint As EditPoint = Nothing
	Private cachedEncodedLink As String = Nothing
	Private cachedParentName As String = Nothing
	
	' Wrapper's constructors set default name and members values.
	' The real values are assigned by the wrapper creation function (wrapMember
	' and getWrapperAt)
	
	Public ReadOnly Property kind() As vsCMElement
		' returns the member's kind
		
		Get            
			' 0 means not read yet.
			If cachedKind = 0 Then
				cachedKind = member.Kind
			End If
			Return cachedKind
		End Get
	End Property
	
	Public ReadOnly Property DTE() As EnvDTE.DTE
		' returns the EnvDTE.DTE instance
		
		Get            
			If cachedDTE Is Nothing Then
				cachedDTE = member.DTE
			End If
			Return cachedDTE
		End Get
	End Property
	
	Public ReadOnly Property name() As String
		' returns the member's name
		
		Get            
			If cachedName Is Nothing Then
				cachedName = member.Name
			End If
			Return cachedName
		End Get
	End Property
	
	Public ReadOnly Property fullName() As String
		' returns the member's full name ("namespaces.class.myMember")
		
		Get            
			If cachedFullName Is Nothing Then
				cachedFullName = member.FullName
			End If
			Return cachedFullName
		End Get
	End Property
	
	Public ReadOnly Property numericId() As Long
		' number used in page's substitutions. Guarantee unique ID in a VB instance
		
		Get
			Dim id As Object
			Try
				id = wrapperNamesToIds(uniqueId)
				If id Is Nothing Then
					' A new id is the map's count before the add, so ids run 0, 1, 2 in order of
					' first request. Both maps are updated so either direction can be looked up.
					id = wrapperNamesToIds.Count
					Dim newkey As Object = uniqueId
					wrapperNamesToIds.Add(newkey, id)
					IdsTowrapperNames.Add(id, newkey)
				End If
			Catch ex As Exception
				
			End Try
			' If the lookup throws, id stays Nothing and the result is 0.
			Return CType(id, Long)
		End Get
	End Property
	
	Public ReadOnly Property type() As String
		' returns the name of the member's type
		
		'  Although WrapMember() selects the right subclass of Wrapper,
		' it is possible that the member is compiled as another type.
		' A variable usually is a variable, but it can be a property
		' A class is a form is a class is a module.
		
		Get
			Try
				type = ""
				' The switch is on the runtime class name. A subclass not listed here yields "".
				Select Case TypeName(Me)
					Case "Sclass"
						' A form is reported with the class type whatever its kind.
						If isForm = True Then
							type = getClassType
						Else
							If kind = vsCMElement.vsCMElementClass Then
								type = getClassType
							Else
								type = getModuleType
							End If
						End If
					Case "Sevent"
						type = getEventType
					Case "Sproperty"
						type = getPropertyType
					Case "Svariable"
						If CType(Me, Svariable).isProperty Then
							type = getPropertyType
						Else
							type = getVariableType
						End If
					Case "Sconstant"
						type = getConstantType
					Case "Smethod", "Sdeclare"
						' A constructor yields "".
						If CType(Me, Smethod).functionKind = vsCMFunction.vsCMFunctionConstructor Then
							'a constructor has no type
						Else
							type = getMethodType
						End If
					Case "Sdelegate"
						type = getDelegateType
					Case "Senumeration"
						type = getEnumerationType
					Case "Sinterface"
						type = getInterfaceType
					Case "Sstructure"
						type = getStructureType
					Case "Snamespace"
						type = getNamespaceType
				End Select
			Catch ex As Exception
				type = ""
			End Try
		End Get
	End Property
	
	Public Property childrenWrappers() As Collection
		Get
			childrenWrappers = mchildrenWrappers
		End Get
		Set(ByVal Value As Collection)
			mchildrenWrappers = Value
		End Set
	End Property
	
	Public Overridable ReadOnly Property superClassWrapper() As Wrapper
		' returns the direct ancestor of the current wrapper class (as a Wrapper)
		Get
			' Default implementation for a wrapper element that has not a super element(e.g. a constant, a namespace,...)
			superClassWrapper = Nothing
		End Get
	End Property
	
	Public Overridable ReadOnly Property hasCorrectMember() As Boolean
		' Is the wrapped member really at the startPoint?
		' When "member" refer to the member that enclose the element creation
		' point(position) this function returns True.
		
		' cachedhasCorrectMember:
		' 0=NOT-TESTED-YET 1=YES, -1=NO
		
		Get
			Dim res As Boolean
			If cachedhasCorrectMember = 0 Then
				' This compares against the code element's current start point, not a cached one.
				res = startPoint.EqualTo(member.StartPoint.CreateEditPoint)
				If res Then
					cachedhasCorrectMember = 1
				Else
					cachedhasCorrectMember = -1
				End If
			ElseIf cachedhasCorrectMember = 1 Then
				res = True
			Else
				'  cachedhasCorrectMember = -1
				res = False
			End If
			Return res
		End Get
	End Property
	
	Public Overridable Property startPoint() As EditPoint
		Get
			Try
				If cachedStartPoint Is Nothing Then
					cachedStartPoint = member.StartPoint().CreateEditPoint
				End If
				' A new edit point is returned each time, so callers can move it without shifting
				' the cache.
				Return cachedStartPoint.CreateEditPoint
			Catch ex As Exception
			End Try
		End Get
		Set(ByVal Value As EditPoint)
		End Set
	End Property
	
	Public Overridable Property endPoint() As EditPoint
		' Last-then-current caching of the end point
		
		Get
			Try
				If cachedEndPoint Is Nothing Then
					cachedEndPoint = member.EndPoint().CreateEditPoint
				End If
				Return cachedEndPoint.CreateEditPoint
			Catch ex As Exception
			End Try
		End Get
		Set(ByVal Value As EditPoint)
		End Set
	End Property
	
	Public Overridable ReadOnly Property encodedLink() As String
		' returns a string that can be uses as link in web pages 
		
		Get
			Try
				If cachedEncodedLink Is Nothing Then
					' The first read returns the computed link and stores it; later reads return
					' the stored one.
					encodedLink = Link.encodeLink(Me)
					cachedEncodedLink = encodedLink
				Else
					Return cachedEncodedLink
				End If
			Catch ex As Exception
			End Try
		End Get
	End Property
	
	Public Overridable ReadOnly Property linkType() As String
		
		' force the link to start as a Type link: when the method in the same class is
		' called without the "class." prefix, a wrong link is viewed in the Help tab,
		' but the link to the intended site (the class) is given.
		
		Get
			linkType = "T:"
		End Get
	End Property
	
	Public Overridable ReadOnly Property uniqueId() As String
		Get            
			Try
				uniqueId = fullName
			Catch ex As Exception
			End Try
		End Get
	End Property
	
	' Returns the name of the enclosing container (for the subclass(method,...) 
	' returns the "fullName" property of the ancestor(superClass).
	Public Overridable ReadOnly Property parentName() As String
		Get            
			Dim res As String
			If cachedParentName Is Nothing Then
				res = ""
				Try
					Dim n As Integer
					' Example: "NS.Cls.Foo" gives "NS.Cls". Without a dot, Left gets -1 and
					' throws; the "" result is then not cached and is recomputed on each read.
					n = InStrRev(fullName, ".")
					res = Left(fullName, n - 1)
					cachedParentName = res
				Catch ex As Exception
					
				End Try
			Else
				res = cachedParentName
			End If
			Return res
		End Get
	End Property
	
	Private mvarneedsModule As Boolean
	Public Property needsModule() As Boolean
		Get            
			needsModule = mvarneedsModule
		End Get
		Set(ByVal Value As Boolean)
			mvarneedsModule = Value
		End Set
	End Property
	
	Private mvarmember As EnvDTE.CodeElement
	Public Property member() As EnvDTE.CodeElement
		' the wrapped code element
		
		Get            
			member = mvarmember
		End Get
		Set(ByVal Value As EnvDTE.CodeElement)
			mvarmember = Value
		End Set
	End Property
	
	Private mvarcomment As Collection = New Collection
	Public Property comment() As Collection ' Here mvar is not a CodeElement but a Collection
		' the lines contained in the collection represents the original comment lines
		' Empty if no comment present
		
		Get            
			comment = mvarcomment
		End Get
		Set(ByVal Value As Collection)
			mvarcomment = Value
		End Set
	End Property
	
	Private mvarhadComment As Boolean = False
	Public Property hadComment() As Boolean
		Get            
			hadComment = mvarhadComment
		End Get
		Set(ByVal Value As Boolean)
			mvarhadComment = Value
		End Set
	End Property
	
	Private mvarcmo As EnvDTE.CodeElement
	Public Property cmo() As EnvDTE.CodeElement
		' the enclosing element (class, module, namespace)
		Get            
			cmo = mvarcmo
		End Get
		Set(ByVal Value As EnvDTE.CodeElement)
			mvarcmo = Value
		End Set
	End Property
	
	Private mvarhelpID As String = "100"
	Public Property helpID() As String
		
		' the helpID is used in retrieving the webpage that contains an element's
		' documentation.
		
		Get            
			helpID = mvarhelpID
		End Get
		Set(ByVal Value As String)
			mvarhelpID = Value
		End Set
	End Property
	
	Private mvarcommentType As Globals.commentStyle
	Friend Property commentType() As Globals.commentStyle
		' Prefix of the comment lines (' or ''')
		Get            
			commentType = mvarcommentType
		End Get
		Set(ByVal Value As Globals.commentStyle)
			mvarcommentType = Value
		End Set
	End Property
	
	Public Overridable ReadOnly Property namespac() As EnvDTE.CodeNamespace
		Get
			' returns the parent namespace of the function
			'default returned value for a non-subclass wrapper
			namespac = Nothing
		End Get
	End Property
	
	Public Overridable ReadOnly Property accessibility() As EnvDTE.vsCMAccess
		' returns the effective accessibility value (not the default!)
		Get
			'default returned value for a non-subclass wrapper
			accessibility = getDefaultAccessibility()
		End Get
	End Property
	
	Private mvarflag As Integer
	Public Property flag() As Integer
		' can be used to mark some wrapper for further use
		Get            
			flag = mvarflag
		End Get
		Set(ByVal Value As Integer)
			mvarflag = Value
		End Set
	End Property
	
	
	' GROUP: Functions for querying the member state
	
	Friend Function getDescription(Optional ByVal cp As CommentParser = Nothing) As String
		' Consistent way to obtain the comment's description from the member
		' The description is the string of text before the first formatting tag.
		' Do NOT include meta information.
		
		' Last-then-current caching:
		' If the comment do not changes the description result is the same!
		
		Try
			' Once set, even to "", the cached value is returned and cp is ignored. The cache must
			' be set back to Nothing when the comment changes.
			If Not (cachedDescription Is Nothing) Then
				'CACHED: the comment is the same as the previous time, so
				' the description result is the same previously obtained
				getDescription = cachedDescription
				Exit Function
			End If
			getDescription = ""
			' CACHING BLOCK 1
			If cp Is Nothing Then
				' Without cp, a parser for the current comment style parses this wrapper's
				' comment. A caller passing cp decides what is parsed.
				cp = getCommentParser()
				cp.comment = comment
				cp.parsedWrapper = Me
			End If
			getDescription = cp.getDescription
			If getDescription Is Nothing Then
				' Empty description
				getDescription = ""
			End If
			' An empty description is cached as "". A failure is not cached.
			cachedDescription = getDescription
			' End CACHING BLOCK 1
		Catch ex As Exception
			getDescription = ""
		End Try
	End Function
	
	Friend Function getParamsFromComment(Optional ByVal cp As CommentParser = Nothing) As Collection
		' Return a  collection of ListItems. Each item contains a
		' parameter name and its specification's string
		
		' Consistent way to obtain parameters' collection
		
		Try
			' Same caching rule as getDescription; an empty list is cached as an empty Collection.
			If Not (cachedParams Is Nothing) Then
				'CACHED: the comment is the same as the previous time, so
				' the function result is the same previously obtained
				getParamsFromComment = cachedParams
				Exit Function
			End If
			getParamsFromComment = New Collection
			' CACHING BLOCK 1
			If cp Is Nothing Then
				cp = getCommentParser()
				cp.comment = comment
				cp.parsedWrapper = Me
			End If
			getParamsFromComment = cp.getParamList
			If getParamsFromComment Is Nothing Then
				'No parameters: no parsing
				getParamsFromComment = New Collection
			End If
			cachedParams = getParamsFromComment
			' END CACHING BLOCK 1
		Catch ex As Exception
			getParamsFromComment = New Collection
		End Try
		
	End Function
	
	' *************************************************************************
	' Functions for the comments
	' *************************************************************************
	
	Friend Function getCommentParser() As CommentParser
		' The right commentParser type is chosen base on the comment's style
		
		If commentType = Globals.commentStyle.xmlComment Then
			getCommentParser = New XmlCommentParser
		Else
			getCommentParser = New VBdocmanCommentParser
		End If
		getCommentParser.comment = comment
		getCommentParser.parsedWrapper = Me
		
	End Function
	
	''' <summary>
	''' Side effect: comment is replaced, either by a generated skeleton (only when comNonCommented)
	''' or by its own lines with the comment prefixes removed.
	''' </summary>
	Public Function hasLegalComment() As Boolean
		
		' comment can be legal if
		' the comment exists and is legal, or
		' a new comment is generated when a non commented member is found
		If hadComment = False Then
			'no user comment
			If comNonCommented Then
				' generate the comment
				comment = generateComment()
				hasLegalComment = True
			Else
				hasLegalComment = False
			End If
		Else
			comment = VBdocmanNET.Comment.uncommentLines(comment, commentType)
			hasLegalComment = True
		End If
	End Function
	
	Public Overridable Function getInheritedComment() As Collection
		' Default: no inherited comment
		getInheritedComment = New Collection
	End Function
	
	Public Shared Sub addComment(ByVal vbinstance As EnvDTE.DTE)
		' Add a generated comment to the element at the caret position
		
		Dim ts As TextSelection
		ts = CType(vbinstance.ActiveDocument.Selection, TextSelection)
		Dim ep As EditPoint
		ep = ts.ActivePoint.CreateEditPoint
		
		Dim wrp As Wrapper
		
		' Reset so that class and interface lookups made while generating the comment are rebuilt
		' from the current code.
		allClassesAndInterfaces = Nothing
		wrp = getWrapperAt(ep)
		' Outside every code element there is nothing to comment.
		If Not wrp Is Nothing Then wrp.addComment()
	End Sub
	
	Public Sub addComment()
		addComment(generateComment)
		
	End Sub
	
	Public Sub addComment(ByVal commentLines As Collection)
		' Add the given comment at the startPoint of the member.
		Dim commentstr As String
		Dim line As String
		Dim k As Integer
		Dim ts As TextSelection
		Dim epStart As EditPoint
		Dim epStartNew As EditPoint
		Dim epEndOfComment As EditPoint
		Dim epCaret As EditPoint
		Try
			' VBdocman blocks start with a "'**" line that is not part of commentLines, so k
			' starts at 1 to count it.
			If commentStyleProduce = Globals.commentStyle.vbdocmanComment Then
				commentstr = "'**" & vbCrLf ' required first line
				k = 1
			Else
				commentstr = ""
				k = 0
			End If
			
			For	Each line In commentLines
				If commentStyleProduce = Globals.commentStyle.vbdocmanComment Then
					line = "'" & line
				Else
					line = xmlCommentLinePrefix & line
				End If
				commentstr = commentstr & line & vbCrLf
				k = k + 1
			Next 
			
			' Set the ep at the top of the inserted comment
			epStart = startPoint.CreateEditPoint()
			epStart.MoveToAbsoluteOffset(startPoint.AbsoluteCharOffset)
			
			epStartNew = startPoint.CreateEditPoint()
			' Text was inserted before the member, so an offset cached earlier would now point
			' into the comment. The start point cache is replaced so getSourceCode and
			' hasCorrectMember use the shifted position.
			epStartNew.Insert(commentstr)
			
			' after inserting some text before it, the old startPoint is no
			' more valid
			cachedStartPoint = epStartNew
			
			' Set the ep at the bottom of the inserted comment's block
			epEndOfComment = epStart.CreateEditPoint()
			epEndOfComment.MoveToAbsoluteOffset(epStart.AbsoluteCharOffset)
			' k counts every inserted line, including the "'**" header. So epStart.Line + k is the
			' first line after the inserted block, and SmartFormat covers just the comment.
			' Example: a VBdocman skeleton of three lines gives k = 4.
			epEndOfComment.MoveToLineAndOffset(epEndOfComment.Line + k, 1)
			
			' smartFormat permits the "visual cleaning" of the comment block
			epStart.SmartFormat(epEndOfComment)
			
			' Place the caret where the description has to be typed
			epCaret = epStart.CreateEditPoint()
			If commentStyleProduce = Globals.commentStyle.vbdocmanComment Then
				' In the VBdocman style, the line below "'**" is the empty description line that
				' generateVBdocmanComment adds first.
				epCaret.LineDown(1)
				epCaret.EndOfLine()
			Else
				epCaret.EndOfLine()
				' The XML skeleton's first line ends with "<summary></summary>". Stepping back
				' Len("</summary>") = 10 characters from the end of that line puts the caret
				' between the two tags. This relies on the summary line coming first, as
				' generateXmlComment produces it.
				epCaret.CharLeft(Len("</summary>"))
			End If
			
			' make visible the comment
			epCaret.TryToShow(vsPaneShowHow.vsPaneShowAsIs)
			
			ts = CType(epCaret.DTE.ActiveDocument.Selection, TextSelection)
			ts.MoveToLineAndOffset(epCaret.Line, epCaret.LineCharOffset, False)
		Catch ex As Exception
		End Try
		
	End Sub
	
	Public Sub replaceComment(ByVal newComment As Collection)
		
		' Replace old comment with the given one.
		Dim epStart As EditPoint
		epStart = VBdocmanNET.Comment.removeComment(Me)
		If Not epStart Is Nothing Then
			startPoint = epStart
		End If
		addComment(newComment)
		
	End Sub
	
	
	''' <summary>
	''' The skeleton follows commentStyleProduce, the style to write, not commentType, the style of
	''' the comment read. It never returns Nothing.
	''' </summary>
	Public Function generateComment() As Collection
		' Create a Collection containing the comment lines.
		' Datas are entered by the user after comment's creation
		
		If commentStyleProduce = Globals.commentStyle.xmlComment Then
			generateComment = generateXmlComment
		Else
			generateComment = generateVBdocmanComment
		End If
		If generateComment Is Nothing Then
			generateComment = New Collection
		End If
		
	End Function
	
	Public Overridable Function generateVBdocmanComment() As Collection
		Try
			generateVBdocmanComment = New Collection
			Dim line As String
			line = ""
			generateVBdocmanComment.Add(line)
			generateVBdocmanComment = appendCommonVBdocmanTags(generateVBdocmanComment)
		Catch ex As Exception
		End Try
	End Function
	
	Public Overridable Function generateXmlComment() As Collection
		Try
			generateXmlComment = New Collection
			Dim line As String = "<summary></summary>"
			generateXmlComment.Add(line)
			generateXmlComment = appendCommonXmlTags(generateXmlComment)
		Catch ex As Exception
		End Try
	End Function
	
	Protected Function appendCommonVBdocmanTags(ByVal col As Collection) _
	As Collection
		' Append the additional vbdocman tags from the settings storage
		' and insert standard formatting tags (use the default insert location: end of the collection)
		Try
			appendCommonVBdocmanTags = col
			
			Dim line As String
			
			If addExample = True Then
				line = "@example      "
				col.Add(line)
			End If
			If addAuthor = True Then
				line = "@author       "
				col.Add(line)
			End If
			If addRevision = True Then
				line = "@revision     "
				col.Add(line)
			End If
			If addVersion = True Then
				line = "@version      "
				col.Add(line)
			End If
			
			If addIncludeSource = True Then
				line = "@includesource yes"
				col.Add(line)
			End If
			If addUser1 = True Then
				line = "@" & user1Name
				' Tag plus padding is 14 characters, the width of built-in tags such as "@example
				' ", so the values line up. Example: a tag named note gives "@note" and 9 spaces.
				' Names of 13 or more characters get a single space.
				If Len(line) < 14 Then
					line = line & Space(14 - Len(line))
				Else
					line = line & " " 'at least one space char for very long line
				End If
				line = line & user1Default
				col.Add(line)
			End If
			If addUser2 = True Then
				line = "@" & user2Name
				If Len(line) < 14 Then
					line = line & Space(14 - Len(line))
				Else
					line = line & " " 'at least one space char for very long line
				End If
				line = line & user2Default
				col.Add(line)
			End If
			If addUser3 = True Then
				line = "@" & user3Name
				If Len(line) < 14 Then
					line = line & Space(14 - Len(line))
				Else
					line = line & " " 'at least one space char for very long line
				End If
				line = line & user3Default
				col.Add(line)
			End If
			If addUser4 = True Then
				line = "@" & user4Name
				If Len(line) < 14 Then
					line = line & Space(14 - Len(line))
				Else
					line = line & " " 'at least one space char for very long line
				End If
				line = line & user4Default
				col.Add(line)
			End If
			If addUser5 = True Then
				line = "@" & user5Name
				If Len(line) < 14 Then
					line = line & Space(14 - Len(line))
				Else
					line = line & " " 'at least one space char for very long line
				End If
				line = line & user5Default
				col.Add(line)
			End If
			col = appendInterestingLinksVBdocman(col) ' the linked elements are added as @see tags
			appendCommonVBdocmanTags = col
		Catch ex As Exception
			
		End Try
	End Function
	
	Protected Function appendCommonXmlTags(ByVal col As Collection) As Collection
		' Append the additional xml tags from the settings storage.
		' insert standard formatting tags (use default insert location: end of the collection)
		
		Try
			
			appendCommonXmlTags = col
			
			Dim line As String
			
			If addExample = True Then
				line = "<example></example>"
				col.Add(line)
			End If
			If addAuthor = True Then
				line = "<author></author>"
				col.Add(line)
			End If
			If addRevision = True Then
				line = "<revision></revision>"
				col.Add(line)
			End If
			If addVersion = True Then
				line = "<version></version>"
				col.Add(line)
			End If
			
			If addIncludeSource = True Then
				line = "<includesource>yes</includesource>"
				col.Add(line)
			End If
			If addUser1 = True Then
				' The configured name is used verbatim as the element name.
				line = "<" & user1Name & ">"
				line = line & user1Default
				line = line & "</" & user1Name & ">"
				col.Add(line)
			End If
			If addUser2 = True Then
				line = "<" & user2Name & ">"
				line = line & user2Default
				line = line & "</" & user2Name & ">"
				col.Add(line)
			End If
			If addUser3 = True Then
				line = "<" & user3Name & ">"
				line = line & user3Default
				line = line & "</" & user3Name & ">"
				col.Add(line)
			End If
			If addUser4 = True Then
				line = "<" & user4Name & ">"
				line = line & user4Default
				line = line & "</" & user4Name & ">"
				col.Add(line)
			End If
			If addUser5 = True Then
				line = "<" & user5Name & ">"
				line = line & user5Default
				line = line & "</" & user5Name & ">"
				col.Add(line)
			End If
			col = appendInterestingLinksXML(col) ' the linked elements are added by an <seealso> tag
			appendCommonXmlTags = col
		Catch ex As Exception
			
		End Try
	End Function
	
	Public Overridable Function generateXMLdoc() As String
		' Produce as result a string containing a xml document following the comment
		' text
		
		Dim cp As CommentParser
		Dim seeList As Collection
		Dim listIt As ListItem
		Dim descr As String
		
		Try
			generateXMLdoc = ""
			cp = getCommentParser()
			cp.comment = comment
			cp.parsedWrapper = Me
			Dim res As String
			res = ""
			res = "    <member name=""" & Link.getXMLLinkFromWrapper(Me) & """>" & vbCr
			descr = getDescription(cp)
			If Right(descr, 1) = vbCr Then
				descr = Left(descr, Len(descr) - 1)
			End If
			' Soft line breaks in the parsed description become spaces first, then the explicit
			' "$EOL$" markers become real breaks. Swapping these two lines would turn the explicit
			' breaks into spaces as well.
			descr = Replace(descr, vbCr, " ")
			descr = Replace(descr, "$EOL$", vbCr)
			
			If Len(Trim(descr)) > 0 Then
				res = res & "      <summary>" & vbCr
				res = res & descr & "</summary>" & vbCr
			End If
			
			descr = cp.getRemarks
			If Len(Trim(descr)) > 0 Then
				res = res & "      <remarks>" & vbCr
				res = res & descr & "</remarks>" & vbCr
			End If
			descr = cp.getReturn
			If Len(Trim(descr)) > 0 Then
				' Properties put the parsed return text into <value>; everything else uses
				' <returns>.
				If TypeName(Me) = "Sproperty" Then
					res = res & "      <value>" & vbCr
					res = res & descr & "</value>" & vbCr
				Else
					res = res & "      <returns>" & vbCr
					res = res & descr & "</returns>" & vbCr
				End If
			End If
			
			seeList = cp.getSeeList
			For	Each listIt In seeList
				res = res & "      <seealso cref=""" 'member element name as fully qualified common language runtime name
				Try
					' If resolving the target throws, the raw name from the comment is written
					' instead.
					res = res & Link.getXMLLinkFromWrapper(listIt.targetWrapper) & """>" & vbCr
				Catch ex As Exception
					res = res & listIt.name & """>" & vbCr
				End Try
				res = res & listIt.label & "</seealso>" & vbCr
			Next listIt
			
			seeList = getParamsFromComment(cp)
			For	Each listIt In seeList
				Dim parDescr As String
				parDescr = VBdocmanCommentParser.removeAutoGeneratedFromParamDescr(listIt.label, False)
				res = res & "      <param name="""
				res = res & listIt.parameter & """>" & vbCr
				res = res & parDescr & "</param>" & vbCr
			Next listIt
			
			seeList = cp.getExceptionsList
			For	Each listIt In seeList
				res = res & "      <exception cref="""
				Try
					res = res & Link.getXMLLinkFromWrapper(listIt.targetWrapper) & """>" & vbCr
				Catch ex As Exception
					res = res & listIt.name & """>" & vbCr
				End Try
				res = res & listIt.label & "</exception>" & vbCr
			Next listIt
			res = res & "</member>" & vbCr
			generateXMLdoc = res
		Catch ex As Exception
		End Try
	End Function
	
	Protected Function appendInterestingLinksVBdocman(ByVal col As Collection) As Collection
		' Append a @see tag for each interesting link
		Try
			appendInterestingLinksVBdocman = col
			If addSee Then
				Dim listIt As ListItem
				Dim line As String
				For Each listIt In getInterestingLinks()
					line = "@see          "
					line = line & listIt.name
					col.Add(line)
				Next listIt
				appendInterestingLinksVBdocman = col
			End If
		Catch ex As Exception
		End Try
	End Function
	
	Protected Function appendInterestingLinksXML(ByVal col As Collection) As Collection
		' Append a <seealso> tag for each interesting link
		Try
			appendInterestingLinksXML = col
			If addSee Then
				Dim listIt As ListItem
				Dim line As String
				For Each listIt In getInterestingLinks()
					line = "<seealso cref="""
					line = line & listIt.name
					line = line & """/>"
					col.Add(line)
				Next listIt
				appendInterestingLinksXML = col
			End If
		Catch ex As Exception
		End Try
	End Function
	
	' Links on the web page that have the minimum charachteristic of being
	' part of the documented code should be included.
	' Examples: parameters types, superclass, superinterfaces, implemented interfaces,...
	
	Public Overridable Function getInterestingLinks() As Collection
		
		' Returns a collection of ListItem objects representing links to
		' interesting elements
		
		Dim col As Collection
		
		' Reset so coerceToClassOrInterfaceName reloads the project's classes and interfaces for
		' this call.
		allClassesAndInterfaces = Nothing
		col = New Collection
		
		Try
			Dim listIt As ListItem
			' Entries are keyed by name, so Add rejects a link that is already present and the
			' error is swallowed. The first category wins, in the order implemented, implements,
			' parameter, used.
			For	Each listIt In getImplements
				Try
					listIt.comment = "[implemented]"
					col.Add(listIt, listIt.name)
				Catch ex As Exception
				End Try
			Next listIt
			For	Each listIt In getWhoImplements
				Try
					listIt.comment = "[implements]"
					col.Add(listIt, listIt.name)
				Catch ex As Exception
				End Try
			Next listIt
			For	Each listIt In getTypesOfReturnAndArgs
				Try
					listIt.comment = "[parameter]"
					col.Add(listIt, listIt.name)
				Catch ex As Exception
				End Try
			Next listIt
			For	Each listIt In getUsedObjects
				Try
					listIt.comment = "[used]"
					col.Add(listIt, listIt.name)
				Catch ex As Exception
				End Try
			Next listIt
		Catch ex As Exception
		End Try
		getInterestingLinks = col
	End Function

	Public Shared Function getWrapperFromCollectionByLink( _
		ByVal link As String, _
		ByVal col As Collection _
		) As Wrapper
		' Return the wrapper with the given link in the collection
		' If the link is not a key of the collection, the first wrapper whose
		' fullName ends with "." & link is returned
		
		Try
			' Collection lookup throws for a missing key. The exception is caught so the suffix
			' search below runs instead.
			getWrapperFromCollectionByLink = col(link)
		Catch ex As Exception
			
		End Try
		If getWrapperFromCollectionByLink Is Nothing Then
			Dim str As String
			' The leading "." restricts the match to whole name segments: link "Cls" finds
			' "NS.Cls" but not "NS.MyCls". The first match in collection order is returned.
			str = "." & link
			Dim strLen As Integer
			strLen = Len(str)
			Dim w As Wrapper
			For	Each w In col
				If Right(w.fullName, strLen) = str Then
					getWrapperFromCollectionByLink = w
					Exit Function
				End If
			Next 
		End If
	End Function
	
	Public Function coerceToClassOrInterfaceName(ByVal link As String) As String
		' Return the fullName of the enclosing class or interface
		
		Try
			If allClassesAndInterfaces Is Nothing Then
				allClassesAndInterfaces = CodeStore.getAllClassesAndInterfaces(DTE)
			End If
			Dim wrp As Wrapper
			wrp = getWrapperFromCollectionByLink(link, allClassesAndInterfaces)
			If Not wrp Is Nothing Then
				' When nothing matches, the result stays Nothing, which getUsedObjects reads as
				' "not a type of this project".
				coerceToClassOrInterfaceName = wrp.fullName
			End If
		Catch ex As Exception
		End Try
		
	End Function
	
	
	Public Overridable Function getImplements() As Collection
		' Returns a collection of ListItem objects representing links to
		' interfaces implemented by the member.
		' Should be implemented in subclasses!
		
		getImplements = New Collection
	End Function
	
	Public Overridable Function getWhoImplements() As Collection
		' Returns a collection of ListItem objects representing links to
		' class and modules that implements this member.
		' Should be implemented in subclasses!
		
		getWhoImplements = New Collection
		
	End Function
	
	Private Function JoinBrokenLines( _
		ByVal source As String, _
		ByVal eol As String _
		) As String()
		' Join lines removing the trailing "_"
		
		Dim i As Long
		Dim start As Long
		Dim line As String
		Dim src() As String
		
		Try
			src = Split(source, eol)
			start = -1
			' The array keeps one entry per physical line. A continued statement is gathered into
			' its first entry: left-trimmed, with the trailing "_" removed and its space kept as
			' separator. The following entries become "". Example: "Dim a As X, _" and "    b As
			' Y" become "Dim a As X, b As Y" and "". The result is Nothing if anything throws.
			For	i = 0 To UBound(src)
				line = LTrimAlsoTabs(src(i))
				' Only " _" counts as a continuation, so an identifier ending in "_" does not.
				If Right(line, 2) = " _" Then
					line = Left(line, Len(line) - 1)
					If start <> -1 Then
						src(start) = src(start) & line
						src(i) = ""
					Else
						src(i) = line
						start = i
					End If
				Else
					If start <> -1 Then
						src(start) = src(start) & line
						src(i) = ""
						start = -1
					End If
				End If
			Next 
			JoinBrokenLines = src
			Exit Function
		Catch ex As Exception
		End Try
	End Function
	
	Private Function JoinBrokenLinesAsString( _
		ByVal source As String, _
		ByVal eol As String _
		) As String
		' Join lines removing the trailing "_"
		
		Dim i As Long
		Dim str As String
		Dim line As String
		Dim src() As String
		Dim catt As Boolean
		
		Try
			str = ""
			src = Split(source, eol)
			catt = False
			' Every piece of the split, including the last one, is followed by eol.
			For	i = 0 To UBound(src)
				line = LTrimAlsoTabs(src(i))
				If Right(line, 2) = " _" Then
					line = Left(line, Len(line) - 1)
					If catt Then
						str = str & line
					Else
						' The first physical line keeps its original indentation; only the
						' continuation lines are left-trimmed. Example: "    x = a + _" and "
						' b" give "    x = a + b".
						str = str & Left(src(i), Len(src(i)) - 1)
						catt = True
					End If
				Else
					If catt Then
						str = str & line & eol
						catt = False
					Else
						str = str & src(i) & eol
					End If
				End If
			Next 
			JoinBrokenLinesAsString = str
			Exit Function
		Catch ex As Exception
		End Try
	End Function
	
	Public Overridable Function getUsedObjects() As Collection
		
		'Try to guess only the type prefix
		
		Dim field As String
		Dim type As String
		Dim [or] As Collection
		Dim row As Long
		Dim currentLine As String
		
		Dim prm As Parameter
		
		Dim pos As Long
		Dim src() As String
		Dim all As String
		
		Try
			[or] = New Collection
			Dim wr As ListItem
			all = getSourceCode
			src = JoinBrokenLines(all, vbCrLf)
			
			' Row 0, the member's own declaration after joining, is skipped, so only declarations
			' in the body are scanned.
			For row = 1 To UBound(src)
				currentLine = LTrimAlsoTabs(src(row))
				If Left(currentLine, 4) = "Dim " Then
					field = LTrim(Mid(currentLine, 5))
				ElseIf Left(currentLine, 8) = "Private " Then
					field = LTrim(Mid(currentLine, 9))
				ElseIf Left(currentLine, 7) = "Public " Then
					field = LTrim(Mid(currentLine, 8))
				ElseIf Left(currentLine, 7) = "Static " Then
					field = LTrim(Mid(currentLine, 8))
				Else
					field = ""
				End If
				If Len(field) <> 0 Then
					' The trailing comment is cut first. Several declarators in one statement are
					' then split on ", " outside string literals: "a As Foo, b As Bar" gives two
					' parameters.
					field = cutTrailingComment(field)
					Do While field <> ""
						' Return the position of the string if is not inside a couple of double quotes
						pos = Globals.findTokenNotInQuote(field, ", ", 1)
						If pos = 0 Then
							prm = New Parameter(field)
							field = ""
						Else
							prm = New Parameter(Left(field, pos - 1))
							field = Mid(field, pos + 2)
						End If
						
						type = prm.paramType
						
						' Last action: do all the queries that need codeElement
						type = Trim(type)
						type = coerceToClassOrInterfaceName(type)
						If type Is Nothing Then
						Else
							wr = New ListItem
							wr.name = type
							Try
								' Types are keyed by fullName, so each one is listed once.
								[or].Add(wr, type)
							Catch ex As Exception
							End Try
						End If
					Loop 
				End If
			Next 
		Catch ex As Exception
		End Try
		Return [or]
	End Function
	
	
	Public Overridable Function getTypesOfReturnAndArgs() As Collection
		' Method to implement in the subclasses
		getTypesOfReturnAndArgs = New Collection
	End Function
	
	
	Public Overridable Function needsModuleName() As Boolean
		
		' Return True if an element with the same name and the same type, but
		' with a different parent, exists. In this case the element needs the
		' parent name attribute
		
		Dim wrp As Wrapper
		' A match needs the same name, the same wrapper type and a different parentName. The
		' wrapper itself is excluded by the Is test. This reads store.all, so it depends on the
		' store being filled.
		For	Each wrp In store.all
			Try
				' we must not compare the member with itself.
				If wrp.name = name Then
					If TypeName(Me) = TypeName(wrp) Then
						If Not (wrp Is Me) _
							And (parentName() <> wrp.parentName()) Then
							needsModuleName = True
							Exit For
						End If
					End If
				End If
			Catch ex As Exception
			End Try
		Next 
		If needsModuleName Then
			needsModuleName = True
		End If
	End Function
	
	Public Overrides Function toString() As String
		' Toplevel view for the debugging phase
		
		toString = "Wraper: " & uniqueId() & vbCrLf
		
		toString = toString & "  Type=" & TypeName(Me)
		toString = toString & "  Accessibility=" & accessibilityToString(accessibility) & vbCrLf
		toString = toString & "  Default Accessibility=" & accessibilityToString(getDefaultAccessibility()) & vbCrLf
		toString = toString & "  Is nested=" & isNested() & vbCrLf
		toString = toString & "  Comment type=" & commentType & vbCrLf
		toString = toString & "  Parsed comment=" & vbCrLf
		' comment parsed only
		Dim str As String
		Try
			For	Each str In getComment()
				toString = toString & "    " & str & vbCrLf
			Next 
		Catch ex As Exception
		End Try
		
	End Function
	
	Public Function accessibilityToString(ByVal accessibility As vsCMAccess) As String
		' human-readable back-conversion
		Select Case accessibility
			Case vsCMAccess.vsCMAccessDefault
				accessibilityToString = "Default"
			Case vsCMAccess.vsCMAccessPrivate
				accessibilityToString = "Private"
			Case vsCMAccess.vsCMAccessProject
				accessibilityToString = "Friend"
			Case vsCMAccess.vsCMAccessProjectOrProtected
				accessibilityToString = "Protected Friend" 'Friend Or Protected
			Case vsCMAccess.vsCMAccessProtected
				accessibilityToString = "Protected"
			' Case Else also covers any value not listed above.
			Case Else 'vsCMAccessPublic
				accessibilityToString = "Public"
		End Select
	End Function
	
	Public Overridable Function isSubclassOf(ByVal superclass As String) As Boolean
		' Return True if the class subclasses(heritates from) the superclass and if
		' the superclass (an interface or a class) is in the same project of the subclass
		'
		' This function do not searches in the related projects (references).
		isSubclassOf = False
	End Function
	
	Private cachedIsForm As Boolean = False
	''' <summary>
	''' A separate flag is needed because False is a valid cached answer.
	''' </summary>
	Private isFormIsCached As Boolean = False
	
	Public Function isForm() As Boolean
		' Return true if the class is a subclass of System.Windows.Forms.Form
		
		If isFormIsCached = False Then
			cachedIsForm = isSubclassOf("System.Windows.Forms.Form")
			isFormIsCached = True
		End If
		isForm = cachedIsForm
		
	End Function
	
	Public Shared Function wrapMember(ByVal parent As EnvDTE.CodeElement, ByVal member As EnvDTE.CodeElement) As Wrapper
		
		' Create the wrapper of the right type for the code element.
		' The cmo parent is added for future use
		Try
			Dim w As Wrapper
			Select Case member.Kind
				Case vsCMElement.vsCMElementClass
					' Classes and modules share Sclass. kind tells them apart later, in type and
					' groupChildren.
					w = New Sclass
				Case vsCMElement.vsCMElementModule
					w = New Sclass
				Case vsCMElement.vsCMElementProperty
					w = New Sproperty
				Case vsCMElement.vsCMElementVariable
					' explicitly identify these as variables
					Try
						' Enum members arrive as variables and are wrapped as constants. If the
						' cast or the Kind read fails, the element falls back to a plain variable.
						If CType(member, EnvDTE.CodeVariable).IsConstant Or parent.Kind() = vsCMElement.vsCMElementEnum Then
							w = New Sconstant
						Else
							w = New Svariable
						End If
					Catch ex As Exception
						w = New Svariable
					End Try
				Case vsCMElement.vsCMElementFunction
					w = New Smethod
				Case vsCMElement.vsCMElementDeclareDecl
					w = New Sdeclare
				Case vsCMElement.vsCMElementDelegate
					w = New Sdelegate
				Case vsCMElement.vsCMElementAttribute
					w = New Sattribute
				Case vsCMElement.vsCMElementEnum
					w = New Senumeration
				Case vsCMElement.vsCMElementEventsDeclaration
					w = New Sevent
				Case vsCMElement.vsCMElementInterface
					w = New Sinterface
				Case vsCMElement.vsCMElementStruct
					w = New Sstructure
				Case vsCMElement.vsCMElementNamespace
					w = New Snamespace
				Case Else
					' Kinds with no wrapper class give Nothing, so callers must check the result.
					wrapMember = Nothing
					Exit Function
			End Select
			w.member = member
			w.cmo = parent ' set by the function call
			wrapMember = w
		Catch ex As Exception
		End Try
	End Function
	
	Public Shared Function getWrapperAt(ByVal ep As EditPoint) As Wrapper
		' Select the deeper class wrapper.
		' Search the wrapper containing the caret position.
		' So, we assume that the caret (ep represents the position of the caret)
		' is within the start and the end point of the required element.
		
		Try
			' The store is rebuilt from the active document's code model on each call and emptied
			' again before returning. It holds this file's wrappers only during the search.
			Call clearStore()
			Dim v As Wrapper
			Dim wr As Wrapper
			
			Try
				Dim fcm As EnvDTE.FileCodeModel
				Dim CMFnc As EnvDTE.CodeElement
				
				Dim projItem As EnvDTE.ProjectItem
				
				projItem = ep.DTE.ActiveDocument.ProjectItem
				fcm = projItem.FileCodeModel
				
				' store all the elements of the file
				For	Each CMFnc In fcm.CodeElements
					Try
						' A top-level element that fails to load is skipped, and the remaining
						' ones are still stored.
						store.addMemberWithAllSubmembers(CMFnc, CMFnc, Nothing, Nothing)
					Catch ex As Exception
					End Try
				Next 
			Catch ex As Exception
			End Try
			
			' at each position only one variable may occures. So the variable is
			' surely the minimum embedded codeElement.
			For	Each v In store.variables
				' Leaf kinds are tried first, and the first element whose range contains the caret
				' is returned. Both range ends are inclusive, so a caret on either boundary still
				' counts.
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					getWrapperAt = v
					Call clearStore()
					Exit Function
				End If
			Next 
			' at each position only one constant may occures. So the constant is
			' surely the minimum embedded codeElement.
			For	Each v In store.constants
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					getWrapperAt = v
					Call clearStore()
					Exit Function
				End If
			Next 
			' at each position only one property may occures. So the property is
			' surely the minimum embedded codeElement.
			For	Each v In store.properties
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					getWrapperAt = v
					Call clearStore()
					Exit Function
				End If
			Next 
			' at each position only one method may occures. So the method is
			' surely the minimum embedded codeElement.
			For	Each v In store.methods
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					getWrapperAt = v
					Call clearStore()
					Exit Function
				End If
			Next 
			' at each position only one event may occures. So the event is
			' surely the minimum embedded codeElement.
			For	Each v In store.events
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					getWrapperAt = v
					Call clearStore()
					Exit Function
				End If
			Next 
			' at each position only one declare may occures. So the declare is
			' surely the minimum embedded codeElement.
			For	Each v In store.declares
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					getWrapperAt = v
					Call clearStore()
					Exit Function
				End If
			Next 
			' at each position only one delegate may occures. So the delegate is
			' surely the minimum embedded codeElement.
			For	Each v In store.delegates
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					getWrapperAt = v
					Call clearStore()
					Exit Function
				End If
			Next 
			' at each position only one enumeration may occures. So the enumeration is
			' surely the minimum embedded codeElement.
			For	Each v In store.enumerations
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					getWrapperAt = v
					Call clearStore()
					Exit Function
				End If
			Next 
			
			' at each position more than one structure may occures.
			' The smaller element has to be searched.
			wr = Nothing
			' Structures, classes and interfaces can nest, so all three lists are scanned together
			' and the longest fullName wins. A nested type's fullName extends its container's:
			' "NS.Outer.Inner" beats "NS.Outer".
			For	Each v In store.structures
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					If wr Is Nothing Then
						wr = v
					ElseIf Len(v.fullName) > Len(wr.fullName) Then
						wr = v
					End If
				End If
			Next 
			' at each position more than one class may occures.
			' The smaller element has to be searched.
			For	Each v In store.classes
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					If wr Is Nothing Then
						wr = v
					ElseIf Len(v.fullName) > Len(wr.fullName) Then
						wr = v
					End If
				End If
			Next 
			' at each position more than one interface may occures.
			' The smaller element has to be searched.
			For	Each v In store.interfaces
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					If wr Is Nothing Then
						wr = v
					ElseIf Len(v.fullName) > Len(wr.fullName) Then
						wr = v
					End If
				End If
			Next 
			If Not wr Is Nothing Then
				getWrapperAt = wr
				Call clearStore()
				Exit Function
			End If
			' at each position only one namespace may occures. So the namespace is
			' surely the minimum embedded codeElement.
			For	Each v In store.namespaces
				' Namespaces are tried last, so any type or member inside one takes precedence. If
				' nothing contains the caret, the result is Nothing.
				If v.startPoint.AbsoluteCharOffset <= ep.AbsoluteCharOffset _
					And v.endPoint.AbsoluteCharOffset >= ep.AbsoluteCharOffset Then
					getWrapperAt = v
					Call clearStore()
					Exit Function
				End If
			Next 
		Catch ex As Exception
		End Try
		
	End Function
	
	Private Shared Sub clearStore()
		With store
			.all = New Collection
			.methods = New Collection
			.properties = New Collection
			.events = New Collection
			.classes = New Collection
			.interfaces = New Collection
			.variables = New Collection
			.constants = New Collection
			.structures = New Collection
			.enumerations = New Collection
			.declares = New Collection
			.delegates = New Collection
			.attributes = New Collection
			.namespaces = New Collection
		End With
	End Sub
	
	
	Protected Overridable Function getDefaultAccessibility() As vsCMAccess
		getDefaultAccessibility = vsCMAccess.vsCMAccessPublic
	End Function
	
	Public Overridable Function isNested() As Boolean
		' Base implementation: must be overloaded when the sub-wrapper
		' class may be or not be nested
		Try
			Dim name As String
			Dim ns As String
			ns = namespac.FullName()
			name = fullName()
			Dim name2 As String
			' The +2 skips the namespace and the dot after it, because Mid is 1-based. Example:
			' namespace "A.B" and fullName "A.B.Outer.Inner" leave "Outer.Inner", which has a dot,
			' so it counts as nested. In this base class namespac is Nothing, the call throws, and
			' the result stays False.
			name2 = Mid(name, Len(ns) + 2)
			If InStr(name2, ".") = 0 Then
				isNested = False
			Else
				isNested = True
			End If
		Catch ex As Exception
		End Try
	End Function
	
	Public Function getComment() As Collection
		' Return the comment of the element as a sequence of lines
		
		Try
			getComment = New Collection
			getComment = VBdocmanNET.Comment.getComment(Me)
			' lastCommentType describes the comment read by the call just before, so it is read
			' right after that call.
			commentType = VBdocmanNET.Comment.lastCommentType
			
		Catch ex As Exception
		End Try
		' hadComment is True exactly when at least one comment line was found.
		If getComment.Count <> 0 Then
			hadComment = True
		Else
			hadComment = False
		End If
	End Function
	
	Public Overridable Function getParamCollection() As Collection
		' NOTE: must implement in subclasses that may have parameters
		getParamCollection = New Collection
	End Function
	
	Public Overridable Function getParamList() As String
		getParamList = ""
	End Function
	
	Public Shared Function isByRef(ByVal param As EnvDTE.CodeParameter) As Boolean
		' test if the parameter is passed by reference
		
		Try
			isByRef = False
			Dim s As String
			s = param.StartPoint.CreateEditPoint.GetText(param.EndPoint.CreateEditPoint)
			' ByRef must be the first word of the parameter text. ByVal or no modifier gives
			' False.
			If Left(s, 5) = "ByRef" Then
				isByRef = True
			End If
		Catch ex As Exception
		End Try
	End Function
	
	Public Shared Function getArrayParentheses( _
		ByVal param As EnvDTE.CodeParameter, _
		Optional ByVal leftp As String = "(", _
		Optional ByVal rightp As String = ")" _
		) As String
		
		Try
			getArrayParentheses = ""
			getArrayParentheses = getArrayParentheses(param.Type, leftp, rightp)
		Catch ex As Exception
		End Try
	End Function
	
	Private Shared Function getArrayParentheses( _
		ByVal param As EnvDTE.CodeTypeRef, _
		Optional ByVal leftp As String = "(", _
		Optional ByVal rightp As String = ")" _
		) As String
		
		Try
			getArrayParentheses = ""
			' For a rank-2 array, the "(" form gives "(,)" and the "[" form gives "[0:,0:]". Rank
			' 1 gives "()" or "[]". The element type is appended recursively, so a jagged
			' Integer()() gives "()()".
			If param.TypeKind = EnvDTE.vsCMTypeRef.vsCMTypeRefArray Then
				getArrayParentheses = leftp
				If param.Rank > 1 Then
					If leftp = "[" Then
						getArrayParentheses = getArrayParentheses & "0:"
					End If
				End If
				Dim i As Integer
				For	i = 2 To param.Rank
					If leftp = "[" Then
						getArrayParentheses = getArrayParentheses & ",0:"
					Else
						getArrayParentheses = getArrayParentheses & ","
					End If
				Next 
				getArrayParentheses = getArrayParentheses & rightp
				getArrayParentheses = getArrayParentheses & getArrayParentheses(param.ElementType, leftp, rightp)
			End If
		Catch ex As Exception
		End Try
	End Function
	
	Public Overridable Function getXMLParamList() As String
		getXMLParamList = ""
	End Function
	
	Public Overridable Function getParamListShort() As String
		getParamListShort = ""
	End Function
	
	Public Overridable Function getOverridenMember() As Wrapper
		' For method only. Return null for other wrapper type.
		getOverridenMember = Nothing
	End Function
	
	Public Overridable Function existsOverloaded() As Boolean
		
		Dim s As String
		Dim t As Wrapper
		
		s = fullName
		' An overload shows as another wrapper with the same fullName in store.all. The result is
		' False when there is none, or when the store is empty.
		For	Each t In store.all
			If t.fullName = s Then
				If Not t Is Me Then
					existsOverloaded = True
					Exit Function
				End If
			End If
		Next 
		
	End Function
	
	Public Sub groupChildren()
		' Group children by type
		
		Dim namespaces As Collection
		Dim interfaces As Collection
		Dim structures As Collection
		
		Dim classes As Collection
		Dim enumerations As Collection
		Dim delegates As Collection
		Dim modules As Collection
		Dim methods As Collection
		Dim properties As Collection
		
		Dim variables As Collection
		Dim events As Collection
		Dim constants As Collection
		Dim declares As Collection
		
		Dim obj As Wrapper
		Dim objType As String
		
		Dim sorted As Collection
		
		namespaces = New Collection
		classes = New Collection
		interfaces = New Collection
		structures = New Collection
		enumerations = New Collection
		modules = New Collection
		delegates = New Collection
		methods = New Collection
		properties = New Collection
		variables = New Collection
		events = New Collection
		constants = New Collection
		declares = New Collection
	
		sorted = sortWrappers(childrenWrappers)
		
		' The output order is: namespaces, classes, interfaces, structures, enumerations, modules,
		' delegates, methods, properties, variables, events, constants, declares. Each group keeps
		' the sortWrappers order. Types not tested here, such as Sattribute, are dropped from
		' childrenWrappers.
		For	Each obj In sorted
			'NAMESPACE, INTERFACE, CLASS, MODULE, DELEGATE, ENUMERATION, EVENT, METHOD, PROPERTY
			'CONSTANT, VARIABLE, DECLARE
			objType = TypeName(obj)
			If objType = "Snamespace" Then
				' Added without a key, so same-named wrappers such as overloads are all kept.
				namespaces.Add(obj)
			ElseIf objType = "Sinterface" Then
				interfaces.Add(obj)
			ElseIf objType = "Sstructure" Then
				structures.Add(obj)
			ElseIf objType = "Senumeration" Then
				enumerations.Add(obj)
			ElseIf objType = "Sclass" Then
				If obj.kind = vsCMElement.vsCMElementModule Then
					' Modules are placed after enumerations.
					modules.Add(obj)
				Else
					classes.Add(obj)
				End If
			ElseIf objType = "Sdelegate" Then
				delegates.Add(obj)
			ElseIf objType = "Smethod" Then
				methods.Add(obj)
			ElseIf objType = "Sproperty" Then
				properties.Add(obj)
			ElseIf objType = "Svariable" Then
				variables.Add(obj)
			ElseIf objType = "Sevent" Then
				events.Add(obj)
			ElseIf objType = "Sconstant" Then
				constants.Add(obj)
			ElseIf objType = "Sdeclare" Then
				declares.Add(obj)
			End If
		Next obj
		Dim grouped As Collection
		grouped = New Collection
		concatCollections(grouped, namespaces)
		concatCollections(grouped, classes)
		concatCollections(grouped, interfaces)
		concatCollections(grouped, structures)
		concatCollections(grouped, enumerations)
		concatCollections(grouped, modules)
		concatCollections(grouped, delegates)
		
		concatCollections(grouped, methods)
		concatCollections(grouped, properties)
		concatCollections(grouped, variables)
		concatCollections(grouped, events)
		concatCollections(grouped, constants)
		concatCollections(grouped, declares)
		Me.childrenWrappers = grouped
	End Sub

	Public Overridable Function compile() As String
		' to implement the compilation in descending classes
		
		compile = ToString()
	End Function
	
	Public Overridable Sub compileBasicMacros()
		' Set the values of the template macros for this element

		On Error Resume Next
		
		' With On Error Resume Next, a failing getter skips only its own macro and the others are
		' still set. For example, SET01 to SET03 stay unset when the settings list has fewer than
		' three items.
		Dim cp As CommentParser
		cp = getCommentParser()
		cp.comment = comment
		cp.parsedWrapper = Me
		
		store.template.setMacroValue("APPLIES-LINK-LIST", store.getAppliesList(Me))
		store.template.setMacroValue("PROPS-LINK-LIST", store.getPropsList(Me))
		store.template.setMacroValue("METHODS-LINK-LIST", store.getMethodsList(Me))
		store.template.setMacroValue("EVENTS-LINK-LIST", store.getEventsList(Me))
		store.template.setMacroValue("CONSTRUCTORS-LINK-LIST", store.getConstructorsList(Me))
		store.template.setMacroValue("STRUCTURES-LINK-LIST", store.getStructuresList(Me))
		store.template.setMacroValue("INTERFACES-LINK-LIST", store.getInterfacesList(Me))
		store.template.setMacroValue("DELEGATES-LINK-LIST", store.getDelegatesList(Me))
		store.template.setMacroValue("ENUMS-LINK-LIST", store.getEnumsList(Me))
		store.template.setMacroValue("FORMS-LINK-LIST", store.getFormsList(Me))
		store.template.setMacroValue("OBJECTS-LINK-LIST", store.getClassesList(Me))
		store.template.setMacroValue("STDMODULES-LINK-LIST", store.getModulesList(Me))
		store.template.setMacroValue("VARS-LINK-LIST", store.getVariablesList(Me))
		store.template.setMacroValue("CONSTANTS-LINK-LIST", store.getConstantsList(Me))
		store.template.setMacroValue("SUPERCLASSES-LINK-LIST", store.getSuperClassesList(Me))
		store.template.setMacroValue("SUBCLASSES-LINK-LIST", store.getSubClassesList(Me))
		store.template.setMacroValue("OVERLOAD-LINK-LIST", store.getOverloadedList(Me))
		store.template.setMacroValue("SEE-LINK-LIST", cp.getSeeList)
		store.template.setMacroValue("PARAM-LIST", getParamsFromComment(cp))
		store.template.setMacroValue("EXCEPTIONS-LIST", cp.getExceptionsList)
		Dim col As Collection
		col = cp.getSettingsList
		store.template.setMacroValue("SET01-LIST", col.Item(1))
		store.template.setMacroValue("SET02-LIST", col.Item(2))
		store.template.setMacroValue("SET03-LIST", col.Item(3))
		store.template.setMacroValue("MEMBER-DESCRIPTION", getDescription(cp))
		store.template.setMacroValue("MEMBER-REMARKS", cp.getRemarks)
		store.template.setMacroValue("MEMBER-EXAMPLE", cp.getExample)
		
		store.template.setMacroValue("MEMBER-RETURN", cp.getReturn)
		store.template.setMacroValue("MEMBER-NAME", name)
		
		store.template.setMacroValue("MEMBER-PURE-NAME", name)
		store.template.setMacroValue("MEMBER-FULLNAME", fullName)
		
		store.template.setMacroValue("MEMBER-NAMESPACE", getNamespaceList)
		
		store.template.setMacroValue("MEMBER-ASSEMBLY-NAME", getAssemblyName)
		
		store.template.setMacroValue("MEMBER-TYPE", type)
		store.template.setMacroValue("MEMBER-LINK", encodedLink)
		store.template.setMacroValue("MEMBER-PARENT", parentName)
		
		store.template.setMacroValue("MEMBER-AUTHOR", cp.getAuthor)
		store.template.setMacroValue("MEMBER-REVISION", cp.getRevision)
		store.template.setMacroValue("MEMBER-VERSION", cp.getVersion)
		
		Dim tmpStr As String
		tmpStr = cp.getUser1
		' Each user field is published twice: under the configured tag name in upper case (a tag
		' named note gives "MEMBER-NOTE") and under the fixed MEMBER-USERn name.
		store.template.setMacroValue("MEMBER-" & UCase(user1Name), tmpStr)
		store.template.setMacroValue("MEMBER-USER1", tmpStr)
		
		tmpStr = cp.getUser2
		store.template.setMacroValue("MEMBER-" & UCase(user2Name), tmpStr)
		store.template.setMacroValue("MEMBER-USER2", tmpStr)
		
		tmpStr = cp.getUser3
		store.template.setMacroValue("MEMBER-" & UCase(user3Name), tmpStr)
		store.template.setMacroValue("MEMBER-USER3", tmpStr)
		
		tmpStr = cp.getUser4
		store.template.setMacroValue("MEMBER-" & UCase(user4Name), tmpStr)
		store.template.setMacroValue("MEMBER-USER4", tmpStr)
		
		tmpStr = cp.getUser5
		store.template.setMacroValue("MEMBER-" & UCase(user5Name), tmpStr)
		store.template.setMacroValue("MEMBER-USER5", tmpStr)
		
		store.template.setMacroValue("MEMBER-ACCESS", accessibilityToString(accessibility))
		' All five access macros are emptied before exactly one is set. Otherwise a value set by
		' an earlier call on the same template would remain.
		store.template.setMacroValue("MEMBER-PUBLIC", "")
		store.template.setMacroValue("MEMBER-PRIVATE", "")
		store.template.setMacroValue("MEMBER-FRIEND", "")
		store.template.setMacroValue("MEMBER-PROTECTED-FRIEND", "")
		store.template.setMacroValue("MEMBER-PROTECTED", "")
		Select Case accessibility
			Case vsCMAccess.vsCMAccessPrivate
				store.template.setMacroValue("MEMBER-PRIVATE", "Private")
			Case vsCMAccess.vsCMAccessProject
				store.template.setMacroValue("MEMBER-FRIEND", "Friend")
			Case vsCMAccess.vsCMAccessProjectOrProtected
				store.template.setMacroValue("MEMBER-PROTECTED-FRIEND", "Protected Friend")
			Case vsCMAccess.vsCMAccessProtected
				store.template.setMacroValue("MEMBER-PROTECTED", "Protected")
			Case Else
				store.template.setMacroValue("MEMBER-PUBLIC", "Public")
		End Select
		' "$" is doubled before the line breaks become "$EOL$". This way literal dollars in the
		' code are escaped, but the markers added here are not.
		store.template.setMacroValue("MEMBER-DECLARATION", Replace(Replace(getDeclaration, "$", "$$"), vbCr, "$EOL$"))
		Dim src As String
		src = Replace(getSourceCodeIfNeeded(cp.getIncludeSource), "$", "$$")
		' Continued lines are joined while the text still has its vbCrLf breaks, because
		' JoinBrokenLinesAsString splits on them.
		If unbreakSourceLines Then
			src = JoinBrokenLinesAsString(src, vbCrLf)
		End If
		' CRLF pairs are replaced before lone CRs. In the other order each CRLF would leave a
		' stray LF after its marker.
		src = Replace(src, vbCrLf, "$EOL$")
		src = Replace(src, vbCr, "$EOL$")
		store.template.setMacroValue("MEMBER-SOURCECODE", src)
		If needsModule() Then
			store.template.setMacroValue("MEMBER-NEEDS-PARENT", "1")
		Else
			store.template.setMacroValue("MEMBER-NEEDS-PARENT", "")
		End If
		
	End Sub
	
	Public Function getNamespaceList() As Collection
		Dim ns As Snamespace
		getNamespaceList = New Collection
		Try
			ns = New Snamespace
			ns.member = namespac
			' Keyed by fullName. On any failure the collection is returned empty.
			getNamespaceList.Add(New ListItem(ns), ns.fullName)
		Catch ex As Exception
		End Try
	End Function
	
	Public Function getAssemblyName() As String
		' Return the assembly name in the form:
		' <assembly-name> (in <assembly-file-name>)
		getAssemblyName = ""
		Try
			getAssemblyName = CStr(getActiveProject(DTE).Properties.Item("AssemblyName").Value)
		Catch ex As Exception
		End Try
		' Example: "MyLib (in MyLib.dll)". A part that cannot be read is left empty, giving " (in
		' )".
		getAssemblyName = getAssemblyName & " (in "
		Try
			getAssemblyName = getAssemblyName & getActiveProject(DTE).Properties.Item("OutputFileName").Value
		Catch ex As Exception
		End Try
		getAssemblyName = getAssemblyName & ")"
	End Function
	
	Private Function getSourceCodeIfNeeded(ByVal includesource As String) As String
		' Return the source code if it's present an "includeSource" tag in the comments
		'   insertSourceGlobal
		' 0=no, 1=Yes, 2=when needed
		
		getSourceCodeIfNeeded = ""
		Select Case insertSourceGlobal
			Case 1
				getSourceCodeIfNeeded = getSourceCode()
				Exit Function
			Case 2
				' In mode 2, any non-empty includesource value, not only "yes", includes the
				' source.
				If Len(includesource) <> 0 Then
					getSourceCodeIfNeeded = getSourceCode()
					Exit Function
				End If
			Case Else
				getSourceCodeIfNeeded = ""
		End Select
	End Function
	
	
	' retrieving and formatting information in the source code
	' ************************************************************************************
	
	Protected cachedSourceCode As String = Nothing
	Public Overridable Function getSourceCode() As String
		' returns the source code of the member
		
		Try
			' Once read, the source is cached, and later edits to the member are not reflected.
			If Not (cachedSourceCode Is Nothing) Then
				getSourceCode = cachedSourceCode
				Exit Function
			End If
			Dim ips, ipe As EnvDTE.EditPoint
			
			' Both branches work on new edit points returned by the property getters, so LineDown
			' never moves the cached end point.
			If hasCorrectMember() = True Then
				ips = startPoint.CreateEditPoint
				ipe = endPoint.CreateEditPoint
				' GetLines excludes its end line, so the end is moved one line down to include the
				' member's last line.
				ipe.LineDown(1)
			Else
				ips = startPoint
				ipe = endPoint
				ipe.LineDown(1)
			End If
			getSourceCode = ips.GetLines(ips.Line, ipe.Line)
			cachedSourceCode = getSourceCode
		Catch ex As Exception
		End Try
	End Function
	
	Private cachedDeclaration As String = Nothing
	Public Overridable Function getDeclaration() As String
		' Return the declaration of the member, formatted with one parameter
		' for each line
		
		Dim ep As EditPoint
		Dim decl As String = ""
		
		Try
			If cachedDeclaration Is Nothing Then
				ep = startPoint
				' Function declaration may occur in more than one sourcelines
				' (function signature may be ended by a "_" line)
				decl = getWholeLine(ep.Line, ep)
				decl = cutTrailingComment(decl)
				decl = Wrapper.normalizeDeclaration(decl)
				cachedDeclaration = decl
			Else
				decl = cachedDeclaration
			End If
		Catch ex As Exception
		End Try
		Return decl
	End Function
	
	Private cachedOneLineDeclaration As String = Nothing
	Public Overridable Function getOneLineDeclaration() As String
		' Return the declaration of the member in a single line
		
		Dim ep As EditPoint
		Dim decl As String = ""
		
		Try
			If cachedOneLineDeclaration Is Nothing Then
				ep = startPoint
				' Function declaration may occur in more than one sourcelines
				' (function signature may be ended by a "_" line)
				decl = getWholeLine(ep.Line, ep)
				decl = cutTrailingComment(decl)
				cachedOneLineDeclaration = decl
			Else
				decl = cachedOneLineDeclaration
			End If
		Catch ex As Exception
		End Try
		Return decl
	End Function
	
	Public Shared Function cutTrailingComment( _
		ByVal line As String _
		) As String
		' remove eventual comment at the end of the line
		
		Dim Pos As Integer
		
		' search the "'" out of quotes
		
		Pos = findTokenNotInQuote(line, "'", 1)
		
		' Only an apostrophe outside double quotes starts a comment, so "it's" inside a string
		' literal is kept.
		If Pos > 0 Then
			cutTrailingComment = Left(line, Pos - 1)
		Else
			cutTrailingComment = line
		End If
		
		cutTrailingComment = RTrim(cutTrailingComment)
		
	End Function
	
	''' <summary>
	''' Lines are separated by vbCr only, and each break has " _" before it, so the result still
	''' reads as one VB statement. compileBasicMacros later turns the vbCr into $EOL$. Every ", " in
	''' the remaining text is broken. Example: "Function F(ByVal a As Integer, ByVal b As String) As
	''' Long" becomes "Function F( _", "   ByVal a As Integer, _", "   ByVal b As String _" and ")
	''' As Long".
	''' </summary>
	Public Shared Function normalizeDeclaration( _
		ByVal decl As String _
		) As String
		
		' Format the declaration: a leading attribute goes on its own line,
		' and each parameter goes on its own line
		
		Dim str As String = ""
		
		Dim lBracket As Integer
		
		decl = Globals.LTrimAlsoTabs(decl)
		
		' GROUP: Situation tests
		
		If Left(decl, 1) = "<" Then
			
			' Separate the leading attribute from the declaration
			Dim n As Integer
			' The leading attribute is cut off before the commas are replaced, so its own
			' arguments are not split. It ends at the first ">" outside quotes. Without one, the
			' whole text is treated as the declaration.
			n = findTokenNotInQuote(decl, ">", 1)
			If n > 0 Then
				str = Left(decl, n)
				decl = Mid(decl, n + 1)
				decl = Globals.LTrimAlsoTabs(decl)
			Else
				str = ""
			End If
		End If
		
		' GROUP: Substitution patterns
		' Find the start of the input parameter list
		lBracket = InStr(decl, "(")
		
		' Only the first "(" starts the parameter list, and only that one is replaced. Later
		' parentheses, like array bounds or a call in a default value, stay where they are.
		If lBracket > 0 Then
			' "()" means an empty parameter list, so nothing is broken.
			If Mid(decl, lBracket, 2) = "()" Then
				' empty parameter list: nothing to format
			Else
				' VB way to break lines
				decl = Replace(decl, "(", "( _" & vbCr & "   ", 1, 1)
				
				' Search the ")" closing parenthesis that matches the
				' parameter list's open parenthesis
				
				Dim parLevel As Integer
				
				Dim curChar As String
				
				parLevel = 1 ' assume that one unmatched "(" is present
				' After this loop lBracket holds the position of the ")" that matches the opening
				' one, so nested parentheses such as "a() As Integer" do not end the list early.
				' Replace with a start position returns only the text from that position on, which
				' is why the Left part is put back in front.
				For	lBracket = lBracket + 1 To Len(decl)
					curChar = Mid(decl, lBracket, 1)
					
					If curChar = "(" Then
						parLevel = parLevel + 1 ' new unmatched "("
					ElseIf curChar = ")" Then
						parLevel = parLevel - 1 ' new matched ")"
						If parLevel = 0 Then
							' lBracket is the index of the ")"
							Exit For
						End If
					End If
				Next 
				' Insert the "new line" in proximity of the closing bracket
				decl = Left(decl, lBracket - 1) & Replace(decl, ")", " _" & vbCr & ")", lBracket, 1)
			End If
		End If
		
		' Substitute the comma with comma-lines in the parameters section
		decl = Replace(decl, ", ", ", _" & vbCr & "   ")
		
		' The attribute precedes the declaration
		If str <> "" Then
			' The attribute goes on its own line in front of the formatted declaration.
			decl = str & " _" & vbCr & decl
		End If
		
		normalizeDeclaration = decl
	End Function
	

	Public Shared Function getWholeLine(ByVal line As Integer, ByVal ep As EditPoint) As String
		' Extract the whole logical source line, joining the lines continued by " _"
		
		Dim line2 As Integer
		Dim str As String
		str = ""
		
		Dim first As Integer
		first = getFirstLine(ep, line)
		line2 = first
		
		' ep only serves to read lines and detect the end of the document, and it is moved down
		' here. getDeclaration passes startPoint, which is already a copy. If ep starts at the end
		' of the document, the result is empty.
		While ep.AtEndOfDocument = False
			str = str & LTrimAlsoTabs(getLine(line2, ep))
			
			ep.LineDown(1)
			If Right(getLine(line2, ep), 2) = " _" Then
				' This drops the "_" but keeps the space before it, which separates the joined
				' pieces.
				str = Left(str, Len(str) - 1)
				line2 = line2 + 1
			Else
				Exit While
			End If
		End While
		getWholeLine = str
	End Function
	
	Public Shared Function getFirstLine(ByVal ep As EditPoint, ByVal line As Integer) As Integer
		Dim i As Integer
		' The loop walks up while the line above ends in " _". It returns 1 when every line above
		' is a continuation.
		For i = line To 2 Step -1
			If Right(getLine(i - 1, ep), 2) = " _" Then
			Else
				getFirstLine = i
				Exit Function
			End If
		Next 
		getFirstLine = 1
	End Function
	
	Public Shared Function getExpressionLastEp(ByVal ep As EditPoint) As EditPoint
		Dim ept As EditPoint
		ept = ep.CreateEditPoint
		' This works on a copy, so ep is not moved. The result sits at the end of the statement's
		' last physical line.
		ept.MoveToAbsoluteOffset(ep.AbsoluteCharOffset)
		While (ept.AtEndOfDocument = False)
			If Right(getLine(ept.Line, ept), 2) <> " _" Then
				ept.EndOfLine()
				Exit While
			Else
				ept.LineDown(1)
			End If
		End While
		
		getExpressionLastEp = ept
	End Function
	
	Protected Shared Function getLine(ByVal lineNumber As Integer, ByVal ep As EditPoint) As String
		' Copied from Comment class
		
		Try
			getLine = ""
			' GetLines(n, n + 1) reads line n alone.
			getLine = ep.GetLines(lineNumber, lineNumber + 1)
			' remove the trailing CR char
			If Right(getLine, 1) = vbCr Then
				getLine = Left(getLine, Len(getLine) - 1)
			End If
		Catch ex As Exception
		End Try
	End Function
	
	Public Class WrapperComparer
		Implements IComparer
		Public Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements IComparer.Compare
			Dim s As String = ""
			Dim s1 As String = ""
			Try
				Compare = 0
				Dim m As Wrapper
				Dim m1 As Wrapper
				m = CType(a, Wrapper)
				m1 = CType(b, Wrapper)
				If TypeName(m) = "Snamespace" Then
					s = m.fullName
				Else
					s = m.name
				End If
				If TypeName(m1) = "Snamespace" Then
					s1 = m1.fullName
				Else
					s1 = m1.name
				End If
				' Namespaces sort by full name and everything else by simple name. A failed cast
				' counts as equal.
				Compare = StrComp(s, s1)
			Catch ex As Exception
			End Try
		End Function
	End Class
	
	Public Shared Function sortWrappers(ByVal items As Collection) _
	As Collection
		' Return a sorted collection of wrappers
		
		' Generate an array of the same objects - length and type
		' and sort this array.
		
		Dim j As Integer
		Dim i As Integer
		Dim arr() As Wrapper
		Dim c As Collection
		c = New Collection
		
		Try
			j = items.Count
			If j = 0 Then
				' The result is always a new Collection, never the input, and it is empty for an
				' empty input.
				Return c
			End If
			ReDim arr(j - 1)
			For	i = 0 To j - 1
				' Collection items are 1-based; the array is 0-based.
				arr(i) = CType(items.Item(i + 1), Wrapper)
			Next 
			Array.Sort(arr, New WrapperComparer)
			For	i = 0 To j - 1
				c.Add(arr(i))
			Next 
		Catch ex As Exception
		End Try
		Return c
		
	End Function
	
End Class
