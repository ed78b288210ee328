' Lets a user create or edit a DBMapping by choosing a table, the columns to transport, up to
' three key columns with their SQL types, and a filter. On load it binds the key-type lists, tries
' to list the source database's tables, then copies the mapping into the controls. If the tables
' or columns cannot be read, it falls back to free-text boxes. Which set of controls is visible is
' the shared state that every later step checks to decide where to read input. Saving validates
' the input, rewrites the mapping's table, columns, keys and filter, sets MappingAdded and closes.
Imports SydaRa.DB
Imports SydaRa
Namespace synchronizeDatabase
Public Class EditDatabaseMappingForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Indicates whether a mapping was added that needs to be synchronized
    ''' </summary>
    ''' <remarks>Set the value of this within the form to communicate back to the parent
    ''' form about whether a mapping has been added</remarks>
    Public MappingAdded As Boolean


    ''' <summary>
    ''' Queried for tables and columns; each query opens a connection and closes it in a Finally
    ''' block.
    ''' </summary>
    Private SourceDB As BaseDatabase
    ''' <summary>
    ''' Sentinel text put in row 0 of the table list and as a placeholder key entry; code compares
    ''' against it to detect that nothing real was chosen.
    ''' </summary>
    Private Const PLEASE_SELECT_PROMPT As String = "Please select..."
    ''' <summary>
    ''' Save writes the user's choices straight into this object's properties and collections.
    ''' </summary>
    Private Mapping As DBMapping
#Region "Path drawings"
    Private FormPath As System.Drawing.Drawing2D.GraphicsPath
    Private BoxPath As System.Drawing.Drawing2D.GraphicsPath
    Private BoxBrush As System.Drawing.Drawing2D.LinearGradientBrush
    Private BorderPen As New System.Drawing.Pen(Color.Black, 2)
