' Implements a dialog that edits the documentation comment of the code element at the caret in the
' active IDE document. On Load, Wrapper.getWrapperAt finds the element, and its existing comment
' (or a generated default) is parsed into private fields, which updateControls then copies into
' the tabs. Leave, click and grid-validation handlers write edits back into those fields and
' collections. updateComment rebuilds newComment from the fields as tag lines in the
' commentStyleProduce style, word-wraps them and renders them in SourceView. apply runs that
' rebuild before handing newComment to the wrapper, so every field must be current before it is
' called.
Option Explicit On 
Imports EnvDTE
Imports System.Windows.Forms
Imports System.Data

Public Class CommentEditor

    ''' <summary>
    ''' Must be set before the form is shown, because Load reads the active document's selection
    ''' through it; it is also passed on to the reference and interest-link dialogs.
    ''' </summary>
    Public VBInstance As DTE

    ''' <summary>
    ''' The element whose comment is being edited; Load sets it to Nothing and closes the form when
    ''' no element is found or any step of loading fails.
    ''' </summary>
    Private currentWrapper As Wrapper

    ''' <summary>
    ''' Each holds comment lines without their comment prefix; CollectionToCommentString adds "'" or
    ''' xmlCommentLinePrefix only when rendering for display.
    ''' </summary>
    Private oldComment, newComment, defaultComment As Collection
    Private hadComment As Boolean

    ''' <summary>
    ''' newCommentStyle only selects the parser when reading; the output format is always chosen by
    ''' the module-level commentStyleProduce in updateComment.
    ''' </summary>
    Private oldCommentStyle, newCommentStyle As commentStyle

    ''' <summary>
    ''' These strings mirror the editor fields: parseComment fills them, each text box's Leave
    ''' handler copies its text back, and updateComment reads only these fields, never the controls.
    ''' </summary>
    Private description, remarks As String
    Private author, version, revision, user1, user2, user3, user4, user5 As String
    ''' <summary>
    ''' Each item is a ListItem whose name is the reference target and whose label is its optional
    ''' caption; updateSee and updateEx rebuild these from the list boxes in display order.
    ''' </summary>
    Private see, exceptions As Collection
    Private example As String
    Private same As String
    ''' <summary>
    ''' One ListItem per parameter: parameter holds the parameter name shown in ParamList, and label
    ''' holds the description; item i corresponds to list index i - 1.
    ''' </summary>
    Private params As Collection
    ''' <summary>
    ''' parseComment fills this with exactly three collections, and updateSettingsFromGrid keeps
    ''' that count by removing one slot before adding one; the generators read items 1 to 3. A
    ''' non-empty slot holds settings of a single parameter, and non-empty slots are kept ahead of
    ''' empty ones.
    ''' </summary>
    Private settings As Collection
    Private returns As String

    ''' <summary>
    ''' Non-empty means the source-code checkbox is checked; the checkbox handler stores either
    ''' "yes" or "".
    ''' </summary>
    Private includesource As String

    Private newParams As Collection
    Private newReturns As String

    ''' <summary>
    ''' One dialog instance is reused for see-also, exception and same-as selection; each use resets
    ''' its wrapper, VBInstance and selected value and calls an init method before showing it.
    ''' </summary>
    Private refDlg As ReferenceSelectDlg = New ReferenceSelectDlg()

    ''' <summary>
    ''' Set on grid Enter when the current row is blank, read once by DataGrid1_Validated so that a
    ''' blank row is not committed, then cleared.
    ''' </summary>
    Private justEnteredGrid As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub CommentEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' sets the form center in screen
        Try
            ' Centers the form on the primary screen; for example, a 1920-pixel-wide screen and a
            ' 600-pixel-wide form give Left = 660. The division yields a Double, which CType
            ' rounds to an Integer.
            Me.Left = CType(((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2), Integer)
            Me.Top = CType(((Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2), Integer)

            HelpProvider1.HelpNamespace = helpFile

            TabControl1.SelectedIndex = 0

            ' The cast requires the active document to have a text selection; if it does not, the
            ' exception lands in the Catch below and the form closes.
            Dim sel As TextSelection = CType(VBInstance.ActiveDocument.Selection, TextSelection)

            Dim ep As EditPoint = sel.ActivePoint.CreateEditPoint()

            ' Resets the module-level allClassesAndInterfaces and the current element before the
            ' lookup at the caret.
            allClassesAndInterfaces = Nothing
            currentWrapper = Nothing

            currentWrapper = Wrapper.getWrapperAt(ep)

            If currentWrapper Is Nothing Then
                Me.Close()
                Exit Sub
            End If

            ' TypeName returns the runtime class name; only these element kinds have parameters,
            ' so for every other kind all controls on the parameters tab are disabled.
            Select Case TypeName(currentWrapper)
                Case "Smethod", "Sproperty", "Sdeclare", "Sdelegate", "Sevent"
                    paramsTabEnabled(True)
                Case Else
                    paramsTabEnabled(False)
            End Select

            Me.Text = " " & currentWrapper.name & " - VBdocman .NET Comment Editor"

            ' The generated default is computed even when the element already has a comment, but
            ' it is used only when there is none.
            defaultComment = currentWrapper.generateComment()
            oldComment = currentWrapper.getComment()

            oldCommentStyle = currentWrapper.commentType

            hadComment = currentWrapper.hadComment

            ' An existing comment is stripped of its markers using the style it was written in and
            ' parsed in that same style; otherwise the default is parsed in the configured output
            ' style.
            If hadComment Then
                oldComment = Comment.uncommentLines(oldComment, oldCommentStyle)
                newComment = oldComment
                newCommentStyle = oldCommentStyle
            Else
                newComment = defaultComment
                newCommentStyle = commentStyleProduce
            End If

            ' parseComment must run before updateControls, because updateControls reads only the
            ' fields that parseComment fills.
            parseComment(newComment, newCommentStyle)

            updateControls()
            If autoUpdateParams = 1 Then
            End If

        Catch ee As Exception
            currentWrapper = Nothing
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Copies every field into its control, selects the first item of each list so that the
    ''' selection handlers fill the detail boxes, styles SourceView with the IDE's comment font and
    ''' colors, and renders newComment.
    ''' </summary>
    Private Sub updateControls()

        SummaryText.Text = description
        RemarksText.Text = remarks

        ParamList.BeginUpdate()
        ' Items are ListItem objects, so the list box shows each item's parameter property.
        ParamList.DisplayMember = "parameter"

        ParamList.Items.Clear()
        Dim i As Long
        ' Collections are 1-based and list boxes 0-based; params(i) becomes Items(i - 1), which is
        ' why the parameter handlers read params(SelectedIndex + 1).
        For i = 1 To params.Count()
            ParamList.Items.Add(params(i))
        Next i
        ParamList.EndUpdate()

        ParamText.Enabled = False
        ParamText.Text = ""

        ' Starts with an empty, disabled settings grid; selecting index 0 below raises
        ' SelectedIndexChanged, which calls updateSettingsGrid to load and enable it.
        initDataGrid(New Collection())

        Label5.Enabled = False
        DataGrid1.Enabled = False
        RemoveSetBtn.Enabled = False

        ReturnsText.Text = returns

        ' Only with at least one parameter; otherwise the grid and its label stay disabled.
        If ParamList.Items.Count > 0 Then
            ParamList.SelectedIndex = 0
        End If

        SeeAlsoList.BeginUpdate()
        SeeAlsoList.DisplayMember = "toStringAsReference"

        SeeAlsoList.Items.Clear()
        For i = 1 To see.Count()
            SeeAlsoList.Items.Add(see.Item(i))
        Next i
        SeeAlsoList.EndUpdate()

        SeeText.Text = "" : SeeLabelText.Text = ""

        ExceptionsList.BeginUpdate()
        ExceptionsList.DisplayMember = "toStringAsReference"

        ExceptionsList.Items.Clear()
        For i = 1 To exceptions.Count()
            ExceptionsList.Items.Add(exceptions.Item(i))
        Next i
        ExceptionsList.EndUpdate()

        ExampleText.Text = "" : ExLabelText.Text = ""
        SameText.Text = same

        ' Selecting index 0 raises SeeAlsoList_SelectedIndexChanged, which fills SeeText and
        ' SeeLabelText and enables the remove button.
        If SeeAlsoList.Items.Count = 0 Then
            RemoveSeeBtn.Enabled = False
        Else
            SeeAlsoList.SelectedIndex = 0
        End If

        If ExceptionsList.Items.Count = 0 Then
            RemoveExBtn.Enabled = False
        Else
            ExceptionsList.SelectedIndex = 0
        End If

        ExampleText.Text = example

        AuthorText.Text = author
        VersionText.Text = version
        RevisionText.Text = revision

        ' Any non-empty value checks the box; when the state changes, CheckedChanged normalizes
        ' includesource to "yes" or "".
        If includesource <> "" Then
            IncludeSourceCode.Checked = True
        Else
            IncludeSourceCode.Checked = False
        End If

        User1Label.Text = user1Name
        User2Label.Text = user2Name
        User3Label.Text = user3Name
        User4Label.Text = user4Name
        User5Label.Text = user5Name

        User1Text.Text = user1
        User2Text.Text = user2
        User3Text.Text = user3
        User4Text.Text = user4
        User5Text.Text = user5

        Dim props As Properties
        Dim prop As [Property]
        Dim fonts As FontsAndColorsItems
        Dim commentItem As ColorableItems

        ' Reads the editor's font and the "Comment" color item through the DTE properties; any
        ' failure leaves SourceView with its designer font and colors.
        Try
            props = VBInstance.Properties("FontsAndColors", "TextEditor")
            prop = CType(props.Item("FontsAndColorsItems"), [Property])
            fonts = CType(prop.Object, FontsAndColorsItems)

            commentItem = fonts.Item("Comment")

            ' The IDE reports colors as OLE color values; they are parsed from their string form
            ' into Int32 for ColorTranslator.FromOle.
            SourceView.ForeColor = System.Drawing.ColorTranslator.FromOle(Int32.Parse(commentItem.Foreground.ToString()))
            SourceView.BackColor = System.Drawing.ColorTranslator.FromOle(Int32.Parse(commentItem.Background.ToString))

            Dim fs As FontStyle
            If commentItem.Bold Then
                fs = FontStyle.Bold
            Else
                fs = FontStyle.Regular
            End If

            Dim fontFamilyName As String
            Dim fontCharSet As Integer
            Dim fontSize As Short

            fontFamilyName = CStr(props.Item("FontFamily").Value)
            fontCharSet = CInt(props.Item("FontCharacterSet").Value)
            fontSize = CShort(props.Item("FontSize").Value)

            ' The font size is taken from the editor setting, while the unit is kept from
            ' SourceView's current font.
            Dim f As Font = New Font(fontFamilyName, CType(fontSize, Single), fs, SourceView.Font.Unit, CType(fontCharSet, Byte))
            SourceView.Font = f

        Catch ec As Exception
        End Try

        ' Shows the current comment exactly as it would be written, with its comment prefixes.
        SourceView.Text = CollectionToCommentString(newComment)

    End Sub

    ' gets the Collection commentLines as a comment and parses it 
    Private Sub parseComment(ByVal commentLines As Collection, ByVal newCommentStyle As commentStyle)

        ' The parser is chosen by the given style; both parsers are read through the same
        ' CommentParser members.
        Dim parser As CommentParser

        Dim param As ListItem

        ' indentMode is module-level state; it is forced to 0 while parsing and restored on both
        ' the success path and the exception path.
        Dim oldIndentMode As Integer = indentMode
        indentMode = 0

        Try
            If newCommentStyle = commentStyle.vbdocmanComment Then
                parser = New VBdocmanCommentParser
            Else
                parser = New XmlCommentParser
            End If

            ' Tells the parser it is running inside the editor and which element the comment
            ' belongs to.
            parser.isInCommentEditor = True

            parser.parsedWrapper = currentWrapper

            parser.comment = commentLines

            Dim x As Object

            description = parser.getDescription

            ' Drops one trailing carriage return before the newline conversion; for example,
            ' "Text" & vbCr becomes "Text", so no empty line is added at the end of the summary.
            If Strings.Right(description, 1) = vbCr Then
                description = Strings.Left(description, Len(description) - 1)
            End If
            description = correctNewLines(description)
            remarks = correctNewLines(parser.getRemarks)

            example = correctNewLines(parser.getExample)

            version = correctNewLines(parser.getVersion)
            author = correctNewLines(parser.getAuthor)
            revision = correctNewLines(parser.getRevision)

            user1 = correctNewLines(parser.getUser1)
            user2 = correctNewLines(parser.getUser2)
            user3 = correctNewLines(parser.getUser3)
            user4 = correctNewLines(parser.getUser4)
            user5 = correctNewLines(parser.getUser5)

            ' Marks the references so that an empty label stays empty instead of being filled in
            ' automatically.
            see = parser.getSeeList()
            For Each x In see
                param = CType(x, ListItem)
                param.dontAutoGenerateLabelIfEmpty = True
            Next x

            see = correctNewLinesInColl(see)

            exceptions = parser.getExceptionsList()
            For Each x In exceptions
                param = CType(x, ListItem)
                param.dontAutoGenerateLabelIfEmpty = True
            Next x

            exceptions = correctNewLinesInColl(exceptions)

            same = correctNewLines(parser.getSame())

            params = correctNewLinesInColl(parser.getParamList)
            For Each x In params
                param = CType(x, ListItem)

                param.name = ""
                If currentWrapper.hadComment = False Then
                    param.label = ""
                Else
                    param.label = VBdocmanCommentParser.removeAutoGeneratedFromParamDescr(param.label, False)
                End If
            Next x

            Dim settingsList As Collection
            settingsList = parser.getSettingsList()

            ' unify settings
            settings = New Collection

            ' getSettingsList must return at least three collections; if it does not, the
            ' exception skips every field after this point and only indentMode is restored.
            settings.Add(correctNewLinesInColl(CType(settingsList.Item(1), Collection)))
            settings.Add(correctNewLinesInColl(CType(settingsList.Item(2), Collection)))
            settings.Add(correctNewLinesInColl(CType(settingsList.Item(3), Collection)))

            returns = correctNewLines(parser.getReturn)
            includesource = correctNewLines(parser.getIncludeSource)

            indentMode = oldIndentMode

        Catch e As Exception
            indentMode = oldIndentMode
        End Try

    End Sub

    ''' <summary>
    ''' Converts parsed text into text-box line breaks. With autoInsertEOL = 0, each CR becomes
    ''' CRLF. Otherwise only $EOL$ markers break lines and bare CRs become spaces: "a$EOL$" &amp;
    ''' vbCr &amp; "b" &amp; vbCr &amp; "c" becomes "a" &amp; vbCrLf &amp; "b c". This reverses what
    ''' appendLinesToCollection writes.
    ''' </summary>
    Private Function correctNewLines(ByVal inputText As String) As String
        If autoInsertEOL = 0 Then
            correctNewLines = Replace(inputText, vbCr, vbCrLf)
        Else
            Dim s As String
            s = Replace(inputText, "$EOL$" & vbCr, vbLf)
            s = Replace(s, "$EOL$", vbLf)
            s = Replace(s, vbCr, " ")
            s = Replace(s, vbLf, vbCrLf)

            correctNewLines = s
        End If

    End Function

    ''' <summary>
    ''' Rewrites each item's label with correctNewLines and returns the same collection object it
    ''' was given, not a copy.
    ''' </summary>
    Private Function correctNewLinesInColl(ByVal col As Collection) As Collection
        correctNewLinesInColl = col
        Dim i As Long
        Dim x As String
        Dim param As ListItem
        For i = 1 To col.Count
            param = CType(col(i), ListItem)
            x = param.label
            param.label = correctNewLines(x)
        Next i
    End Function

    ' Takes the name and label of each item and transforms it
    ' to one string in format: name [label], this is used for
    ' seelist and exceptions fields
    Private Function transformReferences(ByVal col As Collection) As Collection
        Try
            Dim refName As String
            Dim refLabel As String
            Dim refText As String

            transformReferences = New Collection

            Dim i As Long
            Dim x As ListItem
            For i = 1 To col.Count
                x = CType(col(i), ListItem)
                refName = x.name
                refLabel = x.label
                refText = refName
                If refLabel <> "" Then
                    refText = refText & " [" & refLabel & "]"
                End If
                transformReferences.Add(refText)
            Next i

        Catch ee As Exception
        End Try
    End Function

    ' updates everything, when the SourceView Tab is selected 
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            ' if the button 'Source Code View' is selected
            If TabControl1.SelectedIndex = 6 Then
                ' Rebuilds newComment from the fields so that the source tab shows the current
                ' edits.
                updateComment()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' updateComment must run first, because replaceComment writes newComment as it stands;
    ''' hadComment becomes True only if the write does not throw.
    ''' </summary>
    Private Sub apply()
        updateComment()
        currentWrapper.replaceComment(newComment)
        hadComment = True
    End Sub

    ''' <summary>
    ''' Errors are shown and the dialog stays open, so the user can retry.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        Try
            apply()
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly Or vbExclamation, "Error while writing the comment")
        End Try
    End Sub

    ''' <summary>
    ''' The form closes only after a successful apply; on failure the message is shown and the
    ''' dialog stays open.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try
            apply()
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly Or vbExclamation, "Error while writing the comment")
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+Tab moves to the next tab and wraps from the last tab to the first; Ctrl+Shift+Tab
    ''' moves backwards and wraps from the first to the last. Returning True consumes the key so the
    ''' focused control never sees it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef m As Message, ByVal keyData As Keys) As Boolean

        Select Case keyData
            Case Keys.Control + Keys.Tab
                TabControl1.Select()
                If TabControl1.SelectedIndex = TabControl1.TabCount - 1 Then
                    TabControl1.SelectedIndex = 0
                Else
                    TabControl1.SelectedIndex += 1
                End If
                Return True
            Case Keys.Control + Keys.Shift + Keys.Tab
                TabControl1.Select()
                If TabControl1.SelectedIndex < 1 Then
                    TabControl1.SelectedIndex = TabControl1.TabCount - 1
                Else
                    TabControl1.SelectedIndex -= 1
                End If
                Return True
        End Select
        Return MyBase.ProcessCmdKey(m, keyData)

    End Function

    ' //////////// Parameters Tab /////////////

    Private Sub ParamList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParamList.SelectedIndexChanged
        Try
            paramSelected()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected parameter's description and its settings grid. When nothing is selected,
    ''' the index is -1, params(0) throws, and the exception is swallowed.
    ''' </summary>
    Private Sub paramSelected()
        Try
            Dim index As Object

            index = ParamList.SelectedIndex
            ParamText.Enabled = True
            ParamText.Text = CType(params(index + 1), ListItem).label
            updateSettingsGrid(CType(ParamList.Items(CInt(index)), ListItem).parameter)
        Catch ee As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Writes the text box back into the parameter at the current list index; with no selection,
    ''' the lookup throws and the edit is dropped.
    ''' </summary>
    Private Sub ParamText_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ParamText.Validating
        Try
            Dim selectedIndex As Integer
            selectedIndex = ParamList.SelectedIndex
            CType(params(selectedIndex + 1), ListItem).label = ParamText.Text
            e.Cancel = False
        Catch ee As Exception
        End Try

    End Sub

    ''' <summary>
    ''' TabPages(1) is the parameters tab; only its direct child controls are switched, and nested
    ''' controls follow their container's Enabled state.
    ''' </summary>
    Private Sub paramsTabEnabled(ByVal v As Boolean)
        Dim x As Control
        For Each x In TabControl1.TabPages(1).Controls
            x.Enabled = v
        Next x
    End Sub

    Private Sub ReturnsText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReturnsText.Leave
        Try
            returns = ReturnsText.Text
        Catch ee As Exception
        End Try
    End Sub

    ' /////////////////// Datagrid //////////////////////

    Private Sub DataGrid1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.Leave


    End Sub

    Private Sub DataGrid1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.Enter
        ' Records whether focus arrived on a blank row, so that Validated can tell an untouched
        ' new row from a real edit.
        If currentRowIsNull() Then
            justEnteredGrid = True
        Else
            justEnteredGrid = False
        End If
    End Sub

    ''' <summary>
    ''' Skips the commit only when focus entered a blank row and the current cell is still blank.
    ''' Otherwise EndCurrentEdit pushes the pending cell edit into myDataTable before
    ''' updateSettingsFromGrid reads the rows. The flag is cleared in every case.
    ''' </summary>
    Private Sub DataGrid1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.Validated
        Try
            ' if it is entering empty row we are not going to add empty string
            If Not (justEnteredGrid And currentCellIsNull()) Then
                Dim bmgr As System.Windows.Forms.BindingManagerBase
                bmgr = Me.BindingContext.Item(DataGrid1.DataSource, DataGrid1.DataMember)
                bmgr.EndCurrentEdit()

                updateSettingsFromGrid()

                If myDataTable.Rows.Count > 0 Then
                    RemoveSetBtn.Enabled = True
                End If
            End If
        Catch ee As Exception
        End Try
        justEnteredGrid = False
    End Sub

    ' notes: if cell is null it doesn't give an error but returns null string

    Private Function currentCellIsNull() As Boolean
        Dim row As Integer
        Dim col As Integer

        currentCellIsNull = False

        row = DataGrid1.CurrentCell.RowNumber
        col = DataGrid1.CurrentCell.ColumnNumber
        Try
            currentCellIsNull = (DataGrid1.Item(row, col) = "")
        Catch ee As Exception
            currentCellIsNull = True
        End Try

    End Function

    ''' <summary>
    ''' The row counts as blank unless one of its three cells reads as non-empty; cells whose read
    ''' throws are treated as blank.
    ''' </summary>
    Private Function currentRowIsNull() As Boolean
        Dim row As Integer
        Dim col As Integer
        Dim isNull As Boolean

        isNull = True

        row = DataGrid1.CurrentCell.RowNumber
        For col = 0 To 2
            Try
                If DataGrid1.Item(row, col) <> "" Then
                    isNull = False
                End If
            Catch ee As Exception
            End Try
        Next

        currentRowIsNull = isNull
    End Function

    ' updates settings from the datagrid
    Private Sub updateSettingsFromGrid()
        Try
            Dim col As Collection

            Dim selectedRow As Integer
            Dim paramName As String

            Dim row As DataRow

            Dim setting As ListItem
            Dim col2 As Collection ' settings

            Dim constName As String
            Dim value As String
            Dim descr As String

            Dim isInList As Boolean

            selectedRow = ParamList.SelectedIndex
            paramName = CType(params(selectedRow + 1), ListItem).parameter

            col = New Collection

            Dim i As Integer
            For Each row In myDataTable.Rows
                setting = New ListItem
                setting.dontAutoGenerateLabelIfEmpty = True

                setting.parameter = paramName
                ' Sets name to the parameter name, because the generators write param.parameter
                ' and the slot lookup compares parameter.
                setting.name = setting.parameter

                constName = ""
                value = ""
                descr = ""
                isInList = False

                ' IsNull checks for DBNull, so a cell holding an empty string still makes the row
                ' count as a setting.
                If Not row.IsNull(0) Then
                    isInList = True
                    constName = CType(row(0), String)
                End If
                If Not row.IsNull(1) Then
                    isInList = True
                    value = CType(row(1), String)
                End If

                If Not row.IsNull(2) Then
                    isInList = True
                    descr = CType(row(2), String)
                End If

                If isInList Then
                    setting.constant = constName
                    setting.constantValue = value
                    setting.label = descr

                    col.Add(setting)
                End If
            Next

            ' Because non-empty slots always come before empty ones, a parameter's own slot is
            ' reached before any empty slot. Exit Sub right after Remove keeps the shifting index
            ' from mattering.
            For i = 1 To settings.Count()
                col2 = CType(settings.Item(i), Collection)
                If col2.Count = 0 Then
                    settings.Remove(i)
                    If col.Count = 0 Then
                        settings.Add(col)
                    Else
                        settings.Add(col, , 1)
                    End If
                    Exit Sub

                ElseIf CType(col2(1), ListItem).parameter = paramName Then
                    settings.Remove(i)
                    If col.Count = 0 Then
                        settings.Add(col)
                    Else
                        settings.Add(col, , 1)
                    End If
                    Exit Sub
                End If
            Next i

        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' On Error Resume Next makes each failing statement be skipped. The loop finds the slot that
    ''' belongs to paramName (col2) and the first empty slot (i). With a slot, its settings are
    ''' shown with removal enabled; without one but with a free slot, an empty grid is shown; with
    ''' three slots owned by other parameters, for example [A, B, C] for D, the grid is disabled and
    ''' its headers are greyed.
    ''' </summary>
    Private Sub updateSettingsGrid(ByVal paramName As String)
        On Error Resume Next

        Label5.Text = "Settings for " & paramName

        Dim col, col2 As Collection

        Dim i, x As Long

        col2 = Nothing

        i = -1

        For x = 1 To settings.Count()
            col = CType(settings.Item(x), Collection)
            If col.Count <> 0 Then
                If CType(col.Item(1), ListItem).parameter = paramName Then
                    col2 = col
                End If
            Else
                If i = -1 Then
                    i = CInt(x)
                End If
            End If
        Next x

        Label5.Enabled = True
        DataGrid1.Enabled = True
        ' Undoes header greying left over from a previously selected parameter.
        DataGrid1.TableStyles(0).ResetHeaderForeColor()
        RemoveSetBtn.Enabled = True

        If col2 Is Nothing Then
            If i <> -1 Then
                RemoveSetBtn.Enabled = False
            Else
                Label5.Enabled = False
                DataGrid1.Enabled = False
                DataGrid1.TableStyles(0).HeaderForeColor = SystemColors.GrayText
                RemoveSetBtn.Enabled = False
            End If
            initDataGrid(New Collection())
        Else
            initDataGrid(col2)
        End If


    End Sub

    ''' <summary>
    ''' Makes the third column's cell editor a multi-line, word-wrapping box that accepts Enter,
    ''' then binds the grid to a new table built from col, which also replaces myDataTable.
    ''' </summary>
    Private Sub initDataGrid(ByVal col As Collection)
        ' get the column style for the Description cell 
        Dim descrColumnStyle As DataGridTextBoxColumn = CType(DataGrid1.TableStyles(0).GridColumnStyles(2), DataGridTextBoxColumn)

        With CType(descrColumnStyle.TextBox, DataGridTextBox)
            .Multiline = True
            .ScrollBars = ScrollBars.Vertical

            .WordWrap = True
            .Height = 48 ' to fit exactly 3 rows

            .AcceptsReturn = True
            .Anchor = AnchorStyles.Right
        End With

        ' An empty DataMember binds the DataTable itself; DataGrid1_Validated looks up its
        ' BindingManager with this same DataSource and DataMember pair.
        DataGrid1.SetDataBinding(MakeDataTable(col), "")
    End Sub

    ''' <summary>
    ''' Removes the grid's current row from the table and stores the remaining rows at once. With no
    ''' current row, RemoveAt throws and nothing changes.
    ''' </summary>
    Private Sub RemoveSetBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveSetBtn.Click
        Try
            Dim selectedRow As Integer

            selectedRow = DataGrid1.CurrentRowIndex
            myDataTable.Rows.RemoveAt(selectedRow)

            If myDataTable.Rows.Count = 0 Then
                RemoveSetBtn.Enabled = False
            End If

            updateSettingsFromGrid()
        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The grid's backing table; initDataGrid replaces it, and updateSettingsFromGrid and
    ''' RemoveSetBtn_Click read it.
    ''' </summary>
    Private myDataTable As DataTable

    ''' <summary>
    ''' Creates three string columns in a fixed order: updateSettingsFromGrid reads the cells by
    ''' position 0, 1 and 2, while this method fills them by name, so both the names and the order
    ''' must stay in step. One row is added per ListItem in col.
    ''' </summary>
    Private Function MakeDataTable(ByVal col As Collection) As DataTable
        myDataTable = New DataTable("SettingsDataTable")

        ' creates 3 columns, adds them to the table
        Dim col1 As DataColumn = New DataColumn()
        col1.DataType = System.Type.GetType("System.String")
        col1.ColumnName = "Constant Name"
        myDataTable.Columns.Add(col1)

        Dim col2 As DataColumn = New DataColumn()
        col2.DataType = System.Type.GetType("System.String")
        col2.ColumnName = "Value"
        myDataTable.Columns.Add(col2)

        Dim col3 As DataColumn = New DataColumn()
        col3.DataType = System.Type.GetType("System.String")
        col3.ColumnName = "Description"
        myDataTable.Columns.Add(col3)

        Dim i As Integer

        Dim row As DataRow
        For i = 1 To col.Count
            Dim x As ListItem = CType(col.Item(i), ListItem)

            row = myDataTable.NewRow

            row.Item("Constant Name") = x.constant
            row.Item("Value") = x.constantValue
            row.Item("Description") = x.label

            ' adds the row to the table
            myDataTable.Rows.Add(row)
        Next i

        MakeDataTable = myDataTable
    End Function


    ' //////////////// General tab ////////////////

    Private Sub SummaryText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SummaryText.Leave
        Try
            description = SummaryText.Text
        Catch ee As Exception
        End Try
    End Sub

    Private Sub RemarksText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemarksText.Leave
        Try
            remarks = RemarksText.Text
        Catch ee As Exception
        End Try
    End Sub

    ' //////////////// References //////////////

    Private Sub SeeAlsoList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SeeAlsoList.SelectedIndexChanged
        Try
            ' Copies the selected reference into the edit boxes; a reference whose file is set is
            ' shown with a leading double quote before its name.
            If SeeAlsoList.Items.Count = 0 Then
                RemoveSeeBtn.Enabled = False
            Else
                Dim selected As ListItem
                selected = CType(SeeAlsoList.Items(SeeAlsoList.SelectedIndex), ListItem)
                If selected.file = "" Then
                    SeeText.Text = selected.name
                Else
                    SeeText.Text = """" & selected.name
                End If
                SeeLabelText.Text = selected.label
                RemoveSeeBtn.Enabled = True
            End If
        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' After removing the item at pos, selects the item now at the same position, or the previous
    ''' one when the last item was removed. For example, removing index 2 of 3 selects index 1, and
    ''' removing the only item gives -1. see is then rebuilt from the list.
    ''' </summary>
    Private Sub RemoveSeeBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveSeeBtn.Click
        Try
            Dim pos As Integer

            pos = SeeAlsoList.SelectedIndex
            If pos = -1 Then
                Exit Sub
            End If

            SeeAlsoList.Items.RemoveAt(pos)

            If SeeAlsoList.Items.Count > pos Then
                SeeAlsoList.SelectedIndex = pos
            Else
                SeeAlsoList.SelectedIndex = pos - 1
            End If

            If SeeAlsoList.Items.Count = 0 Then
                RemoveSeeBtn.Enabled = False
            End If

            updateSee()
        Catch ee As Exception
        End Try
    End Sub

    Private Sub AddSeeBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddSeeBtn.Click
        Try
            AddSee()
        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the edit-box contents as a new reference without checking for duplicates. Selecting the
    ''' new item raises the selection handler, which enables the remove button.
    ''' </summary>
    Private Sub AddSee()
        Try
            Dim x As ListItem
            x = New ListItem
            x.dontAutoGenerateLabelIfEmpty = True
            x.name = SeeText.Text
            x.label = SeeLabelText.Text

            SeeAlsoList.Items.Add(x)
            SeeAlsoList.SelectedIndex = SeeAlsoList.Items.Count - 1

            updateSee()
        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The current text seeds the dialog's selection; an empty result leaves both boxes as they
    ''' were, and a chosen reference clears the label.
    ''' </summary>
    Private Sub SelectSeeBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectSeeBtn.Click
        Try
            refDlg.wrapper = currentWrapper
            refDlg.VBInstance = VBInstance
            refDlg.selected = SeeText.Text
            refDlg.initBoth()

            refDlg.ShowDialog()

            If refDlg.selected <> "" Then
                SeeText.Text = refDlg.selected
                SeeLabelText.Text = ""
            End If

        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the references returned by the interest-links dialog whose names are not already
    ''' listed. The duplicate check uses the name as returned by the dialog, before it is replaced
    ''' by the target's full name. The dialog is disposed only after its result has been read.
    ''' </summary>
    Private Sub FindInterestBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FindInterestBtn.Click
        Dim d As InterestLinks
        Dim col As Collection
        Dim x As ListItem
        Dim i As Object

        Try
            d = New InterestLinks
            d.wrapper = currentWrapper
            d.VBInstance = VBInstance

            d.ShowDialog()
            col = d.result
            d.Dispose()

            For Each i In col
                x = CType(i, ListItem)
                x.dontAutoGenerateLabelIfEmpty = True

                If Not isInListBox(x, SeeAlsoList) Then
                    Try
                        ' Without a target, the name returned by the dialog is kept.
                        x.name = x.targetWrapper.fullName
                    Catch ee As Exception

                    End Try
                    SeeAlsoList.Items.Add(x)
                End If
            Next i

            ' Selects the last item, which raises the selection handler to fill the edit boxes;
            ' with an empty list the index is -1.
            SeeAlsoList.SelectedIndex = SeeAlsoList.Items.Count - 1

            updateSee()
        Catch eee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Matches on name only; labels and other properties are ignored.
    ''' </summary>
    Private Function isInListBox(ByVal item As ListItem, ByVal lBox As ListBox) As Boolean
        Dim r As Integer
        isInListBox = False
        For r = 0 To lBox.Items.Count - 1
            If CType(lBox.Items(r), ListItem).name = item.name Then
                isInListBox = True
                Exit Function
            End If
        Next r

    End Function

    ' synchronize see collection with seealso listbox
    Private Sub updateSee()
        ' see is rebuilt in list-box order, and that order is the order in which references are
        ' written.
        Try
            Dim i As Integer

            see = New Collection
            For i = 0 To SeeAlsoList.Items.Count - 1
                see.Add(SeeAlsoList.Items(i))
            Next i
        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same selection rule as RemoveSeeBtn_Click: the same position if it still exists,
    ''' otherwise the previous one.
    ''' </summary>
    Private Sub RemoveExBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveExBtn.Click
        Try
            Dim pos As Integer

            pos = ExceptionsList.SelectedIndex
            If pos = -1 Then
                Exit Sub
            End If

            ExceptionsList.Items.RemoveAt(pos)

            If ExceptionsList.Items.Count > pos Then
                ExceptionsList.SelectedIndex = pos
            Else
                ExceptionsList.SelectedIndex = pos - 1
            End If

            If ExceptionsList.Items.Count = 0 Then
                RemoveExBtn.Enabled = False
            End If

            updateEx()
        Catch ee As Exception
        End Try
    End Sub

    Private Sub updateEx()
        Try
            Dim i As Integer

            exceptions = New Collection
            For i = 0 To ExceptionsList.Items.Count - 1
                exceptions.Add(ExceptionsList.Items(i))
            Next i
        Catch ee As Exception
        End Try
    End Sub

    Private Sub AddExBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddExBtn.Click
        Try
            AddEx()
        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enables the remove button here because no selection handler for ExceptionsList in this class
    ''' does it.
    ''' </summary>
    Private Sub AddEx()
        Try
            Dim x As ListItem
            x = New ListItem()
            x.dontAutoGenerateLabelIfEmpty = True
            x.name = ExText.Text
            x.label = ExLabelText.Text

            ExceptionsList.Items.Add(x)
            ExceptionsList.SelectedIndex = ExceptionsList.Items.Count() - 1

            If ExceptionsList.Items.Count > 0 Then
                RemoveExBtn.Enabled = True
            End If

            updateEx()
        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The dialog is seeded from and returns into ExText; an empty result leaves ExText and
    ''' ExLabelText unchanged.
    ''' </summary>
    Private Sub SelectExBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectExBtn.Click
        Try
            refDlg.wrapper = currentWrapper
            refDlg.VBInstance = VBInstance
            refDlg.selected = ExText.Text
            refDlg.initMember()

            refDlg.ShowDialog()

            If refDlg.selected <> "" Then
                ExText.Text = refDlg.selected
                ExLabelText.Text = ""
            End If
        Catch ee As Exception
        End Try

    End Sub


    Private Sub SelectSameBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectSameBtn.Click
        Try
            refDlg.wrapper = currentWrapper
            refDlg.VBInstance = VBInstance
            refDlg.selected = SameText.Text
            refDlg.initMember()

            refDlg.ShowDialog()

            If refDlg.selected <> "" Then
                SameText.Text = refDlg.selected
            End If
        Catch ee As Exception
        End Try
    End Sub

    Private Sub SameText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SameText.Leave
        Try
            same = SameText.Text
        Catch ee As Exception
        End Try
    End Sub

    ' ///////////// Example //////////////////

    Private Sub ExampleText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExampleText.Leave
        Try
            example = ExampleText.Text
        Catch ee As Exception
        End Try
    End Sub

    ' //////////////// Misc/////////////////

    Private Sub AuthorText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuthorText.Leave
        Try
            author = AuthorText.Text
        Catch ee As Exception
        End Try
    End Sub

    Private Sub VersionText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VersionText.Leave
        Try
            version = VersionText.Text
        Catch ee As Exception
        End Try
    End Sub

    Private Sub RevisionText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RevisionText.Leave
        Try
            revision = RevisionText.Text
        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores only "yes" or "", which is what the generators test with Trim$.
    ''' </summary>
    Private Sub IncludeSourceCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncludeSourceCode.CheckedChanged
        Try
            If IncludeSourceCode.Checked Then
                includesource = "yes"
            Else
                includesource = ""
            End If
        Catch ee As Exception
        End Try
    End Sub

    ' /////////////// User Tab ////////////////////
    Private Sub User1Text_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles User1Text.Leave
        Try
            user1 = User1Text.Text
        Catch ee As Exception
        End Try
    End Sub

    Private Sub User2Text_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles User2Text.Leave
        Try
            user2 = User2Text.Text
        Catch ee As Exception
        End Try
    End Sub

    Private Sub User3Text_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles User3Text.Leave
        Try
            user3 = User3Text.Text
        Catch ee As Exception
        End Try
    End Sub

    Private Sub User4Text_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles User4Text.Leave
        Try
            user4 = User4Text.Text
        Catch ee As Exception
        End Try
    End Sub

    Private Sub User5Text_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles User5Text.Leave
        Try
            user5 = User5Text.Text
        Catch ee As Exception
        End Try
    End Sub

    ' ////////////// Source Tab ///////////////

    ' updates the newComment from Comment Editor's fileds 
    Private Sub updateComment()
        ' The output style comes from the module setting, so a comment read in one style is
        ' rewritten in the configured style on apply.
        If commentStyleProduce = commentStyle.xmlComment Then
            updateCommentXML()
        Else
            updateCommentVBdocman()
        End If
    End Sub

    Private Sub updateCommentVBdocman()
        On Error Resume Next

        Dim col As Collection
        col = New Collection

        Dim setlist As Collection

        ' The summary is always emitted; an empty description still yields one empty line, because
        ' Split of an empty string gives one element.
        appendLinesToCollection(description, col)

        If Trim$(remarks) <> "" Then
            appendLinesToCollection("@rem          " & remarks, col)
        End If

        Dim i, x As Long
        Dim param As ListItem
        Dim line As String
        For i = 1 To params.Count()
            param = CType(params.Item(i), ListItem)
            ' For example, parameter "count" with label "Items to read" gives "@param        count
            ' Items to read".
            line = "@param        " & param.parameter & " " & param.label
            appendLinesToCollection(line, col)
        Next i


        For x = 1 To 3

            setlist = CType(settings.Item(x), Collection)

            If setlist.Count = 0 Then
            Else
                For i = 1 To setlist.Count()
                    param = CType(setlist.Item(i), ListItem)
                    ' For example, parameter mode, constant vbRead, value 1 and label "read only"
                    ' give "@set          mode vbRead 1 read only".
                    line = "@set          " & param.parameter & " "

                    line = line & param.constant & " "
                    line = line & param.constantValue & " " & param.label
                    appendLinesToCollection(line, col)
                Next

            End If
        Next x

        If Trim$(returns) <> "" Then
            appendLinesToCollection("@return       " & returns, col)
        End If

        If Trim$(example) <> "" Then
            appendLinesToCollection("@example       " & example, col)
        End If

        If Trim$(author) <> "" Then
            appendLinesToCollection("@author       " & author, col)
        End If

        If Trim$(version) <> "" Then
            appendLinesToCollection("@version      " & version, col)
        End If

        If Trim$(revision) <> "" Then
            appendLinesToCollection("@revision     " & revision, col)
        End If

        If Trim$(includesource) <> "" Then
            appendLinesToCollection("@includesource yes", col)
        End If

        If Trim$(user1) <> "" Then
            line = "@" & user1Name
            If Len(line) < 14 Then
                line = line & Space(14 - Len(line))
            Else
                line = line & " "
            End If

            line = line & user1
            appendLinesToCollection(line, col)
        End If

        If Trim$(user2) <> "" Then
            line = "@" & user2Name
            If Len(line) < 14 Then
                line = line & Space(14 - Len(line))
            Else
                line = line & " "
            End If
            line = line & user2
            appendLinesToCollection(line, col)
        End If

        If Trim$(user3) <> "" Then
            line = "@" & user3Name
            If Len(line) < 14 Then
                line = line & Space(14 - Len(line))
            Else
                line = line & " "
            End If
            line = line & user3
            appendLinesToCollection(line, col)
        End If

        If Trim$(user4) <> "" Then
            line = "@" & user4Name
            If Len(line) < 14 Then
                line = line & Space(14 - Len(line))
            Else
                line = line & " "
            End If
            line = line & user4
            appendLinesToCollection(line, col)
        End If

        If Trim$(user5) <> "" Then
            line = "@" & user5Name
            If Len(line) < 14 Then
                line = line & Space(14 - Len(line))
            Else
                line = line & " "
            End If
            line = line & user5
            appendLinesToCollection(line, col)
        End If

        For i = 1 To see.Count()
            param = CType(see.Item(i), ListItem)
            line = "@see          " & param.name & " " & param.label
            appendLinesToCollection(line, col)
        Next i

        For i = 1 To exceptions.Count()
            param = CType(exceptions.Item(i), ListItem)
            line = "@exception    " & param.name & " " & param.label
            appendLinesToCollection(line, col)
        Next i

        If Trim$(same) <> "" Then
            appendLinesToCollection("@same         " & same, col)
        End If

        Dim w As WordWrapper
        w = New WordWrapper

        ' Wrapping runs only when wordWrapLength is positive; each line is wrapped on its own.
        If wordWrapLength > 0 Then
            col = w.makeWordWrapping(col, wordWrapLength)
        End If

        ' Replaces newComment, which apply writes, and refreshes the source view from it.
        newComment = col

        SourceView.Text = CollectionToCommentString(newComment)

    End Sub

    ''' <summary>
    ''' Produces the same fields in the same order as updateCommentVBdocman but as XML elements; for
    ''' example, a parameter gives &lt;param name="count"&gt;Items to read&lt;/param&gt;, and the
    ''' summary element is always present.
    ''' </summary>
    Private Sub updateCommentXML()
        On Error Resume Next

        Dim col As Collection
        col = New Collection

        Dim setlist As Collection

        Dim line As String = "<summary>" & description & "</summary>"
        appendLinesToCollection(line, col)

        Dim i, x As Long
        Dim param As ListItem
        If Trim$(remarks) <> "" Then
            appendLinesToCollection("<remarks>" & remarks & "</remarks>", col)
        End If

        For i = 1 To params.Count()
            param = CType(params.Item(i), ListItem)
            line = "<param name=" & """" & param.parameter & """" & ">" & param.label & "</param>"
            appendLinesToCollection(line, col)
        Next i


        For x = 1 To 3

            setlist = CType(settings.Item(x), Collection)

            If setlist.Count = 0 Then
            Else
                For i = 1 To setlist.Count()
                    param = CType(setlist.Item(i), ListItem)
                    ' For example, parameter mode, constant vbRead, value 1 and label "read only"
                    ' give <set param="mode" const="vbRead" value="1">read only</set>.
                    line = "<set param=" & """" & param.parameter & """"

                    line = line & " const=" & """" & param.constant & """"
                    line = line & " value=" & """" & param.constantValue & """" & ">" & param.label
                    line = line & "</set>"
                    appendLinesToCollection(line, col)
                Next

            End If
        Next x

        If Trim$(returns) <> "" Then
            appendLinesToCollection("<returns>" & returns & "</returns>", col)
        End If

        If Trim$(example) <> "" Then
            appendLinesToCollection("<example>" & example & "</example>", col)
        End If

        If Trim$(author) <> "" Then
            appendLinesToCollection("<author>" & author & "</author>", col)
        End If

        If Trim$(version) <> "" Then
            appendLinesToCollection("<version>" & version & "</version>", col)
        End If

        If Trim$(revision) <> "" Then
            appendLinesToCollection("<revision>" & revision & "</revision>", col)
        End If

        If Trim$(includesource) <> "" Then
            appendLinesToCollection("<includesource>yes</includesource>", col)
        End If

        If Trim$(user1) <> "" Then
            line = "<" & user1Name & ">"
            line = line & user1
            line = line & "</" & user1Name & ">"
            appendLinesToCollection(line, col)
        End If

        If Trim$(user2) <> "" Then
            line = "<" & user2Name & ">"
            line = line & user2
            line = line & "</" & user2Name & ">"
            appendLinesToCollection(line, col)
        End If

        If Trim$(user3) <> "" Then
            line = "<" & user3Name & ">"
            line = line & user3
            line = line & "</" & user3Name & ">"
            appendLinesToCollection(line, col)
        End If

        If Trim$(user4) <> "" Then
            line = "<" & user4Name & ">"
            line = line & user4
            line = line & "</" & user4Name & ">"
            appendLinesToCollection(line, col)
        End If

        If Trim$(user5) <> "" Then
            line = "<" & user5Name & ">"
            line = line & user5
            line = line & "</" & user5Name & ">"
            appendLinesToCollection(line, col)
        End If


        For i = 1 To see.Count()
            param = CType(see.Item(i), ListItem)
            line = "<seealso cref=" & """" & param.name & """" & ">" & param.label
            line = line & "</seealso>"
            appendLinesToCollection(line, col)
        Next i

        For i = 1 To exceptions.Count()
            param = CType(exceptions.Item(i), ListItem)
            line = "<exception cref=" & """" & param.name & """" & ">" & param.label
            line = line & "</exception>"
            appendLinesToCollection(line, col)
        Next i

        If Trim$(same) <> "" Then
            appendLinesToCollection("<same>" & same & "</same>", col)
        End If


        Dim w As WordWrapper
        w = New WordWrapper

        If wordWrapLength > 0 Then
            col = w.makeWordWrapping(col, wordWrapLength)
        End If

        newComment = col

        SourceView.Text = CollectionToCommentString(newComment)

    End Sub

    ''' <summary>
    ''' Splits multi-line text into one collection entry per line, so only the first line carries
    ''' the tag. With autoInsertEOL = 1, each break is first marked with $EOL$: "a" &amp; vbCrLf
    ''' &amp; "b" becomes "a$EOL$" and "b", and correctNewLines turns the marker back into a break.
    ''' </summary>
    Private Sub appendLinesToCollection(ByVal lines As String, ByVal col As Collection)
        If autoInsertEOL = 1 Then
            lines = Replace(lines, vbCrLf, "$EOL$" & vbCrLf)
        End If

        Dim i As Integer

        Dim x() As String
        x = Split(lines, vbCrLf)
        For i = 0 To UBound(x)
            col.Add(x(i))
        Next i
    End Sub

    ''' <summary>
    ''' In the @-tag style, an opening "'**" line comes first and each line gets a "'" prefix; for
    ''' example, ["Sum"] gives "'**" &amp; vbCrLf &amp; "'Sum". In the XML style, each line gets
    ''' xmlCommentLinePrefix with no header. An empty collection gives just "'**" in the first style
    ''' and Nothing in the second.
    ''' </summary>
    Public Function CollectionToCommentString(ByVal col As Collection) As String
        Dim x As String
        Dim firstline As Boolean = True
        Dim line As String
        If commentStyleProduce = commentStyle.vbdocmanComment Then
            line = "'**"
            For Each x In col
                line = line & vbCrLf & "'" & x
            Next x
        Else
            For Each x In col
                If firstline Then
                    line = xmlCommentLinePrefix & x
                Else
                    line = line & vbCrLf & xmlCommentLinePrefix & x
                End If
                firstline = False
            Next x

        End If
        CollectionToCommentString = line
    End Function

    Private Class WordWrapper

        ''' <summary>
        ''' Wraps each input line separately and concatenates the results; if anything throws, the
        ''' original collection is returned unchanged.
        ''' </summary>
        Public Function makeWordWrapping(ByVal lines As Collection, Optional ByVal lineLength As Integer = 80) As Collection
            Dim i, j As Integer
            Dim line As String
            Dim newline As Collection
            Try
                makeWordWrapping = New Collection
                For i = 1 To lines.Count
                    line = CType(lines(i), String)
                    newline = getWrappedLine(line, lineLength)
                    For j = 1 To newline.Count
                        makeWordWrapping.Add(newline.Item(j))
                    Next
                Next i
            Catch e As Exception
                makeWordWrapping = lines
            End Try
        End Function

        ' getWrappedLine - returns a collection of lines
        ' found by spliting 'line' by words so that 
        ' every item has the max length of 'maxLen'
        Public Function getWrappedLine(ByVal line As String, ByVal maxLen As Integer) As Collection

            ' Repeatedly cuts at the position that findWrapPosition returns, dropping the
            ' separator character itself. For example, with maxLen 10, "aaa bbb ccc ddd" breaks at
            ' the space at position 8 into "aaa bbb" and "ccc ddd". An empty input still yields
            ' one empty line, so blank lines survive wrapping.
            getWrappedLine = New Collection

            Dim pos As Long

            Do
                pos = findWrapPosition(line, maxLen)
                If pos <> 0 Then
                    getWrappedLine.Add(Strings.Left(line, CInt(pos - 1)))
                    line = Mid$(line, CInt(pos + 1))
                Else
                    getWrappedLine.Add(line)
                    line = ""
                End If
            Loop While Len(line) <> 0
        End Function

        ' returns the position of a character in the string to wrap
        Private Function findWrapPosition(ByVal line As String, ByVal maxLen As Integer) As Long

            Dim llen As Integer
            Dim pos As Integer

            llen = Len(line)
            If llen <= maxLen Then
                Return 0
            Else
                pos = InStrRev(line, " ", maxLen + 1)
                If pos = 0 Then
                    pos = InStrRev(line, vbTab, maxLen + 1)
                End If
                If pos = 0 Then
                    pos = InStr(maxLen + 1, line, " ")
                    If pos = 0 Then
                        pos = InStr(maxLen + 1, line, vbTab)
                    End If
                End If
                Return pos
            End If
        End Function

    End Class

End Class
