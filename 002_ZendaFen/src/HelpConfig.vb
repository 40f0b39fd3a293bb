' Reads and rewrites two binary help-registration files: a per-namespace .hxn file of title,
' filter, location and plug-in records, and the nslist.hxl list of namespaces. Every record is a
' tag integer, a length integer and then its fields. The writer classes emit records through
' ConfigWriter, and the reader classes parse them back, noting where each record starts and how
' many bytes it spans. Removal parses a backup copy to find that span and hands it to
' removeByteBlock on the live file; adding first removes any earlier record of the same name and
' then appends. The Shared entry points open the file, keep a backup, and restore it when a step
' returns -1 or throws.
Imports System.IO

''' <summary>
''' Builds and edits .hxn files. The instance methods work on the stream given to the constructor,
''' and the Shared methods open that stream themselves.
''' </summary>
Friend Class HXNWriter
    Inherits ConfigWriter
    Sub New(ByVal targetStream As FileStream)
        MyBase.New(targetStream)
    End Sub


    ''' <summary>
    ''' Writes one title record with tag 5. It returns 0 on success and -1 if any write throws, in
    ''' which case the part already written stays in the stream.
    ''' </summary>
    Public Function writeTitle(ByVal title As HelpTitle) As Integer
        Try
            ' Set before any write, so an exception caught below leaves -1 as the result.
            writeTitle = -1

            writeInteger(&H5) 'write Title marker
            writeInteger(title.totalLength)
            writeString(title.name)
            writeString(title.titleFile)
            writeString(title.indexFile)
            writeString(title.queryFile)
            writeString(title.attrFile)
            writeInteger(title.langID)
            ' These five integers fill the slots that readTitle reads back as totalRec, currRec
            ' and three flags; this writer always writes 1, 1, 0, 0, 0.
            writeInteger(1)
            writeInteger(1)
            writeInteger(0)
            writeInteger(0)
            writeInteger(0)

            writeTitle = 0

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Writes a filter record with tag 3: its name and its query string. The result follows the
    ''' same 0 / -1 rule as writeTitle.
    ''' </summary>
    Public Function writeFilter(ByVal filter As HelpFilter) As Integer
        Try
            writeFilter = -1

            writeInteger(&H3) 'write Filter marker
            writeInteger(filter.totalLength)
            writeString(filter.name)
            writeString(filter.query)

            writeFilter = 0

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Writes a locations record with tag 6: the numeric ID, then both location strings.
    ''' </summary>
    Public Function writeLocations(ByVal loc As HelpLocations) As Integer
        Try
            writeLocations = -1

            writeInteger(&H6) 'write Locations marker
            writeInteger(loc.totalLength)
            writeInteger(loc.ID)
            writeString(loc.location1)
            writeString(loc.location2)

            writeLocations = 0

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Writes a plug-in record with tag 4. Its three path fields are stored with forward slashes.
    ''' </summary>
    Public Function writePlugin(ByVal plugin As HelpPlugin) As Integer
        Try
            writePlugin = -1

            writeInteger(&H4) 'write Plugin marker
            writeInteger(plugin.totalLength)
            writeString(plugin.nestedNamespace)
            ' For example, a path with backslash separators is stored with forward slashes in
            ' their place, so the stored record never keeps Windows separators.
            writeString(Replace(plugin.parentTOC, "\", "/"))
            writeString(Replace(plugin.nestedTOC, "\", "/"))
            writeString(Replace(plugin.nestedHxA, "\", "/"))

            writePlugin = 0
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Removes the first plug-in record whose nested namespace equals nsName from the file behind
    ''' this writer's stream.
    ''' </summary>
    Public Function removePluginFromHXN(ByVal nsName As String) As Integer
        Dim strmRead As FileStream
        Dim hxnFile As String = ""

        Try
            ' Returns 1 when no matching plug-in exists and -1 when the file cannot be parsed or an
            ' error occurs. Otherwise it returns the result of removeByteBlock.
            removePluginFromHXN = 1 'default if no remove is performed
            hxnFile = stream.Name
            ' The Shared callers open the live stream write-only, so the records are parsed from
            ' the backup copy made here.
            backupFile(hxnFile)
            strmRead = File.OpenRead(getBackupFileName(hxnFile))
            Dim hxnR As New HXNReader(strmRead)
            ' A file that does not parse fully is treated as an error rather than as a file with
            ' no match, so nothing is cut from it.
            If hxnR.readAllStructures = -1 Then
                removePluginFromHXN = -1
                strmRead.Close()
                deleteBackupFile(hxnFile)
                Exit Function
            End If
            Dim plugin As HelpPlugin = hxnR.getPlugin(nsName)
            strmRead.Close()
            If plugin Is Nothing Then
                deleteBackupFile(hxnFile)
                Exit Function
            End If
            ' The offset and length come from readPlugin, so the block covers the whole record
            ' including its tag and length integers.
            removePluginFromHXN = removeByteBlock(plugin.originalStreamPosition, plugin.originalLength)


        Catch ex As Exception
            removePluginFromHXN = -1
            ' strmRead may still be Nothing if the failure came before it was opened, so its Close
            ' is guarded separately.
            Try
                strmRead.Close()
            Catch ex1 As Exception
            End Try

        End Try
        ' After a failure the backup stays for the caller, which restores the file from it once
        ' its stream is closed.
        If removePluginFromHXN <> -1 Then deleteBackupFile(hxnFile)
    End Function

    ''' <summary>
    ''' Removes a nested namespace's plug-in entry from parentNamespace.hxn in helpConfigFolder.
    ''' Returns 0 on success and -1 on any failure, after restoring the file from its backup.
    ''' </summary>
    Public Shared Function removePlugin(ByVal nestedNamespace As String, ByVal parentNamespace As String, ByVal helpConfigFolder As String) As Integer
        Dim strm As FileStream
        Dim hxnFile As String = ""

        Try
            removePlugin = -1
            hxnFile = parentNamespace & ".hxn"
            hxnFile = System.IO.Path.Combine(helpConfigFolder, hxnFile)
            backupFile(hxnFile)
            ' The file is opened for writing but shared for reading, which lets the removal read
            ' the backup copy while this handle stays open.
            strm = New FileStream(hxnFile, FileMode.Open, FileAccess.Write, FileShare.Read)
            Dim hxnW As New HXNWriter(strm)
            ' A result of 1 (no such plug-in) counts as success here, so removing a missing entry
            ' still returns 0.
            If hxnW.removePluginFromHXN(nestedNamespace) = -1 Then
                Try : strm.Close() : Catch ex As Exception : End Try
                restoreFromBackupFile(hxnFile)
                deleteBackupFile(hxnFile)
                Exit Function
            End If

            strm.Close()

            removePlugin = 0

            deleteBackupFile(hxnFile)

        Catch ex As Exception
            Try
                strm.Close()
            Catch ex1 As Exception
            End Try
            restoreFromBackupFile(hxnFile)
            deleteBackupFile(hxnFile)
        End Try
    End Function

    ''' <summary>
    ''' Adds or replaces a plug-in entry. Any existing record for nestedNamespace is removed first,
    ''' so the file keeps one entry per nested namespace. An empty parentHxT or nestedHxT is filled
    ''' from nslist.hxl when possible.
    ''' </summary>
    Public Function addPlugin(ByVal nestedNamespace As String, ByVal parentHxT As String, ByVal nestedHxT As String, ByVal nestedHxA As String) As Integer
        Try
            addPlugin = -1

            ' Only -1 stops the add; a result of 1 just means there was no earlier entry to drop.
            If removePluginFromHXN(nestedNamespace) = -1 Then
                Exit Function
            End If

            Dim strmRead As FileStream
            Dim nsNested As HelpNamespace = Nothing
            Dim nsParent As HelpNamespace = Nothing
            'open the nslist.hxl file to grab the Hxt files
            Try
                ' nslist.hxl is expected in the same folder as the .hxn file. If it is missing or
                ' unreadable, the inner Catch leaves both namespaces as Nothing and the given TOC
                ' paths are used unchanged.
                Dim hxlFile As String = Path.Combine(New FileInfo(stream.Name).Directory.FullName, "nslist.hxl")
                strmRead = New FileStream(hxlFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim hxlRNested As New HXLReader(strmRead)
                nsNested = hxlRNested.getNamespace(nestedNamespace)
                ' readAllNamespaces consumes the stream from its current position, so the stream
                ' is rewound before the second lookup.
                strmRead.Seek(0, SeekOrigin.Begin)
                Dim hxlRParent As New HXLReader(strmRead)
                ' The parent namespace name is taken from the .hxn file name, for example
                ' MyHelp.hxn gives MyHelp.
                nsParent = hxlRParent.getNamespace(IO.Path.GetFileNameWithoutExtension(stream.Name))
                strmRead.Close()
            Catch ex As Exception
            End Try


            Dim plugin As New HelpPlugin()
            plugin.nestedNamespace = nestedNamespace
            If parentHxT = "" AndAlso Not nsParent Is Nothing Then parentHxT = nsParent.getTOCFile
            plugin.parentTOC = parentHxT
            If nestedHxT = "" AndAlso Not nsNested Is Nothing Then nestedHxT = nsNested.getTOCFile
            plugin.nestedTOC = nestedHxT
            plugin.nestedHxA = nestedHxA

            ' Positions the stream at the end so the new record is appended after every existing
            ' one.
            stream.Seek(0, SeekOrigin.End)
            backupFile(stream.Name)
            addPlugin = writePlugin(plugin)
            ' A record cut short is undone by the caller's restore, so the backup stays then.
            If addPlugin <> -1 Then deleteBackupFile(stream.Name)

        Catch ex As Exception
            restoreFromBackupFile(stream.Name)
            deleteBackupFile(stream.Name)
        End Try
    End Function

    ''' <summary>
    ''' Opens parentNamespace.hxn in helpConfigFolder and adds the given plug-in through the
    ''' instance addPlugin. Returns 0 on success; on -1 or an exception it closes the file and
    ''' restores it from the backup.
    ''' </summary>
    Public Shared Function addPlugin(ByVal plugin As HelpPlugin, ByVal parentNamespace As String, ByVal helpConfigFolder As String) As Integer
        Dim strm As FileStream
        Dim hxnFile As String = ""

        Try
            addPlugin = -1
            hxnFile = parentNamespace & ".hxn"
            hxnFile = System.IO.Path.Combine(helpConfigFolder, hxnFile)
            backupFile(hxnFile)
            strm = New FileStream(hxnFile, FileMode.Open, FileAccess.Write, FileShare.Read)
            Dim hxnW As New HXNWriter(strm)

            If hxnW.addPlugin(plugin.nestedNamespace, plugin.parentTOC, plugin.nestedTOC, plugin.nestedHxA) = -1 Then
                ' The stream is closed before the restore because the restore has to replace the
                ' file that this handle holds.
                Try : strm.Close() : Catch ex As Exception : End Try
                restoreFromBackupFile(hxnFile)
                deleteBackupFile(hxnFile)
                Exit Function
            End If

            strm.Close()

            addPlugin = 0

            deleteBackupFile(hxnFile)

        Catch ex As Exception
            Try
                strm.Close()
            Catch ex1 As Exception
            End Try
            restoreFromBackupFile(hxnFile)
            deleteBackupFile(hxnFile)
        End Try
    End Function

    ''' <summary>
    ''' Creates or overwrites the .hxn file for namespace ns. It writes the header, every title,
    ''' every filter, and one locations record, stopping and restoring the old file at the first
    ''' failure. Returns 0 on success and -1 otherwise.
    ''' </summary>
    Public Shared Function createHXN(ByVal ns As HelpNamespace, ByVal titles As Collection, ByVal filters As Collection, ByVal helpConfigFolder As String) As Integer
        Dim strm As FileStream
        Dim hxnFile As String = ""

        Try
            createHXN = -1
            hxnFile = ns.namespaceName & ".hxn"
            hxnFile = System.IO.Path.Combine(helpConfigFolder, hxnFile)
            backupFile(hxnFile)
            ' FileMode.Create truncates an existing file, which is why the backup is taken first.
            strm = New FileStream(hxnFile, FileMode.Create, FileAccess.Write, FileShare.Read)

            Dim hxnW As New HXNWriter(strm)
            'write the header
            hxnW.writeInteger(4)
            ' Together with the 4 above, these make the four-integer header that readAllStructures
            ' checks: tag 4 followed by three integers it reads but ignores.
            hxnW.writeInteger(0)
            hxnW.writeInteger(0)
            hxnW.writeInteger(0)

            'write the titles
            For Each title As HelpTitle In titles
                ' titles must hold only HelpTitle objects; any other item makes the For Each cast
                ' throw, which the outer Catch handles by restoring.
                If hxnW.writeTitle(title) = -1 Then
                    Try : strm.Close() : Catch ex As Exception : End Try
                    restoreFromBackupFile(hxnFile)
                    deleteBackupFile(hxnFile)
                    Exit Function
                End If
            Next

            'write all filters
            Dim filter As HelpFilter
            For Each filter In filters
                If hxnW.writeFilter(filter) = -1 Then
                    Try : strm.Close() : Catch ex As Exception : End Try
                    restoreFromBackupFile(hxnFile)
                    deleteBackupFile(hxnFile)
                    Exit Function
                End If
            Next

            'write the locations
            Dim loc As New HelpLocations()
            ' A single locations record with ID 1 is written, and both of its locations point at
            ' the namespace's help folder.
            loc.ID = 1
            loc.location1 = ns.getHelpFolder()
            loc.location2 = loc.location1
            If hxnW.writeLocations(loc) = -1 Then
                Try : strm.Close() : Catch ex As Exception : End Try
                restoreFromBackupFile(hxnFile)
                deleteBackupFile(hxnFile)
                Exit Function
            End If

            strm.Close()

            createHXN = 0

            deleteBackupFile(hxnFile)

        Catch ex As Exception
            Try
                strm.Close()
            Catch ex1 As Exception
            End Try
            restoreFromBackupFile(hxnFile)
            deleteBackupFile(hxnFile)
        End Try
    End Function

End Class

''' <summary>
''' Parses an .hxn stream into four collections. It must start at the file header
''' (readAllStructures) or at a record boundary (readNextStructure or a readX call).
''' </summary>
Friend Class HXNReader
    Inherits ConfigReader

    ''' <summary>
    ''' Titles and filters are keyed by name and locations by ID text; plug-ins are stored without a
    ''' key, so getPlugin searches them one by one.
    ''' </summary>
    Private mtitles As New Collection
    Private mfilters As New Collection
    Private mlocs As New Collection
    Private mplugins As New Collection
    Sub New(ByVal sourceStream As Stream)
        MyBase.New(sourceStream)

    End Sub

    Public Property titles() As Collection
        Get
            Return mtitles
        End Get
        Set(ByVal Value As Collection)
            mtitles = Value
        End Set
    End Property

    Public Property filters() As Collection
        Get
            Return mfilters
        End Get
        Set(ByVal Value As Collection)
            mfilters = Value
        End Set
    End Property

    Public Property locations() As Collection
        Get
            Return mlocs
        End Get
        Set(ByVal Value As Collection)
            mlocs = Value
        End Set
    End Property

    Public Property plugins() As Collection
        Get
            Return mplugins
        End Get
        Set(ByVal Value As Collection)
            mplugins = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the record at the current position into the matching collection. Returns 0 on success
    ''' and -1 when the record fails to parse or its key is already present, because Collection.Add
    ''' throws on a duplicate key.
    ''' </summary>
    Public Function readNextStructure() As Integer
        Try
            readNextStructure = -1

            Dim tag As Integer
            tag = readInteger()
            ' Steps back over the tag just peeked so the record reader sees its own tag; the
            ' readers rely on integers being four bytes.
            stream.Seek(-4, SeekOrigin.Current)
            Select Case tag
                Case &H3
                    Dim filter As HelpFilter = readFilter()
                    If filter Is Nothing Then Exit Function
                    filters.Add(filter, filter.name)
                Case &H4
                    Dim plugin As HelpPlugin = readPlugin()
                    If plugin Is Nothing Then Exit Function
                    ' Plug-ins are added without a key, so duplicate nested namespaces are all
                    ' kept.
                    plugins.Add(plugin)
                Case &H5
                    Dim title As HelpTitle = readTitle()
                    If title Is Nothing Then Exit Function
                    titles.Add(title, title.name)
                Case &H6
                    Dim loc As HelpLocations = readLocations()
                    If loc Is Nothing Then Exit Function
                    locations.Add(loc, CStr(loc.ID))
                Case Else
                    ' An unknown record is skipped using its length. For example, tag 9 with
                    ' length 12 moves the stream past the 8-byte header plus 12 more bytes.
                    tag = readInteger()
                    Dim dataLength As Integer = readInteger()
                    stream.Seek(dataLength, SeekOrigin.Current)
            End Select

            readNextStructure = 0
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads one title record starting at the current position. Returns Nothing if the tag is not 5
    ''' or if any field read fails, with -1 from readInteger or Nothing from readString treated as a
    ''' failure.
    ''' </summary>
    Public Function readTitle() As HelpTitle
        Try
            Dim title As New HelpTitle()
            Dim pos As Long = strm.Position
            Dim tag As Integer = readInteger()
            ' Exit Function here leaves the default return value, Nothing, which the callers test
            ' for.
            If tag <> &H5 Then Exit Function

            Dim totalLength As Integer = readInteger()
            If totalLength = -1 Then Exit Function

            title.name = readString()
            If title.name Is Nothing Then Exit Function
            title.titleFile = readString()
            If title.titleFile Is Nothing Then Exit Function
            title.indexFile = readString()
            If title.indexFile Is Nothing Then Exit Function
            title.queryFile = readString()
            If title.queryFile Is Nothing Then Exit Function
            title.attrFile = readString()
            If title.attrFile Is Nothing Then Exit Function
            title.langID = readInteger()
            If title.langID = -1 Then Exit Function
            Dim totalRec As Integer = readInteger()
            If totalRec = -1 Then Exit Function
            Dim currRec As Integer = readInteger()
            If currRec = -1 Then Exit Function
            Dim flags1 As Integer = readInteger()
            If flags1 = -1 Then Exit Function
            Dim flags2 As Integer = readInteger()
            If flags2 = -1 Then Exit Function
            Dim flags3 As Integer = readInteger()
            If flags3 = -1 Then Exit Function

            title.originalStreamPosition = pos
            ' totalLength counts the bytes after the length integer, so the tag and length
            ' integers are added: a totalLength of 40 gives a 48-byte block starting at pos, which
            ' removeByteBlock can cut as a whole.
            title.originalLength = totalLength + 4 + 4

            readTitle = title

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads a filter record (tag 3) the same way as readTitle, returning Nothing on any mismatch
    ''' or failed read.
    ''' </summary>
    Public Function readFilter() As HelpFilter
        Try
            Dim filter As New HelpFilter()
            Dim pos As Long = strm.Position
            Dim tag As Integer = readInteger()
            If tag <> &H3 Then Exit Function

            Dim totalLength As Integer = readInteger()
            If totalLength = -1 Then Exit Function

            filter.name = readString()
            If filter.name Is Nothing Then Exit Function
            filter.query = readString()
            If filter.query Is Nothing Then Exit Function

            filter.originalStreamPosition = pos
            filter.originalLength = totalLength + 4 + 4

            readFilter = filter

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads a locations record (tag 6); an ID of -1 is indistinguishable from a failed read and
    ''' returns Nothing.
    ''' </summary>
    Public Function readLocations() As HelpLocations
        Try
            Dim loc As New HelpLocations()
            Dim pos As Long = strm.Position
            Dim tag As Integer = readInteger()
            If tag <> &H6 Then Exit Function

            Dim totalLength As Integer = readInteger()
            If totalLength = -1 Then Exit Function

            loc.ID = readInteger()
            If loc.ID = -1 Then Exit Function
            loc.location1 = readString()
            If loc.location1 Is Nothing Then Exit Function
            loc.location2 = readString()
            If loc.location2 Is Nothing Then Exit Function

            loc.originalStreamPosition = pos
            loc.originalLength = totalLength + 4 + 4

            readLocations = loc

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads a plug-in record (tag 4), keeping its start offset and full length so
    ''' removePluginFromHXN can cut it out.
    ''' </summary>
    Public Function readPlugin() As HelpPlugin
        Try
            Dim plugin As New HelpPlugin()
            Dim pos As Long = strm.Position
            Dim tag As Integer = readInteger()
            If tag <> &H4 Then Exit Function

            Dim totalLength As Integer = readInteger()
            If totalLength = -1 Then Exit Function

            plugin.nestedNamespace = readString()
            If plugin.nestedNamespace Is Nothing Then Exit Function
            plugin.parentTOC = readString()
            If plugin.parentTOC Is Nothing Then Exit Function
            plugin.nestedTOC = readString()
            If plugin.nestedTOC Is Nothing Then Exit Function
            plugin.nestedHxA = readString()
            If plugin.nestedHxA Is Nothing Then Exit Function

            plugin.originalStreamPosition = pos
            plugin.originalLength = totalLength + 4 + 4

            readPlugin = plugin

        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Parses the whole stream from its current position, which must be the file header. Returns 0
    ''' only when every record up to the end of the stream parses.
    ''' </summary>
    Public Function readAllStructures() As Integer
        Try
            readAllStructures = -1
            Dim tag As Integer = readInteger()
            ' The header's first integer must be 4, matching what createHXN writes; the other
            ' three integers are read only to move past them.
            If tag <> &H4 Then Exit Function
            Dim flags1 As Integer = readInteger()
            Dim flags2 As Integer = readInteger()
            Dim flags3 As Integer = readInteger()

            ' The loop ends exactly at the end of the stream; a record that fails to parse there
            ' makes the whole call return -1.
            While stream.Position < stream.Length
                If readNextStructure() = -1 Then Exit Function
            End While

            readAllStructures = 0
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Looks up a title by name, returning Nothing when the key is absent because Collection.Item
    ''' throws in that case.
    ''' </summary>
    Public Function getTitle(ByVal name As String) As HelpTitle
        Try
            getTitle = titles.Item(name)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the first plug-in whose nested namespace matches exactly, or Nothing. It only finds
    ''' records once readAllStructures has filled the collection.
    ''' </summary>
    Public Function getPlugin(ByVal nsName As String) As HelpPlugin
        Try
            For Each plugin As HelpPlugin In plugins
                If plugin.nestedNamespace = nsName Then getPlugin = plugin : Exit Function
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Joins the text of all four collections, each preceded by a line break per item and followed
    ''' by one line break.
    ''' </summary>
    Public Function allStructuresToString() As String
        allStructuresToString = collectionToString(titles) & vbCrLf
        allStructuresToString &= collectionToString(filters) & vbCrLf
        allStructuresToString &= collectionToString(locations) & vbCrLf
        allStructuresToString &= collectionToString(plugins) & vbCrLf
    End Function

    Private Function collectionToString(ByVal col As Collection) As String
        collectionToString = ""
        Dim obj As Object

        For Each obj In col
            collectionToString = collectionToString & vbCrLf & obj.ToString
        Next


    End Function
End Class

''' <summary>
''' Writes nslist.hxl, the namespace list, and edits single namespace records inside it.
''' </summary>
Friend Class HXLWriter
    Inherits ConfigWriter
    Sub New(ByVal targetStream As FileStream)
        MyBase.New(targetStream)
    End Sub

    ''' <summary>
    ''' Writes one namespace record with tag 2: its name, its collection path and its description.
    ''' </summary>
    Public Function writeNamespace(ByVal ns As HelpNamespace) As Integer
        Try
            writeNamespace = -1

            writeInteger(&H2) 'write Namespace marker
            writeInteger(ns.totalLength)
            writeString(ns.namespaceName)
            writeString(ns.hxcPath)
            writeString(ns.description)

            writeNamespace = 0

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Writes the list header (1, 0, 0, 0) and then every namespace. It stops with -1 at the first
    ''' one that fails, leaving any records already written in place.
    ''' </summary>
    Public Function writeAllNamespaces(ByVal namespaces As Collection) As Integer
        Try
            writeAllNamespaces = -1

            ' readAllNamespaces expects 1 as the first header integer and reads the other three as
            ' length and flags.
            writeInteger(1)
            writeInteger(0)
            writeInteger(0)
            writeInteger(0)

            Dim ns As HelpNamespace
            For Each ns In namespaces
                If writeNamespace(ns) = -1 Then Exit Function
            Next

            writeAllNamespaces = 0
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Cuts the record for nsName out of the list. Returns 1 when it is not listed, -1 on an error,
    ''' and otherwise the result of removeByteBlock.
    ''' </summary>
    Public Function removeNamespaceFromHXL(ByVal nsName As String) As Integer
        Dim hxlFile As String = ""
        Dim strmRead As FileStream

        Try
            ' Returns 1 if the namespace is not listed and -1 on an error. Otherwise it returns the
            ' result of removeByteBlock.
            removeNamespaceFromHXL = 1 'default if no remove is performed
            hxlFile = stream.Name
            backupFile(hxlFile)
            ' The lookup runs on the backup copy, so the offset it finds refers to the file as it
            ' was before any change.
            strmRead = File.OpenRead(getBackupFileName(hxlFile))
            Dim hxlR As New HXLReader(strmRead)
            Dim ns As HelpNamespace = hxlR.getNamespace(nsName)
            strmRead.Close()
            If ns Is Nothing Then
                deleteBackupFile(hxlFile)
                Exit Function
            End If
            removeNamespaceFromHXL = removeByteBlock(ns.originalStreamPosition, ns.originalLength)

        Catch ex As Exception
            removeNamespaceFromHXL = -1
            Try
                strmRead.Close()
            Catch ex1 As Exception
            End Try
        End Try
        ' Unlike the .hxn removal, the backup is deleted even after a failure, so callers cannot
        ' restore from it.
        deleteBackupFile(hxlFile)
    End Function

    ''' <summary>
    ''' Adds or replaces a namespace entry: any earlier record with the same name is removed, then
    ''' the new record is appended at the end.
    ''' </summary>
    Public Function addNamespace(ByVal name As String, ByVal hxcPath As String, ByVal description As String) As Integer
        Try
            addNamespace = -1

            If removeNamespaceFromHXL(name) = -1 Then
                Exit Function
            End If

            Dim ns As New HelpNamespace()
            ns.namespaceName = name
            ns.hxcPath = hxcPath
            ns.description = description

            ' Seek returns the new position, which is where the new record starts and where the
            ' file is cut back to if the write fails.
            Dim recordStart As Long = stream.Seek(0, SeekOrigin.End)
            backupFile(stream.Name)
            addNamespace = writeNamespace(ns)
            ' The caller keeps the file open, so a record cut short is taken off here.
            If addNamespace = -1 Then stream.SetLength(recordStart)
            deleteBackupFile(stream.Name)
        Catch ex As Exception
            restoreFromBackupFile(stream.Name)
            deleteBackupFile(stream.Name)
        End Try
    End Function

End Class

''' <summary>
''' Parses nslist.hxl into HelpNamespace objects keyed by name.
''' </summary>
Friend Class HXLReader
    Inherits ConfigReader

    Sub New(ByVal sourceStream As Stream)
        MyBase.New(sourceStream)
    End Sub

    ''' <summary>
    ''' Reads one namespace record (tag 2) from the current position, keeping its start offset and
    ''' its full length including the tag and length integers.
    ''' </summary>
    Public Function readNamespace() As HelpNamespace
        Try
            Dim ns As New HelpNamespace()
            Dim pos As Long = strm.Position
            Dim tag As Integer = readInteger()
            If tag <> &H2 Then Exit Function

            Dim totalLength As Integer = readInteger()
            If totalLength = -1 Then Exit Function

            ns.namespaceName = readString()
            If ns.namespaceName Is Nothing Then Exit Function
            ns.hxcPath = readString()
            If ns.hxcPath Is Nothing Then Exit Function
            ns.description = readString()
            If ns.description Is Nothing Then Exit Function

            ns.originalStreamPosition = pos
            ns.originalLength = totalLength + 4 + 4

            readNamespace = ns
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads the header and then namespace records until one fails to parse, for example at the end
    ''' of the stream. The collection is assigned first, so a wrong header returns it empty, and a
    ''' duplicate name that throws in Add returns the entries read before it.
    ''' </summary>
    Public Function readAllNamespaces() As Collection
        Try
            readAllNamespaces = New Collection()
            Dim tag As Integer = readInteger()
            ' The header must start with 1, the value writeAllNamespaces writes.
            If tag <> &H1 Then Exit Function

            Dim totalLength As Integer = readInteger()
            Dim flags1 As Integer = readInteger()
            Dim flags2 As Integer = readInteger()
            Dim ns As HelpNamespace
            ' A Do...Loop While runs the body once before testing, so a list with no records just
            ' ends after one Nothing.
            Do
                ns = readNamespace()
                If Not ns Is Nothing Then readAllNamespaces.Add(ns, ns.namespaceName)
            Loop While Not ns Is Nothing

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole list from the current position and returns the entry keyed nsName, or
    ''' Nothing when the key is absent or parsing fails, so the stream must be at the file start.
    ''' </summary>
    Public Function getNamespace(ByVal nsName As String) As HelpNamespace
        Try
            getNamespace = readAllNamespaces.Item(nsName)
        Catch ex As Exception
        End Try
    End Function
End Class
