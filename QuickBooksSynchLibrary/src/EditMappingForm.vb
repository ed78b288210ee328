' Edits a QbXmlMapping handed in by the caller. It loads the mapping's request XML, name, filter,
' monthly start date and custom formatter into controls, then re-runs the request against the
' QuickBooks file and parses the response into a DataSet shown in a grid. The tables of that
' DataSet fill the table drop-down, and the chosen table's columns fill three primary-key
' drop-downs, each paired with a type drop-down. Save validates the input, writes the controls
' back into the mapping and rebuilds its Columns and PrimaryKeys. After the form closes, the
' caller reads MappingAdded and TemplateAdded.
Imports SydaRa.Forms
Imports QuickBooksSynchLibrary.QbXmlParsers
Imports SydaRa
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector.DBEntities
Imports SydaRa.Text

Public Class EditMappingForm

    ''' <summary>
    ''' Set only after a template has been written. MappingAdded is set by a successful Save and
    ''' cleared by Cancel.
    ''' </summary>
    Public TemplateAdded As Boolean = False
    Public MappingAdded As Boolean = False

    ''' <summary>
    ''' Save writes the edited values into this object. LoadQuickBooksResult works on a temporary
    ''' mapping instead, so a test query leaves this one unchanged.
    ''' </summary>
    Private Mapping As QbXmlMapping
    Private PathToQuickBooksFile As String = ""

    ''' <summary>
    ''' Index 0 of the table list, added by BindTables whenever there are tables. Code reading the
    ''' list treats index 0 as no selection.
    ''' </summary>
    Private Const PLEASE_SELECT_PROMPT As String = "Please select..."

    Public Sub New(ByVal PathToQuickBooksFile As String, ByRef Mapping As QbXmlMapping)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.PathToQuickBooksFile = PathToQuickBooksFile
        Me.Mapping = Mapping

    End Sub

    ''' <summary>
    ''' Returns "" when nothing or the prompt at index 0 is selected, so callers only ever see a
    ''' real table name or an empty string.
    ''' </summary>
    Private ReadOnly Property SelectedTable() As String
        Get
            If DrpTables.SelectedIndex = 0 Or DrpTables.SelectedItem Is Nothing Then
                Return ""
            End If
            Return DirectCast(DrpTables.SelectedItem, String)
        End Get
    End Property

    Private Sub EditMappingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A mapping with both Fields and TableName empty is treated as new.
        If Mapping.Fields = "" And _
            Mapping.TableName = "" Then
            Me.Text = "Create Mapping"
        Else
            Me.Text = "Edit Mapping"
        End If


        ' The type lists and formatters must exist before BindData, because BindData searches them
        ' to reselect saved values. A failure here still lets the form load.
        Try
            BindPrimaryKeyTypes()
            BindCustomFormatters()
        Catch ex As Exception
            MsgBox("The primary key types could not be bound: " & ex.Message, , "Primary Keys")
        End Try

        Try
            BindData()
        Catch ex As Exception
            MsgBox("Your mapping could not be bound: " & ex.Message, , "Binding Error")
        End Try
    End Sub

    Private Sub BindData()
        TxtName.Text = Mapping.Name
        TxtSource.Text = Mapping.RequestXML
        ' Remembers the loaded request, so TxtSource_Leave only asks to re-query when the user
        ' really changes it.
        PreviousQbXml = Mapping.RequestXML
        TxtWhere.Text = Mapping.Where

        ' #12:00:00 AM# is the default Date value, which stands for monthly querying being off.
        ' Save writes the same value back when the box is unchecked.
        If Mapping.QueryMonthlyFrom <> #12:00:00 AM# Then
            Me.ChkQueryMonthly.Checked = True
            Me.DTPQueryMonthlyFrom.Value = Mapping.QueryMonthlyFrom
        Else
            Me.ChkQueryMonthly.Checked = False
        End If
        ' Called directly because CheckedChanged doesn't fire when Checked keeps its value, so the
        ' date picker's enabled state would otherwise stay wrong.
        ChkQueryMonthly_CheckedChanged(Nothing, Nothing)

        ' Items are ListViewItems whose Text is the parser's ShortName, so the saved name is
        ' matched exactly, including case.
        If Not Mapping.CustomFormatterClassName = "" Then
            For Each Itm As ListViewItem In Me.DrpCustomFormatter.Items
                If Itm.Text = Mapping.CustomFormatterClassName Then
                    DrpCustomFormatter.SelectedItem = Itm
                    Exit For
                End If
            Next
        End If

        ' Queries QuickBooks and binds the tables. If an exception escapes, it is shown beside the
        ' request box and table and key reselection is skipped.
        If TxtSource.Text <> "" Then
            Try
                BtnReloadData_LinkClicked(Nothing, Nothing)
            Catch ex As Exception
                Highlight.ShowHighlight(Me, TxtSource, Highlight.HighlightAlign.BelowRight, ex.Message, True)
                Exit Sub
            End Try
        End If

        'presuming our request worked, bind the tables
        BindTables()

        'now select the corresponding table (must be done after load)
        For Each Itm As String In Me.DrpTables.Items
            ' Case-insensitive match. Setting SelectedIndex fires DrpTables_SelectedIndexChanged,
            ' which fills the key drop-downs, and that has to happen before BindPrimaryKey below.
            If Itm.ToLower = Mapping.QuickBooksTable.ToLower Then
                DrpTables.SelectedIndex = DrpTables.Items.IndexOf(Itm)
                Exit For
            End If
        Next

        ' Only the first three saved keys can be shown. Any further keys are ignored here.
        If (Mapping.PrimaryKeys.Count > 0) Then
            BindPrimaryKey(Mapping.PrimaryKeys(0), DrpPrimary1, DrpPrimaryType1)

            If (Mapping.PrimaryKeys.Count > 1) Then
                BindPrimaryKey(Mapping.PrimaryKeys(1), DrpPrimary2, DrpPrimaryType2)

                If (Mapping.PrimaryKeys.Count > 2) Then
                    BindPrimaryKey(Mapping.PrimaryKeys(2), DrpPrimary3, DrpPrimaryType3)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys are matched by DisplayName rather than by reference, because BindColumns builds new
    ''' Column objects. If nothing matches, the current selection is left as it is.
    ''' </summary>
    Private Sub BindPrimaryKey(ByVal PK As Column, ByRef DrpKey As ComboBox, ByRef DrpType As ComboBox)
        'bind the primary key combo
        For i As Integer = 0 To DrpKey.Items.Count - 1
            Dim Column As Column = DrpKey.Items.Item(i)
            If Column.DisplayName = PK.DisplayName Then
                DrpKey.SelectedIndex = i
                Exit For
            End If
        Next

        'bind the primary key type combo
        For i As Integer = 0 To DrpType.Items.Count - 1
            ' The type items are the name strings from Enum.GetNames, so each one is parsed back
            ' to compare with the key's type.
            Dim ColumnType As ColumnTypes = CType([Enum].Parse(GetType(ColumnTypes), DrpType.Items.Item(i)), ColumnTypes)
            If ColumnType = PK.SQLColumnType Then
                DrpType.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub BindPrimaryKeyTypes()
        ' Each GetNames call returns a new array, so the three combos are bound to separate
        ' sources and keep independent selections.
        DrpPrimaryType1.DataSource = [Enum].GetNames(GetType(ColumnTypes))
        DrpPrimaryType2.DataSource = [Enum].GetNames(GetType(ColumnTypes))
        DrpPrimaryType3.DataSource = [Enum].GetNames(GetType(ColumnTypes))
    End Sub

    Private Sub BindCustomFormatters()
        Me.DrpCustomFormatter.Items.Clear()

        ' Tag holds the parser instance, which LoadQuickBooksResult and Save read back. Text holds
        ' the ShortName that BindData matches on.
        For Each Parser As QbXmlParserBase In QbXmlParserBase.GetAllParserTypes
            Dim Itm As New ListViewItem
            Itm.Text = Parser.ShortName
            Itm.Tag = Parser
            Me.DrpCustomFormatter.Items.Add(Itm)
        Next

        ' Inserted at index 0 after the loop, with no Tag, so choosing it makes Save store an
        ' empty formatter name.
        Dim ItmNone As New ListViewItem
        ItmNone.Text = "(none)"
        Me.DrpCustomFormatter.Items.Insert(0, ItmNone)

    End Sub

    ''' <summary>
    ''' Clearing the items drops the selection. An empty or missing result leaves the list empty, so
    ''' SelectedTable returns "".
    ''' </summary>
    Private Sub BindTables()
        DrpTables.Items.Clear()

        If QuickBooksResult Is Nothing Then
            Exit Sub
        End If

        For Each Table As DataTable In QuickBooksResult.Tables
            DrpTables.Items.Add(Table.TableName)
        Next

        'we have a new result, so put a prompt first so that a table can be selected
        If DrpTables.Items.Count > 0 Then
            DrpTables.Items.Insert(0, PLEASE_SELECT_PROMPT)
        End If
    End Sub

    ''' <summary>
    ''' The response DataSet carries no types, so every DataColumn becomes a nullable text Column
    ''' with a MaxLength of 4000.
    ''' </summary>
    Private Sub BindColumns(ByVal TableName As String)
        If TableName = "" Then
            Exit Sub
        End If

        ' Hidden while the lists are rebuilt. If the table is missing, the early exit leaves all
        ' three hidden.
        DrpPrimary1.Visible = False
        DrpPrimary2.Visible = False
        DrpPrimary3.Visible = False

        Dim columns As New ArrayList

        'obtain the columns from QB XML dataset instead
        Dim Table As DataTable = QuickBooksResult.Tables(TableName)
        If Table Is Nothing Then
            MsgBox("Table '" & TableName & "' does not exist in the current QuickBooks data result", , "Invalid Table Name")
            Exit Sub
        End If

        For Each QbColumn As DataColumn In Table.Columns
            Dim Col As New Column
            Col.DisplayName = QbColumn.ColumnName
            Col.SQLColumnType = ColumnTypes.text
            Col.MaxLength = 4000
            Col.IsNullable = True

            columns.Add(Col)
        Next

        DrpPrimary1.Items.Clear()
        DrpPrimary2.Items.Clear()
        DrpPrimary3.Items.Clear()
        DrpPrimary1.Visible = True
        DrpPrimary2.Visible = True
        DrpPrimary3.Visible = True

        'bind all columns to the primary key drop down
        For Each Col As Column In columns
            DrpPrimary1.Items.Add(Col)
            DrpPrimary2.Items.Add(Col)
            DrpPrimary3.Items.Add(Col)
        Next

        ' DisplayMember makes the combos show each Column's DisplayName.
        DrpPrimary1.Text = ""
        DrpPrimary1.DisplayMember = "DisplayName"
        DrpPrimary2.Text = ""
        DrpPrimary2.DisplayMember = "DisplayName"
        DrpPrimary3.Text = ""
        DrpPrimary3.DisplayMember = "DisplayName"

        ' Columns flagged PrimaryKey are preselected in order into the three pairs. Count only
        ' advances on flagged columns, and a fourth flagged column ends the method.
        Dim Count As Integer = 0
        For Each Col As Column In columns
            If Col.PrimaryKey Then
                Select Case Count
                    Case 0
                        BindPrimaryKey(Col, DrpPrimary1, DrpPrimaryType1)
                    Case 1
                        BindPrimaryKey(Col, DrpPrimary2, DrpPrimaryType2)
                    Case 2
                        BindPrimaryKey(Col, DrpPrimary3, DrpPrimaryType3)
                    Case Else
                        Exit Sub
                End Select
                Count += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' One handler serves all three key combos; sender decides which type combo follows it.
    ''' </summary>
    Private Sub DrpPrimary_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpPrimary1.SelectedIndexChanged, DrpPrimary2.SelectedIndexChanged, DrpPrimary3.SelectedIndexChanged
        If sender Is DrpPrimary1 Then
            SetKeyType(DrpPrimary1, DrpPrimaryType1)
        ElseIf sender Is DrpPrimary2 Then
            SetKeyType(DrpPrimary2, DrpPrimaryType2)
        ElseIf sender Is DrpPrimary3 Then
            SetKeyType(DrpPrimary3, DrpPrimaryType3)
        End If
    End Sub
    ''' <summary>
    ''' Selects the type whose name matches the column's SQLColumnType, which is "text" for columns
    ''' built by BindColumns. IndexOf gives -1 when nothing matches, and that clears the selection.
    ''' Any exception is ignored.
    ''' </summary>
    Private Sub SetKeyType(ByRef DrpKey As ComboBox, ByRef DrpType As ComboBox)
        If Not DrpKey.SelectedItem Is Nothing Then
            Try
                Dim Clm As Column = DrpKey.SelectedItem
                DrpType.SelectedIndex = DrpType.Items.IndexOf(Clm.SQLColumnType.ToString)
            Catch ex As Exception
            End Try

        Else
            DrpType.SelectedIndex = -1
        End If
    End Sub
    ''' <summary>
    ''' Writes the chosen type into the selected Column itself. Because Save added the same object
    ''' from DrpPrimary1.Items to Mapping.Columns, that entry carries the type too. Choosing one
    ''' column in two drop-downs adds it to PrimaryKeys twice. An empty type text makes Enum.Parse
    ''' throw, and the error reaches BtnSave_Click.
    ''' </summary>
    Private Sub SavePrimaryKey(ByRef DrpKey As ComboBox, ByRef DrpType As ComboBox)
        Dim Col As Column = DrpKey.SelectedItem
        If Not Col Is Nothing Then
            If Col.DisplayName = PLEASE_SELECT_PROMPT Then
                Exit Sub
            End If
            Col.SQLColumnType = CType([Enum].Parse(GetType(ColumnTypes), DrpType.Text), ColumnTypes)
            Mapping.PrimaryKeys.Add(Col)

            Dim Exists As Boolean = False
            For Each Clm As Column In Mapping.Columns
                If Clm.Name = Col.Name Then
                    Exists = True
                    Exit For
                End If
            Next
            If Not Exists Then
                Mapping.Columns.Add(Col)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is the prompt, so it never triggers column binding.
    ''' </summary>
    Private Sub DrpTables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpTables.SelectedIndexChanged
        If DrpTables.SelectedIndex = 0 Or DrpTables.SelectedItem Is Nothing Then
            Exit Sub
        End If

        Dim SelTable As String = SelectedTable

        If SelTable = "" Or SelTable = PLEASE_SELECT_PROMPT Then
            Exit Sub
        End If

        BindColumns(SelTable)
    End Sub


#Region " Save Section"
    ''' <summary>
    ''' The form closes only when validation passes. Exceptions keep it open and are reported.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Try
            If Save() Then
                MappingAdded = True
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "Save Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Runs Save first, so the template holds the current edits. The mapping keeps those edits even
    ''' if writing the template fails, and MappingAdded is not set here.
    ''' </summary>
    Private Sub BtnSaveAsTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSaveAsTemplate.Click
        If MsgBox("This will save your mapping in the common templates folder, allowing you to load it into another QuickBooks transfer at a later date. Continue?", MsgBoxStyle.YesNo, "Save Template?") = MsgBoxResult.No Then
            Exit Sub
        End If

        Try
            If Not Save() Then
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor
            QbXmlMapping.SaveMappingTemplate(Mapping)
            TemplateAdded = True
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        MappingAdded = False
        Me.Close()
    End Sub

    Private PreviousQbXml As String = ""
    Private Sub TxtSource_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSource.Leave
        ' A changed request makes the old result invalid, so the grid is cleared. If the user
        ' declines, nothing is reloaded.
        If TxtSource.Text <> PreviousQbXml Then
            PreviousQbXml = TxtSource.Text
            QuickBooksResult = Nothing

            If MsgBox("You must re-query Quick Books in order to modify the other values in this mapping. Reload now?", MsgBoxStyle.YesNo, "Re-query Quick Books") = MsgBoxResult.Yes Then
                BtnReloadData_LinkClicked(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The setter marshals to the UI thread through Invoke when needed. The getter reads the grid's
    ''' DataSource, so the grid is the only place the result is kept.
    ''' </summary>
    Private Delegate Sub BindQuickBooksResultDelegate(ByVal Value As DataSet)
    Private BindQuickBooksResultMarshaller As New BindQuickBooksResultDelegate(AddressOf BindQuickBooksResult)
    Private Property QuickBooksResult() As DataSet
        Get
            Return DGResult.DataSource
        End Get
        Set(ByVal Value As DataSet)
            If Me.InvokeRequired Then
                Me.Invoke(BindQuickBooksResultMarshaller, New Object() {Value})
                Exit Property
            End If

            BindQuickBooksResult(Value)
        End Set
    End Property
    Private Sub BindQuickBooksResult(ByVal DS As DataSet)
        Try
            DGResult.DataSource = DS
        Catch ex As Exception
            MsgBox("The QuickBooks result could not be bound to the form: " & ex.Message, , "Binding Failed")
        End Try

        ' The grid, the grid link and the data group box are shown only while there is a result.
        DGResult.Visible = Not DS Is Nothing
        BtnXMLGrid.Enabled = Not DS Is Nothing
        GBData.Visible = Not DS Is Nothing

        ' The raw view depends only on whether response text exists, regardless of whether it
        ' parsed.
        TxtResult.Visible = TxtResult.TextLength > 0
        BtnXMLRaw.Enabled = TxtResult.TextLength > 0

        If DGResult.Visible Then
            DGResult.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Builds a temporary mapping with just the request and formatter, sends it to the QuickBooks
    ''' file and parses the XML reply. The raw text goes into TxtResult and the DataSet into
    ''' QuickBooksResult.
    ''' </summary>
    Private Sub LoadQuickBooksResult()
        Try
            Cursor.Current = Cursors.WaitCursor
            QuickBooksResult = Nothing
            TxtResult.Clear()

            ' Returns without throwing, so BtnReloadData_LinkClicked still calls BindTables, which
            ' empties the table list.
            If TxtSource.Text = "" Then
                TabControl1.SelectedTab = TabQuickBooks
                TabControl1.Refresh()
                Highlight.ShowHighlight(Me, TxtSource, SydaRa.Forms.Highlight.HighlightAlign.BelowRight, "Please specify the QuickBooks XML request data", True)
                Exit Sub
            End If

            Dim NewMapping As New QbXmlMapping
            NewMapping.RequestXML = TxtSource.Text

            'fetch a custom parser if entered
            If Not Me.DrpCustomFormatter.SelectedItem Is Nothing Then
                Dim Usr As QbXmlParserBase = CType(Me.DrpCustomFormatter.SelectedItem, ListViewItem).Tag
                If Not Usr Is Nothing Then
                    NewMapping.CustomFormatterClassName = Usr.ShortName
                End If
            End If

            'get data from quickbooks
            TxtResult.Text = NewMapping.RequestQuickBooksData(PathToQuickBooksFile)

            'try to convert XML string to dataset
            'note: the QB xml request response results are NOT strongly typed
            Dim xmlSR As System.IO.StringReader = Nothing
            Dim xmlTR As System.Xml.XmlReader = Nothing
            Try
                Dim result As New DataSet
                Try
                    xmlSR = New System.IO.StringReader(TxtResult.Text)
                    Dim TextReader As New System.Xml.XmlTextReader(xmlSR)
                    ' With no resolver, the reader does not fetch external DTDs or entities named
                    ' in the response.
                    TextReader.XmlResolver = Nothing
                    xmlTR = TextReader
                Catch ex As Exception
                    Throw New Exception("The response could not be parsed to XML: " & ex.Message)
                End Try

                ' ReadXml infers the tables and columns from the response itself, so the columns
                ' differ from one request to another.
                result.ReadXml(xmlTR)
                QuickBooksResult = result
            Catch ex As Exception
                ' Any parse failure is rethrown with this message and shown by
                ' BtnReloadData_LinkClicked.
                Throw New Exception("The QuickBooks Request succeeded, but the returning data could not be bound to your form (" & ex.Message & ")")
            Finally
                If Not xmlSR Is Nothing Then xmlSR.Close()
                If Not xmlTR Is Nothing Then xmlTR.Close()
            End Try

        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Also called directly with Nothing arguments from BindData and TxtSource_Leave.
    ''' </summary>
    Private Sub BtnReloadData_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles BtnReloadData.LinkClicked
        Try
            LoadQuickBooksResult()
            BindTables() 'reload the tables for schema mapping
        Catch ex As Exception
            MsgBox(ex.Message, , "Quick Books")
        End Try
    End Sub

    ''' <summary>
    ''' Trims the name in place, then checks for a name, a table and at least one key. Every problem
    ''' is collected and shown in one message.
    ''' </summary>
    Private Function ValidateDetails() As Boolean
        Dim Errors As New StringBuilder(vbCrLf, 100, True)
        TxtName.Text = Trim(TxtName.Text)

        If TxtName.Text = "" Then
            Errors.Append("Please specify a name for this mapping")
        End If

        ' The key check only runs once a table is chosen.
        If SelectedTable = "" Then
            Errors.Append("Please specify a table to upload")
        ElseIf DrpPrimary1.SelectedItem Is Nothing And _
            DrpPrimary2.SelectedItem Is Nothing And _
            DrpPrimary3.SelectedItem Is Nothing Then
            Errors.Append("Please specify the unique identifier for this table")
        End If

        If Errors.Length > 0 Then
            MsgBox(Errors.ToString, , "Invalid Details")
            Return False
        Else
            Return True
        End If
    End Function

    Private Function Save() As Boolean
        'validate
        If Not ValidateDetails() Then Return False

        ' Fields are copied in before Columns and PrimaryKeys are rebuilt, so a failure in
        ' SavePrimaryKey leaves these already changed.
        Mapping.RequestXML = TxtSource.Text
        Mapping.Name = TxtName.Text
        Mapping.Where = TxtWhere.Text
        If Me.ChkQueryMonthly.Checked Then
            Mapping.QueryMonthlyFrom = Me.DTPQueryMonthlyFrom.Value
        Else
            Mapping.QueryMonthlyFrom = #12:00:00 AM#
        End If

        If Not Me.DrpCustomFormatter.SelectedItem Is Nothing Then
            Dim CustomParser As QbXmlParserBase = CType(Me.DrpCustomFormatter.SelectedItem, ListViewItem).Tag
            If Not CustomParser Is Nothing Then
                Mapping.CustomFormatterClassName = CustomParser.ShortName
            Else
                Mapping.CustomFormatterClassName = ""
            End If
        Else
            Mapping.CustomFormatterClassName = ""
        End If

        ' Validation guarantees a table here, which also means BindColumns has filled DrpPrimary1.
        Mapping.QuickBooksTable = SelectedTable

        'add columns
        Mapping.Columns.Clear()
        For Each Column As Column In DrpPrimary1.Items
            Mapping.Columns.Add(Column)
        Next

        'add primary keys
        Mapping.PrimaryKeys.Clear()
        SavePrimaryKey(DrpPrimary1, DrpPrimaryType1)
        SavePrimaryKey(DrpPrimary2, DrpPrimaryType2)
        SavePrimaryKey(DrpPrimary3, DrpPrimaryType3)

        Return True
    End Function

#End Region

    ''' <summary>
    ''' The date only matters when monthly querying is on.
    ''' </summary>
    Private Sub ChkQueryMonthly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkQueryMonthly.CheckedChanged
        DTPQueryMonthlyFrom.Enabled = ChkQueryMonthly.Checked
    End Sub

    ''' <summary>
    ''' The grid and raw text are stacked, so switching views is done by z-order.
    ''' </summary>
    Private Sub BtnXMLGrid_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles BtnXMLGrid.LinkClicked
        DGResult.BringToFront()
    End Sub

    ''' <summary>
    ''' Shows the raw response XML above the grid.
    ''' </summary>
    Private Sub BtnXMLRaw_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles BtnXMLRaw.LinkClicked
        TxtResult.BringToFront()
    End Sub
End Class
