' Part of VSHost, the stand-in for Visual Studio .NET. The automation model that the host hands to
' the add-in (EnvDTE's DTE, Solution, Project, ProjectItem, Globals, Events ...), holding only what
' the add-in calls.
Imports System.Xml
Imports Extensibility
Imports Microsoft.Office.Core

''' <summary>
''' The development environment: the open solution, the active document, the command bars and
''' the events, and the loaded add-in.
''' </summary>
Public Class HostDTE
    Inherits StandIn

    Public ReadOnly Solution As New HostSolution
    Public ReadOnly CommandBars As New CommandBars
    Public ReadOnly Events As New HostEvents
    Public ReadOnly Globals As HostGlobals
    Public ActiveDocument As HostDocument
    Private addIn As IDTExtensibility2

    Public Sub New()
        Globals = New HostGlobals(Me, IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VSHost", "globals.xml"))
        ' Only these three command bars exist in this stub, whereas Visual Studio provides many
        ' more.
        CommandBars.Add("Tools", 1)
        CommandBars.Add("Standard", 2)
        CommandBars.Add("Code Window", 3)
    End Sub

    ''' <summary>
    ''' Opens a solution (.sln) or a single project (.vbproj) and makes a document active: the
    ''' given file, else the first code file.
    ''' </summary>
    Public Shared Function open(ByVal path As String, Optional ByVal file As String = Nothing) As HostDTE
        Dim dte As New HostDTE
        path = IO.Path.GetFullPath(path)
        If IO.Path.GetExtension(path).ToLower() = ".sln" Then
            dte.Solution.fullPath = path
            Dim re As New Text.RegularExpressions.Regex("^Project\(""[^""]*""\)\s*=\s*""[^""]*""\s*,\s*""([^""]+\.vbproj)""")
            For Each line As String In IO.File.ReadAllLines(path)
                Dim m As Text.RegularExpressions.Match = re.Match(line)
                If m.Success Then dte.Solution.Projects.add(New HostProject(dte, IO.Path.Combine(IO.Path.GetDirectoryName(path), m.Groups(1).Value.Replace("\", "/"))))
            Next
        Else
            dte.Solution.fullPath = IO.Path.ChangeExtension(path, ".sln")
            dte.Solution.Projects.add(New HostProject(dte, path))
        End If
        For Each p As HostProject In dte.Solution.Projects
            For Each item As HostProjectItem In p.ProjectItems
                If dte.ActiveDocument Is Nothing And file Is Nothing OrElse Not file Is Nothing AndAlso IO.Path.GetFullPath(file) = item.path Then
                    dte.ActiveDocument = item.Document
                End If
            Next
        Next
        Return dte
    End Function

    Public Function GetObject(ByVal name As String) As Object
        If name = "VBProjects" Then Return Solution.Projects
        Throw New ArgumentException("No object " & name)
    End Function

    Public ReadOnly Property VBProjects() As HostCollection
        Get
            Return Solution.Projects
        End Get
    End Property

    ''' <summary>
    ''' The project of the active document.
    ''' </summary>
    Public ReadOnly Property ActiveSolutionProjects() As Object
        Get
            ' Visual Studio fills ActiveSolutionProjects from the projects selected in Solution
            ' Explorer. This stub returns only the active document's project, or an empty array
            ' when no document is active.
            If ActiveDocument Is Nothing Then Return New Object() {}
            Return New Object() {ActiveDocument.item.ContainingProject}
        End Get
    End Property

    Public ReadOnly Property Properties(ByVal category As String, ByVal page As String) As HostProperties
        Get
            Dim props As New HostProperties
            ' Only the FontsAndColors/TextEditor page has values here, and they are fixed rather
            ' than the user's Tools Options settings. Any other page gives an empty collection.
            If category = "FontsAndColors" And page = "TextEditor" Then
                props.add("FontFamily", "Courier New")
                props.add("FontCharacterSet", 1)
                props.add("FontSize", 10)
                props.add("FontsAndColorsItems", New HostFontsAndColors)
            End If
            Return props
        End Get
    End Property

    ''' <summary>
    ''' Creates the add-in by its ProgId and connects it, as Visual Studio does after start-up.
    ''' </summary>
    Public Sub connectAddIn()
        Reflection.Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VBdocmanNET.dll"))
        addIn = CType(CreateObject("VBdocmanNET.Connect"), IDTExtensibility2)
        Dim custom As Array = New Object() {}
        addIn.OnConnection(proxy, ext_ConnectMode.ext_cm_AfterStartup, New HostAddIn().proxy, custom)
        addIn.OnStartupComplete(custom)
    End Sub

    Public Sub disconnectAddIn()
        If addIn Is Nothing Then Exit Sub
        Dim custom As Array = New Object() {}
        addIn.OnBeginShutdown(custom)
        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
        addIn = Nothing
    End Sub

    ''' <summary>
    ''' The control of that caption on any command bar, or Nothing.
    ''' </summary>
    Public Function findButton(ByVal caption As String) As CommandBarControl
        For Each bar As CommandBar In CommandBars
            For Each ctl As CommandBarControl In bar.Controls
                If ctl.Caption = caption Then Return ctl
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A click on a button: raises Click on the events object that the add-in got for it.
    ''' </summary>
    Public Sub click(ByVal control As CommandBarControl)
        Events.CommandBarEvents(control).raiseClick(control)
    End Sub
End Class

Public Class HostAddIn
    Inherits StandIn
End Class

Public Class HostSolution
    Inherits StandIn

    Friend fullPath As String
    Public ReadOnly Projects As New HostCollection

    Public ReadOnly Property FullName() As String
        Get
            Return fullPath.Replace("/", "\")
        End Get
    End Property
End Class


''' <summary>
''' A 1-based list of the host's projects, project items or code elements, also found by name.
''' </summary>
Public Class HostCollection
    Inherits StandIn
    Implements IEnumerable

    Private ReadOnly list As New ArrayList

    Friend Sub add(ByVal element As Object)
        list.Add(element)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return list.Count
        End Get
    End Property

    Public Function Item(ByVal index As Object) As Object
        If TypeOf index Is String Then
            For Each element As Object In list
                If CStr(CallByName(element, "Name", CallType.Get)) = CStr(index) Then Return element
            Next
            Throw New ArgumentException("No element " & CStr(index))
        End If
        Return list(CInt(index) - 1)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return list.GetEnumerator()
    End Function
End Class

''' <summary>
''' A VB project: its code files are the Compile items of the project file or, where it lists
''' none, the .vb files below its folder. Its Globals are kept in a file beside it.
''' </summary>
Public Class HostProject
    Inherits StandIn

    Public ReadOnly Name As String
    ''' <summary>
    ''' Kind is the same fixed value for every project in this stub, while Visual Studio reports
    ''' each project's own kind.
    ''' </summary>
    Public ReadOnly Kind As String = "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"
    Public ReadOnly DTE As HostDTE
    Public ReadOnly ProjectItems As New HostCollection
    Public ReadOnly Properties As New HostProperties
    Public ReadOnly Globals As HostGlobals
    Private ReadOnly path As String
    Friend ReadOnly rootNamespace As String
    Friend ReadOnly rootNamespaceElement As New HostCodeElement

    Public Sub New(ByVal dte As HostDTE, ByVal path As String)
        Me.DTE = dte
        Me.path = path
        Name = IO.Path.GetFileNameWithoutExtension(path)
        Globals = New HostGlobals(dte, path & ".globals.xml")
        Dim doc As New XmlDocument
        doc.Load(path)
        Dim folder As String = IO.Path.GetDirectoryName(path)
        Dim files As New List(Of String)
        For Each node As XmlElement In doc.GetElementsByTagName("*")
            Dim include As String = node.GetAttribute(If(node.HasAttribute("RelPath"), "RelPath", "Include"))
            If (node.LocalName = "Compile" Or node.GetAttribute("BuildAction") = "Compile") And include <> "" Then
                files.Add(IO.Path.Combine(folder, include.Replace("\", "/")))
            End If
        Next
        If files.Count = 0 Then
            For Each f As String In IO.Directory.GetFiles(folder, "*.vb", IO.SearchOption.AllDirectories)
                Dim relative As String = f.Substring(folder.Length)
                If Not relative.StartsWith("/bin/") And Not relative.StartsWith("/obj/") Then files.Add(f)
            Next
        End If
        For Each f As String In files
            ProjectItems.add(New HostProjectItem(Me, IO.Path.GetFullPath(f)))
        Next
        Dim assemblyName As String = setting(doc, "AssemblyName", Name)
        Dim exe As Boolean = setting(doc, "OutputType", "Library").ToLower().EndsWith("exe")
        rootNamespace = setting(doc, "RootNamespace", Name)
        ' Only these four properties are filled here, whereas Visual Studio offers many more for
        ' each project.
        Properties.add("AssemblyName", assemblyName)
        Properties.add("RootNamespace", rootNamespace)
        Properties.add("OutputFileName", assemblyName & If(exe, ".exe", ".dll"))
        Properties.add("FullPath", folder.Replace("/", "\") & "\")
        rootNamespaceElement.Kind = EnvDTE.vsCMElement.vsCMElementNamespace
        rootNamespaceElement.Name = rootNamespace
        rootNamespaceElement.rootOf = Me
    End Sub

    ''' <summary>
    ''' A setting of the project file, as element (MSBuild) or attribute (Visual Studio .NET).
    ''' </summary>
    Private Shared Function setting(ByVal doc As XmlDocument, ByVal name As String, ByVal fallback As String) As String
        Dim nodes As XmlNodeList = doc.GetElementsByTagName(name)
        If nodes.Count > 0 Then Return nodes(0).InnerText
        For Each node As XmlElement In doc.GetElementsByTagName("*")
            If node.HasAttribute(name) Then Return node.GetAttribute(name)
        Next
        Return fallback
    End Function

    Public ReadOnly Property FullName() As String
        Get
            Return path.Replace("/", "\")
        End Get
    End Property

    ''' <summary>
    ''' The type of the project with that full or short name, or Nothing.
    ''' </summary>
    Friend Function findType(ByVal typeName As String) As HostCodeElement
        For Each item As HostProjectItem In ProjectItems
            Dim found As HostCodeElement = findType(item.FileCodeModel.CodeElements, typeName)
            If Not found Is Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Function findType(ByVal elements As HostCollection, ByVal typeName As String) As HostCodeElement
        For Each el As HostCodeElement In elements
            If el.IsCodeType AndAlso (el.FullName = typeName Or el.Name = typeName Or el.FullName.EndsWith("." & typeName)) Then Return el
            If el.IsCodeType Or el.Kind = EnvDTE.vsCMElement.vsCMElementNamespace Then
                Dim found As HostCodeElement = findType(el.Members, typeName)
                If Not found Is Nothing Then Return found
            End If
        Next
        Return Nothing
    End Function
End Class


Public Class HostProjectItem
    Inherits StandIn

    Friend ReadOnly path As String
    Public ReadOnly ContainingProject As HostProject
    ''' <summary>
    ''' ProjectItems stays empty in this stub, so no file has nested items, as dependent files can
    ''' in Visual Studio.
    ''' </summary>
    Public ReadOnly ProjectItems As New HostCollection
    Public ReadOnly FileCodeModel As HostFileCodeModel
    Private doc As HostDocument

    Public Sub New(ByVal project As HostProject, ByVal path As String)
        ContainingProject = project
        Me.path = path
        FileCodeModel = New HostFileCodeModel(Me)
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return IO.Path.GetFileName(path)
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return path.Replace("/", "\")
        End Get
    End Property

    Public ReadOnly Property FileNames(ByVal index As Short) As String
        Get
            ' The index is ignored here and the item's own full name is always returned, whereas
            ' Visual Studio returns the file at that index.
            Return FullName
        End Get
    End Property

    ''' <summary>
    ''' The open document of this file, opened on first use.
    ''' </summary>
    Public ReadOnly Property Document() As HostDocument
        Get
            If doc Is Nothing Then doc = New HostDocument(Me, path)
            Return doc
        End Get
    End Property
End Class

''' <summary>
''' Named values kept for the environment or a project; the persisting ones are written to a file
''' at every change and read back when the host starts.
''' </summary>
Public Class HostGlobals
    Inherits StandIn

    Public ReadOnly DTE As HostDTE
    Private ReadOnly file As String
    Private ReadOnly values As New Dictionary(Of String, Object)
    Private ReadOnly persisting As New List(Of String)

    Public Sub New(ByVal dte As HostDTE, ByVal file As String)
        Me.DTE = dte
        Me.file = file
        If IO.File.Exists(file) Then
            Dim doc As New XmlDocument
            doc.Load(file)
            For Each node As XmlElement In doc.DocumentElement.ChildNodes
                values(node.GetAttribute("name")) = node.InnerText
                persisting.Add(node.GetAttribute("name"))
            Next
        End If
    End Sub

    Public ReadOnly Property VariableNames() As Object
        Get
            Return New List(Of Object)(values.Keys).ToArray()
        End Get
    End Property

    Public Function VariableExists(ByVal name As String) As Boolean
        Return values.ContainsKey(name)
    End Function

    Public Property VariableValue(ByVal name As String) As Object
        Get
            If Not values.ContainsKey(name) Then Throw New ArgumentException("No variable " & name)
            Return values(name)
        End Get
        Set(ByVal value As Object)
            values(name) = value
            If persisting.Contains(name) Then save()
        End Set
    End Property

    Public Property VariablePersists(ByVal name As String) As Boolean
        Get
            Return persisting.Contains(name)
        End Get
        Set(ByVal value As Boolean)
            persisting.Remove(name)
            If value Then persisting.Add(name)
            save()
        End Set
    End Property

    Private Sub save()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
        Using w As XmlWriter = XmlWriter.Create(file, New XmlWriterSettings With {.Indent = True})
            w.WriteStartElement("globals")
            For Each name As String In persisting
                w.WriteStartElement("variable")
                w.WriteAttributeString("name", name)
                w.WriteString(CStr(values(name)))
                w.WriteEndElement()
            Next
            w.WriteEndElement()
        End Using
    End Sub
End Class

Public Class HostProperties
    Inherits StandIn

    Private ReadOnly list As New Dictionary(Of String, HostProperty)

    Friend Sub add(ByVal name As String, ByVal value As Object)
        list(name) = New HostProperty(value)
    End Sub

    Public Function Item(ByVal index As Object) As HostProperty
        Return list(CStr(index))
    End Function
End Class

Public Class HostProperty
    Inherits StandIn

    Public ReadOnly Value As Object

    Public Sub New(ByVal value As Object)
        Me.Value = value
    End Sub

    Public ReadOnly Property [Object]() As Object
        Get
            Return Value
        End Get
    End Property
End Class

''' <summary>
''' The text editor's colours: comments green on white.
''' </summary>
Public Class HostFontsAndColors
    Inherits StandIn

    Public Function Item(ByVal index As Object) As HostColorableItems
        ' The name is ignored, so every item is the same green-on-white, non-bold entry. Visual
        ' Studio returns the named item with the user's colours.
        Return New HostColorableItems
    End Function
End Class

Public Class HostColorableItems
    Inherits StandIn

    Public ReadOnly Foreground As UInteger = &H8000UI
    Public ReadOnly Background As UInteger = &HFFFFFFUI
    Public ReadOnly Bold As Boolean = False
End Class

Public Class HostEvents
    Inherits StandIn

    Private ReadOnly buttons As New Dictionary(Of Object, HostCommandBarEvents)
    Public ReadOnly SelectionEvents As New HostSelectionEvents
    Public ReadOnly SolutionEvents As New HostSolutionEvents
    Private ReadOnly windows As New HostWindowEvents
    Private ReadOnly references As New HostReferencesEvents

    Public ReadOnly Property CommandBarEvents(ByVal control As Object) As HostCommandBarEvents
        Get
            If Not buttons.ContainsKey(control) Then buttons(control) = New HostCommandBarEvents
            Return buttons(control)
        End Get
    End Property

    Public ReadOnly Property WindowEvents(Optional ByVal window As Object = Nothing) As HostWindowEvents
        Get
            ' The window argument is ignored, and the returned object declares no events. In
            ' Visual Studio, WindowEvents raise window activation, creation and closing, filtered
            ' to the given window.
            Return windows
        End Get
    End Property

    Public Function GetObject(ByVal name As String) As Object
        If name = "VBReferencesEvents" Then Return references
        Throw New ArgumentException("No object " & name)
    End Function
End Class

Public Class HostCommandBarEvents
    Inherits StandIn

    Public Event Click As EnvDTE._dispCommandBarControlEvents_ClickEventHandler

    Friend Sub raiseClick(ByVal control As Object)
        Dim handled, cancelDefault As Boolean
        RaiseEvent Click(control, handled, cancelDefault)
    End Sub
End Class

Public Class HostSelectionEvents
    Inherits StandIn

    Public Event OnChange As EnvDTE._dispSelectionEvents_OnChangeEventHandler

    Friend Sub raiseOnChange()
        RaiseEvent OnChange()
    End Sub
End Class

Public Class HostSolutionEvents
    Inherits StandIn

    ''' <summary>
    ''' Nothing in this stub raises ProjectAdded, which Visual Studio raises when a project joins
    ''' the solution.
    ''' </summary>
    Public Event ProjectAdded As EnvDTE._dispSolutionEvents_ProjectAddedEventHandler
End Class

Public Class HostWindowEvents
    Inherits StandIn
End Class

Public Class HostReferencesEvents
    Inherits StandIn

    ''' <summary>
    ''' Nothing in this stub raises ReferenceAdded, which Visual Studio raises when a reference is
    ''' added to a project.
    ''' </summary>
    Public Event ReferenceAdded As VSLangProj._dispReferencesEvents_ReferenceAddedEventHandler
End Class
