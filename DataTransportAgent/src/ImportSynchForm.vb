''' <summary>
''' Imports a saved transport file (synch.dta) as a new transport. Export puts the file on the
''' clipboard, so a copied file is offered first.
''' </summary>
Public Class ImportSynchForm
    Inherits BaseForm

    ''' <summary>
    ''' Raised with the new transport once it is saved in its own folder and initialized.
    ''' </summary>
    Public Event LoadSynch(ByVal NewSynch As TorteTo.SynchronizeBase)

    Private LblInfo As New Label
    Private TxtFile As New TextBox
    Private WithEvents BtnBrowse As New Button
    Private WithEvents BtnImport As New Button
    Private WithEvents BtnCancel As New Button

    Public Sub New(ByVal Title As String)
        MyBase.New()
        If Title = "" Then Title = "Import Saved Item"
        Me.Text = Title
        Me.ClientSize = New Size(460, 130)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        LblInfo.SetBounds(12, 12, 436, 32)
        LblInfo.Text = "Choose the saved transport file (synch.dta) to import. An item copied with 'Export' is filled in for you."
        TxtFile.SetBounds(12, 52, 340, 21)
        BtnBrowse.SetBounds(364, 51, 84, 24)
        BtnBrowse.Text = "&Browse..."
        BtnImport.SetBounds(268, 94, 84, 24)
        BtnImport.Text = "&Import"
        BtnCancel.SetBounds(364, 94, 84, 24)
        BtnCancel.Text = "Cancel"
        BtnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = BtnImport
        Me.CancelButton = BtnCancel
        Me.Controls.AddRange(New Control() {LblInfo, TxtFile, BtnBrowse, BtnImport, BtnCancel})

        Try
            ' Export places the file as a file-drop list.
            Dim Files As String() = TryCast(Clipboard.GetData(DataFormats.FileDrop), String())
            If Files IsNot Nothing Then
                For Each F As String In Files
                    If F.ToLower.EndsWith(".dta") Then
                        TxtFile.Text = F
                        Exit For
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    Private Sub BtnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        Using Dlg As New OpenFileDialog
            Dlg.Title = "Import Saved Item"
            Dlg.Filter = "Transport files (*.dta)|*.dta|All files (*.*)|*.*"
            If Dlg.ShowDialog(Me) = DialogResult.OK Then TxtFile.Text = Dlg.FileName
        End Using
    End Sub

    Private Sub BtnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnImport.Click
        Dim FileName As String = TxtFile.Text.Trim
        If FileName = "" OrElse Not System.IO.File.Exists(FileName) Then
            MsgBox("Please choose an existing transport file", MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim NewSynch As TorteTo.SynchronizeBase = TorteTo.SynchronizeBase.LoadSynchFromDisk(FileName)
            ' The number of items of a type is limited by the licence, as when items are loaded.
            Dim ItemCount As Integer = 0
            For Each S As TorteTo.SynchronizeBase In CurrentSynchs("import synch")
                If S.GetType Is NewSynch.GetType Then ItemCount += 1
            Next
            Dim MaxAllowed As Integer = CurrentSkin.GetMaximumSynchsForType(NewSynch.GetType)
            If ItemCount >= MaxAllowed Then
                MsgBox("This item cannot be imported, as your licence allows " & MaxAllowed & " item(s) of this type", MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If
            ' A new creation time gives the item its own GUID and folder under Synchs.
            NewSynch.ResetProperties()
            NewSynch.SaveToDisk()
            NewSynch.Initialize()
            Trace.WriteLine("Imported '" & NewSynch.Name & "' from " & FileName, "info")
            RaiseEvent LoadSynch(NewSynch)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox("The item could not be imported (" & ex.Message & ")", MsgBoxStyle.OkOnly, Me.Text)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
