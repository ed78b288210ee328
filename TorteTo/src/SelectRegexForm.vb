' Lets the user pick, create, edit and delete saved regular expressions of one library type,
' reporting each newly selected item to the caller through a delegate. The list is filled from
' disk on load; choosing an item loads it into the edit boxes and records it in CurrentRegEx,
' which Save writes back and persists. Two panels are swapped by bringing one to the front:
' PHSelect for choosing and PHCreate for editing.
Imports SydaRa.Text
Public Class SelectRegexForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set once by the constructor; it picks which items load from disk, stamps new items, and
    ''' decides whether the replacement field shows.
    ''' </summary>
    Private RegexType As RegexLibraryItem.RegexTypes

    Public Delegate Sub RegExSelectedDelegate(ByVal R As RegexLibraryItem)
    ''' <summary>
    ''' Called with the item each time the selection changes to a non-empty item.
    ''' </summary>
    Private RegExSelectedMarshaller As RegExSelectedDelegate

    Public Sub New(ByVal OnChangeDelegate As RegExSelectedDelegate, ByVal ShowType As RegexLibraryItem.RegexTypes)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        RegexType = ShowType
        RegExSelectedMarshaller = OnChangeDelegate

    End Sub

    ''' <summary>
    ''' Starts as a blank item, so Save has a target even before anything is loaded.
    ''' </summary>
    Private CurrentRegEx As New RegexLibraryItem
    Private Sub SelectRegexForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'If this is a search and replace string, display replace text field
            LblReplace.Visible = (RegexType = RegexLibraryItem.RegexTypes.TextParsingAndReplacement)
            TxtReplace.Visible = LblReplace.Visible
            ' Binding could be done in the designer, rather than setting directly,
            ' but that makes changing types easier
            BindExpressions()
            ' Nothing is selected straight after binding, so this call disables Edit and Delete
            ' and returns without invoking the callback.
            DrpExpressions_SelectedIndexChanged(Nothing, Nothing)
        Catch ex As Exception
            MsgBox(ex.Message, , "RegEx Library")
        End Try
    End Sub

    Private Sub BindExpressions()
        DrpExpressions.Items.Clear()
        Dim ExpressionList As ArrayList = RegexLibraryItem.LoadRegExLibraryFromDisk(RegexType)
        Dim SingleItem As RegexLibraryItem
        For Each SingleItem In ExpressionList
            DrpExpressions.Items.Add(SingleItem)
        Next

        DrpExpressions.DisplayMember = "Description"
        'If no expressions, show the new panel
        If DrpExpressions.Items.Count = 0 Then
            ' An empty library opens straight on the create panel with a blank item of this form's
            ' type.
            BtnNew_Click(Nothing, Nothing)
        Else
            PHSelect.BringToFront()
        End If
    End Sub
    Private Sub DrpExpressions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpExpressions.SelectedIndexChanged
        Dim R As RegexLibraryItem = CType(DrpExpressions.SelectedItem, RegexLibraryItem)
        BtnEdit.Enabled = Not R Is Nothing
        BtnDelete.Enabled = Not R Is Nothing
        If R Is Nothing Then
            Exit Sub
        End If
        ' The callback runs before the boxes are filled, so the caller sees each selection even if
        ' the user never edits it.
        RegExSelectedMarshaller.Invoke(R)
        LoadRegExForEdit(R)
    End Sub
    Private Sub LoadRegExForEdit(ByVal R As RegexLibraryItem)
        If R Is Nothing Then
            Exit Sub
        End If

        ' The boxes show the item; Save copies them back to it, so an edit reaches no other item.
        TxtExpression.Text = R.Expression
        TxtDescription.Text = R.Description
        TxtReplace.Text = R.Replacement
        ' Save writes whichever item was loaded last.
        CurrentRegEx = R
    End Sub
    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        Dim R As New RegexLibraryItem
        R.RegexType = RegexType
        LoadRegExForEdit(R)
        PHCreate.BringToFront()
    End Sub

    Private Sub BtnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEdit.Click
        If DrpExpressions.SelectedItem Is Nothing Then
            MsgBox("Please select the item to edit, or click the New button to create a new regular expression for this library", , "RegEx Library")
            Exit Sub
        End If
        ' New may have loaded a blank item since the selection last changed, so the selected item is
        ' loaded again before the panel shows.
        LoadRegExForEdit(CType(DrpExpressions.SelectedItem, RegexLibraryItem))
        PHCreate.BringToFront()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        PHSelect.BringToFront()
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        If MsgBox("Are you sure you wish to delete this item?", MsgBoxStyle.YesNo, "Confirm Delete") = MsgBoxResult.No Then
            Exit Sub
        End If

        Try
            Dim R As RegexLibraryItem = CType(DrpExpressions.SelectedItem, RegexLibraryItem)
            If R Is Nothing Then
                Exit Sub
            End If
            ' The disk delete comes first, so if it throws, the item stays in the list.
            R.DeleteFromDisk()
            DrpExpressions.Items.Remove(R)

        Catch ex As Exception
            MsgBox(ex.Message, , "Delete")
        End Try
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Dim ErrorMessage As New StringBuilder(vbCrLf, 100, True)

        If TxtExpression.Text = "" Then
            ErrorMessage.Append("Please enter a regular expression")
        End If
        ' The trimmed text is written back to the box, so the check below and the saved
        ' description both use it without surrounding spaces.
        TxtDescription.Text = Trim(TxtDescription.Text)
        If TxtDescription.Text = "" Then
            ErrorMessage.Append("Please enter a description")
        End If
        If ErrorMessage.Length() > 0 Then
            MsgBox(ErrorMessage.ToString, , "Save")
            Exit Sub
        End If

        Try
            CurrentRegEx.Expression = TxtExpression.Text
            CurrentRegEx.Description = TxtDescription.Text
            CurrentRegEx.Replacement = TxtReplace.Text
            CurrentRegEx.SaveToDisk()
            ' This comes after SaveToDisk, so a failed save leaves the user on the edit panel with
            ' their text intact.
            PHSelect.BringToFront()
            If Not DrpExpressions.Items.Contains(CurrentRegEx) Then
                DrpExpressions.Items.Add(CurrentRegEx)
                ' Setting the index raises SelectedIndexChanged, which passes the new item to the
                ' callback and reloads it.
                DrpExpressions.SelectedIndex = DrpExpressions.Items.Count - 1
            Else
                ' The item is removed and inserted again so the list shows the new description; if
                ' it sat at index 2, it is removed at 2, reinserted at 2 and selected at 2, which
                ' raises the selection handler again.
                Dim i As Integer = DrpExpressions.SelectedIndex
                DrpExpressions.Items.RemoveAt(i)
                DrpExpressions.Items.Insert(i, CurrentRegEx)
                DrpExpressions.SelectedIndex = i
            End If
        Catch ex As Exception
            MsgBox("Your item could not be saved. Please ensure the description is filename-compatible (" & ex.Message & ")", , "Save")
            Exit Sub
        End Try
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
