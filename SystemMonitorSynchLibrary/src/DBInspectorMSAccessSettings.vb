''' <summary>
''' User control with two browse buttons, each opening a file dialog and copying the confirmed file
''' path into its text box, TxtAccess or TxtWorkgroup.
''' </summary>
Public Class DBInspectorMSAccessSettings
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The dialog starts in the folder of the path already typed; if that path cannot be parsed,
    ''' the exception is swallowed and the dialog opens at its default folder.
    ''' </summary>
    Private Sub BtnBrowseSourceAccess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseSourceAccess.Click
        Dim dlg As New OpenFileDialog
        dlg.Multiselect = False
        AddHandler dlg.FileOk, AddressOf OnSourceAccessFileSelected
        Try
            dlg.InitialDirectory = System.IO.Path.GetDirectoryName(TxtAccess.Text)
        Catch ex As Exception

        End Try
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' FileOk fires only when the user confirms a file, so cancelling leaves the text box
    ''' unchanged.
    ''' </summary>
    Private Sub OnSourceAccessFileSelected(ByVal Obj As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim dlg As OpenFileDialog = DirectCast(Obj, OpenFileDialog)
        Me.TxtAccess.Text = dlg.FileName
    End Sub


    ''' <summary>
    ''' Same pattern as the database browse button, writing to the workgroup text box.
    ''' </summary>
    Private Sub BtnBrowseSourceWorkgroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseSourceWorkgroup.Click
        Dim dlg As New OpenFileDialog
        dlg.Multiselect = False
        AddHandler dlg.FileOk, AddressOf OnSourceWGFileSelected
        Try
            dlg.InitialDirectory = System.IO.Path.GetDirectoryName(TxtWorkgroup.Text)
        Catch ex As Exception

        End Try
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub OnSourceWGFileSelected(ByVal Obj As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim dlg As OpenFileDialog = DirectCast(Obj, OpenFileDialog)
        Me.TxtWorkgroup.Text = dlg.FileName
    End Sub

End Class