#End Region
    ''' <summary>
    ''' Table whose columns were last bound; the table text box's Leave handler compares against it
    ''' to avoid querying again for an unchanged name.
    ''' </summary>
    Private PreviousTableName As String = ""


    ''' <summary>
    ''' Edits a database mapping
    ''' </summary>
    ''' <param name="DatabaseToExtractInfoFrom">Database object containing data which must be extracted</param>
    Public Sub New(ByVal DatabaseToExtractInfoFrom As SydaRa.DB.BaseDatabase, _
        ByVal DBMappingToEdit As DBMapping)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        SourceDB = DatabaseToExtractInfoFrom
        Mapping = DBMappingToEdit
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Returns "" for the prompt row or no selection; otherwise reads the second column of the
    ''' bound row by position, not the "tablename" column by name. In text mode it returns the
    ''' trimmed text.
    ''' </summary>
    Private ReadOnly Property SelectedTable() As String
        Get
            If DrpTables.Visible Then
                If DrpTables.SelectedIndex = 0 Or DrpTables.SelectedItem Is Nothing Then
                    Return ""
                Else
                    Return CType(DrpTables.SelectedItem, System.Data.DataRowView).Row.Item(1)
                End If
            Else
                Return TxtTable.Text.Trim
            End If
        End Get
    End Property


#End Region


    Private Sub EditDatabaseMappingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A mapping with neither fields nor table name is treated as new.
        If Mapping.Fields = "" And Mapping.TableName = "" Then
            Me.Text = "Create Mapping"
        Else
            Me.Text = "Edit Mapping"
        End If

        ' Order matters: the type lists must exist before BindData looks up key types, and
        ' BindTables decides which controls are visible, which BindData then checks.
        BindPrimaryKeyTypes()

        BindTables()

        BindData()

    End Sub

#Region "Selecting tables"
    ''' <summary>
    ''' Copies the mapping into whichever controls BindTables left visible.
    ''' </summary>
    Private Sub BindData()
        'try to locate the table in the table list
        If DrpTables.Visible Then
            For Each ZItem As DataRowView In DrpTables.Items
                If SydaRa.Conversion.ToText(ZItem.Item("tablename")).ToLower = Mapping.TableName.ToLower Then
                    ' Setting SelectedIndex raises DrpTables_SelectedIndexChanged, which calls
                    ' BindColumns, so the column list and key dropdowns are filled before the
                    ' loops below try to match against them. The match ignores case; if no table
                    ' matches, no columns are loaded.
                    DrpTables.SelectedIndex = (DrpTables.Items.IndexOf(ZItem))
                    Exit For
                End If
            Next
        Else
            TxtTable.Text = Mapping.TableName
            ' Calls the Leave handler directly to load the columns for the stored name; an empty
            ' name equals the initial PreviousTableName, so nothing is queried.
            TxtTable_TextChanged(Nothing, Nothing)
        End If
        PreviousTableName = Mapping.TableName

        'try to locate the columns in the list
        Dim ZColStr As String = Mapping.Fields
        ' Fields is comma-separated; each entry matches a list item ignoring square brackets,
        ' surrounding spaces and case, so "[Name]" selects an item "name".
        For Each ZCol As String In ZColStr.Split(",")
            For Each ZColEntry As System.Windows.Forms.ListViewItem In LstColumns.Items
                If Trim(ZColEntry.Text.TrimEnd("]").TrimStart("[")).ToLower = Trim(ZCol.TrimEnd("]").TrimStart("[")).ToLower Then
                    LstColumns.Items(LstColumns.Items.IndexOf(ZColEntry)).Selected = True
                    Exit For
                End If
            Next
            ' Every entry is also appended to the text box, one per line, whether or not it
            ' matched, so text mode shows the stored columns.
            TxtColumns.Text &= ZCol & vbCrLf
        Next

        'Get the primary keys. These contain references to the SQL column type
        If Mapping.PrimaryKeys.Count > 0 Then
            ' Stored keys are bound after BindColumns' auto-detected keys, so they override them;
            ' a fourth or later key is not shown.
            BindPrimaryKey(CType(Mapping.PrimaryKeys.Item(0), SydaRa.DB.DBInspector.DBEntities.Column), DrpPrimary1, TxtPrimary1, DrpPrimaryType1)
            If Mapping.PrimaryKeys.Count > 1 Then
                BindPrimaryKey(CType(Mapping.PrimaryKeys.Item(1), SydaRa.DB.DBInspector.DBEntities.Column), DrpPrimary2, TxtPrimary2, DrpPrimaryType2)
                If Mapping.PrimaryKeys.Count > 2 Then
                    BindPrimaryKey(CType(Mapping.PrimaryKeys.Item(2), SydaRa.DB.DBInspector.DBEntities.Column), DrpPrimary3, TxtPrimary3, DrpPrimaryType3)
                End If
            End If
        End If

        'Bind the filter
        TxtWhere.Text = Mapping.Where
    End Sub

    ''' <summary>
    ''' Selects the key entry with the same DisplayName and the type entry equal to the key's
    ''' SQLColumnType, and copies the name into the text box. Both sets of controls are set, so it
    ''' works in either mode; when nothing matches, the selection is left as it was.
    ''' </summary>
    Private Sub BindPrimaryKey(ByVal PK As SydaRa.DB.DBInspector.DBEntities.Column, _
        ByRef DrpKey As Windows.Forms.ComboBox, ByRef TxtKey As Windows.Forms.TextBox, _
        ByRef DrpType As Windows.Forms.ComboBox)

        For ZIndex As Int32 = 0 To DrpKey.Items.Count - 1
            If CType(DrpKey.Items.Item(ZIndex), SydaRa.DB.DBInspector.DBEntities.Column).DisplayName = PK.DisplayName Then
                DrpKey.SelectedIndex = ZIndex
                Exit For
            End If
        Next
        For ZIndex As Int32 = 0 To DrpType.Items.Count - 1
            ' Items are enum names from BindPrimaryKeyTypes, so each parses back to its value.
            Dim ZColumnType As SydaRa.DB.DBInspector.DBEntities.ColumnTypes = _
                System.Enum.Parse(GetType(SydaRa.DB.DBInspector.DBEntities.ColumnTypes), DrpType.Items.Item(ZIndex))
            If ZColumnType = PK.SQLColumnType Then
                DrpType.SelectedIndex = ZIndex
                Exit For
            End If
        Next
        TxtKey.Text = PK.DisplayName
    End Sub

    Private Sub BindPrimaryKeyTypes()
        ' Each combo gets its own array from a separate GetNames call; binding all three to one
        ' array instance would make them share one position within the form's binding context.
        DrpPrimaryType1.DataSource = [Enum].GetNames(GetType(SydaRa.DB.DBInspector.DBEntities.ColumnTypes))
        DrpPrimaryType2.DataSource = [Enum].GetNames(GetType(SydaRa.DB.DBInspector.DBEntities.ColumnTypes))
        DrpPrimaryType3.DataSource = [Enum].GetNames(GetType(SydaRa.DB.DBInspector.DBEntities.ColumnTypes))
    End Sub

    ''' <summary>
    ''' A successful table query switches the form to dropdown mode; any exception leaves it in
    ''' free-text mode for the table and keys.
    ''' </summary>
    Private Sub BindTables()
        Try
            SourceDB.OpenConnection()
            Dim ZDataTable As DataTable = SourceDB.db_GetTables
            'binds the table names of the db to the table selector
            Dim ZRow As DataRow = ZDataTable.NewRow
            ZRow("tablename") = PLEASE_SELECT_PROMPT
            ' The prompt row sits at index 0, which is why the selection checks treat index 0 as
            ' no choice.
            ZDataTable.Rows.InsertAt(ZRow, 0)
            DrpTables.DataSource = ZDataTable
            DrpTables.DisplayMember = "tablename"
            DrpTables.ValueMember = "tablename"
            DrpTables.Visible = True
            TxtTable.Visible = False
            TxtColumns.Visible = False
            TxtPrimary1.Visible = False
            TxtPrimary2.Visible = False
            TxtPrimary3.Visible = False
        Catch ex As Exception
            DrpTables.Visible = False
            TxtTable.Visible = True
            DrpPrimary1.Visible = False
            DrpPrimary2.Visible = False
            DrpPrimary3.Visible = False
        Finally
            ' Runs even when opening the connection failed.
            SourceDB.CloseConnection()
        End Try
    End Sub

    Private Sub DrpTables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpTables.SelectedIndexChanged
        ' The prompt row or an empty selection loads nothing.
        If DrpTables.SelectedIndex = 0 Or DrpTables.SelectedItem Is Nothing Then Return
        Dim ZTarget As String = SelectedTable
        If ZTarget = "" Or ZTarget = PLEASE_SELECT_PROMPT Then Return
        BindColumns(ZTarget)
    End Sub

    ''' <summary>
    ''' Despite its name, this runs when focus leaves the box, not on each keystroke; an unchanged
    ''' name skips the query.
    ''' </summary>
    Private Sub TxtTable_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtTable.Leave
        If SelectedTable = PreviousTableName Then Return
        BindColumns(SelectedTable)
    End Sub

    ''' <summary>
    ''' Hides both the dropdown and text controls, then shows the dropdown set if the columns were
    ''' read, or the text set if they were not.
    ''' </summary>
    Private Sub BindColumns(ByVal TableName As String)
        If TableName = "" Then Return
        LstColumns.Visible = False
        DrpPrimary1.Visible = False
        DrpPrimary2.Visible = False
        DrpPrimary3.Visible = False
        TxtColumns.Visible = False
        TxtPrimary1.Visible = False
        TxtPrimary2.Visible = False
        TxtPrimary3.Visible = False

        ' Only the query uses the formatted name; PreviousTableName later stores the unformatted
        ' SelectedTable.
        TableName = SourceDB.FormatTableName(TableName)
        Dim ZColumns As New ArrayList
        Dim OK As Boolean = False
        Try
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            SourceDB.OpenConnection()
            ZColumns.AddRange(SourceDB.db_GetColumns(TableName))
            ' Set only when the column query returns without an exception.
            OK = True
        Catch ex As Exception
            SydaRa.Forms.Highlight.ShowHighlight(Me, TxtColumns, _
                       SydaRa.Forms.Highlight.HighlightAlign.Right, "The structure of this table could not be automatically detected. Please manually enter the columns you wish to transport, one per line", _
                     False)
        Finally
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            SourceDB.CloseConnection()
        End Try

        If OK Then
            'bind the columns of the db to the column selector box
            LstColumns.Items.Clear()
            ' Clearing the items also drops any earlier key selection.
            DrpPrimary1.Items.Clear()
            DrpPrimary2.Items.Clear()
            DrpPrimary3.Items.Clear()
            LstColumns.Visible = True
            DrpPrimary1.Visible = True
            DrpPrimary2.Visible = True
            DrpPrimary3.Visible = True

            'We add a holder column containing "Please select..." text, which is in actuality just a blank column
            Dim ZColumnHolder As New SydaRa.DB.DBInspector.DBEntities.Column
            ' The placeholder takes index 0 of each key dropdown; SavePrimaryKey skips it by its
            ' DisplayName. The same instance is added to all three lists.
            ZColumnHolder.DisplayName = PLEASE_SELECT_PROMPT
            DrpPrimary1.Items.Add(ZColumnHolder)
            DrpPrimary2.Items.Add(ZColumnHolder)
            DrpPrimary3.Items.Add(ZColumnHolder)

            For Each ZCol As DBInspector.DBEntities.Column In ZColumns
                Dim ZListItem As New Windows.Forms.ListViewItem(ZCol.Name)
                ' The Tag holds the Column itself, so Save can add the original object to the
                ' mapping.
                ZListItem.Tag = ZCol
                LstColumns.Items.Add(ZListItem)
                DrpPrimary1.Items.Add(ZCol)
                DrpPrimary2.Items.Add(ZCol)
                DrpPrimary3.Items.Add(ZCol)
            Next
            DrpPrimary1.Text = ""
            ' Entries are shown by DisplayName, while the column list shows Name.
            DrpPrimary1.DisplayMember = "DisplayName"

            DrpPrimary2.Text = ""
            DrpPrimary2.DisplayMember = "DisplayName"

            DrpPrimary3.Text = ""
            DrpPrimary3.DisplayMember = "DisplayName"

            ' The first three columns flagged PrimaryKey are bound to key slots 1 to 3 in query
            ' order; further ones match no Case and are ignored.
            Dim ZKeyCount As Int32 = 0
            For Each ZCol As DBInspector.DBEntities.Column In ZColumns
                If ZCol.PrimaryKey Then
                    Select Case ZKeyCount
                        Case 0
                            BindPrimaryKey(ZCol, DrpPrimary1, TxtPrimary1, DrpPrimaryType1)
                        Case 1
                            BindPrimaryKey(ZCol, DrpPrimary2, TxtPrimary2, DrpPrimaryType2)
                        Case 2
                            BindPrimaryKey(ZCol, DrpPrimary3, TxtPrimary3, DrpPrimaryType3)
                    End Select
                    ZKeyCount += 1
                End If
            Next
        Else
            TxtColumns.Visible = True
            TxtPrimary1.Visible = True
            TxtPrimary2.Visible = True
            TxtPrimary3.Visible = True
        End If
        ' Recorded even when the query failed, so leaving the box again with the same name does
        ' not retry.
        PreviousTableName = SelectedTable
    End Sub
#End Region

#Region "Saving mappings"
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Close()
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' Validation messages are collected here; if there are any, they are shown and the mapping
        ' is left unchanged.
        Dim ZOutput As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
        Try
            Dim ZTable As String = SelectedTable
            ' Trimmed values are written back so the emptiness checks and the later splits see
            ' clean text.
            TxtColumns.Text = Trim(TxtColumns.Text)
            TxtPrimary1.Text = Trim(TxtPrimary1.Text)
            TxtPrimary2.Text = Trim(TxtPrimary2.Text)
            TxtPrimary3.Text = Trim(TxtPrimary3.Text)
            If ZTable = "" Then
                ZOutput.Append("Please specify a table to upload")
            Else
                If LstColumns.Visible Then
                    If LstColumns.SelectedItems.Count = 0 Then ZOutput.Append("You have not specified the columns to upload")
                Else
                    If TxtColumns.Text = "" Then _
                        ZOutput.Append("You have not specified the columns to upload")
                End If
                If DrpPrimary1.Visible Then
                    ' In dropdown mode, the check passes when at least one key dropdown has any
                    ' selected item.
                    If DrpPrimary1.SelectedItem Is Nothing And DrpPrimary2.SelectedItem Is Nothing And DrpPrimary3.SelectedItem Is Nothing Then _
                        ZOutput.Append("Please specify the unique identifier for this table")
                Else
                    If TxtPrimary1.Text = "" And TxtPrimary2.Text = "" And TxtPrimary3.Text = "" Then _
                        ZOutput.Append("Please specify the unique identifier for this table")
                End If
            End If

            If ZOutput.Length > 0 Then
                MsgBox(ZOutput.ToString, MsgBoxStyle.OkOnly, "Mappings")
                Return
            End If

            ' The mapping is changed only after validation passes. An exception after this point
            ' leaves it partly updated.
            Mapping.TableName = ZTable

            ' Columns are replaced wholesale, not merged with the previous list.
            Mapping.Columns.Clear()
            If LstColumns.Visible Then
                For Each ZSelItems As System.Windows.Forms.ListViewItem In LstColumns.SelectedItems
                    Mapping.Columns.Add(ZSelItems.Tag)
                Next
            Else
                Dim ZCol As String = ""
                ' Splitting on CR leaves a leading LF on every line after the first, which
                ' TrimStart removes. For example, "Id" CRLF "Name" gives "Id" and "Name", and
                ' blank lines are skipped. Each column is added as a VarChar non-key column.
                For Each ZCol In TxtColumns.Text.Split(vbCr)
                    ZCol = ZCol.TrimStart()
                    If ZCol = "" Then Continue For
                    Mapping.Columns.Add(New DBInspector.DBEntities.Column(ZCol, DBInspector.DBEntities.ColumnTypes.VarChar, False))
                Next
            End If

            ' Keys are rebuilt from scratch; the dropdown overload ignores empty and placeholder
            ' selections.
            Mapping.PrimaryKeys.Clear()
            If DrpPrimary1.Visible Then
                SavePrimaryKey(DrpPrimary1, DrpPrimaryType1)
                SavePrimaryKey(DrpPrimary2, DrpPrimaryType2)
                SavePrimaryKey(DrpPrimary3, DrpPrimaryType3)
            Else
                ' In text mode, only non-empty key boxes become keys.
                If TxtPrimary1.Text <> "" Then
                    SavePrimaryKey(TxtPrimary1, DrpPrimaryType1)
                End If
                If TxtPrimary2.Text <> "" Then
                    SavePrimaryKey(TxtPrimary2, DrpPrimaryType2)
                End If
                If TxtPrimary3.Text <> "" Then
                    SavePrimaryKey(TxtPrimary3, DrpPrimaryType3)
                End If
            End If

            Mapping.Where = TxtWhere.Text
            ' Tells the parent form that the mapping must be synchronized.
            MappingAdded = True
            Me.Close()
        Catch ex As Exception
            ' Any exception, for example Enum.Parse on an empty type combo, is shown instead of
            ' closing the form.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Mappings")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the selected Column object itself, so setting its SQLColumnType also changes that same
    ''' object wherever else it is referenced, such as a list item's Tag.
    ''' </summary>
    Private Sub SavePrimaryKey(ByRef DrpKey As Windows.Forms.ComboBox, ByRef DrpType As Windows.Forms.ComboBox)
        Dim ZKey As SydaRa.DB.DBInspector.DBEntities.Column = CType(DrpKey.SelectedItem, SydaRa.DB.DBInspector.DBEntities.Column)
        If ZKey Is Nothing Then Return
        If ZKey.DisplayName = PLEASE_SELECT_PROMPT Then Return
        ' The type combo's text must be an enum name, or Parse throws to BtnSave_Click's handler.
        ZKey.SQLColumnType = System.Enum.Parse(GetType(SydaRa.DB.DBInspector.DBEntities.ColumnTypes), DrpType.Text)
        Mapping.PrimaryKeys.Add(ZKey)
        Dim ZExists As Boolean = False
        ' A key not already among the columns, matched by Name, is added to them, so every key is
        ' transported with the data.
        For Each ZCol As SydaRa.DB.DBInspector.DBEntities.Column In Mapping.Columns
            If ZCol.Name = ZKey.Name Then
                ZExists = True
                Exit For
            End If
        Next
        If Not ZExists Then
            Mapping.Columns.Add(ZKey)
        End If
    End Sub
    ''' <summary>
    ''' Text-mode counterpart: builds a new Column from the typed name and selected type with the
    ''' third argument True, then adds it as a key and, by the same Name check, as a column.
    ''' </summary>
    Private Sub SavePrimaryKey(ByRef Txt As Windows.Forms.TextBox, ByRef Drp As Windows.Forms.ComboBox)
        Dim ZItemType As SydaRa.DB.DBInspector.DBEntities.ColumnTypes = _
            System.Enum.Parse(GetType(SydaRa.DB.DBInspector.DBEntities.ColumnTypes), Drp.Text)
        Dim ZKey As New SydaRa.DB.DBInspector.DBEntities.Column(Txt.Text, ZItemType, True)
        Mapping.PrimaryKeys.Add(ZKey)
        Dim ZExists As Boolean = False
        For Each ZCol As SydaRa.DB.DBInspector.DBEntities.Column In Mapping.Columns
            If ZCol.Name = ZKey.Name Then
                ZExists = True
                Exit For
            End If
        Next
        If Not ZExists Then
            Mapping.Columns.Add(ZKey)
        End If
    End Sub

    ''' <summary>
    ''' A single handler serves all three key dropdowns and pairs each one with its own type combo.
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
    ''' Selects the type whose enum name matches the chosen column's SQLColumnType; when the name is
    ''' absent, IndexOf gives -1 and the type selection is cleared. This also runs when
    ''' BindPrimaryKey sets a key dropdown, before it sets the type itself.
    ''' </summary>
    Private Sub SetKeyType(ByRef DrpKey As Windows.Forms.ComboBox, ByRef DrpType As Windows.Forms.ComboBox)
        If DrpKey.SelectedItem IsNot Nothing Then
            Try
                Dim ZCol As SydaRa.DB.DBInspector.DBEntities.Column = _
                    CType(DrpKey.SelectedItem, SydaRa.DB.DBInspector.DBEntities.Column)
                DrpType.SelectedIndex = _
                    DrpType.Items.IndexOf(ZCol.SQLColumnType.ToString)
            Catch ex As Exception
            End Try
        Else
            ' With no key chosen, the type combo is cleared as well.
            DrpType.SelectedIndex = -1
        End If
    End Sub
#End Region

End Class
End Namespace
