' Lets the user create or look up a file type and extension pairing through FileAssociation, then
' set its description or add an open command that points at this executable. The FA field links
' the handlers: btncreate_Click must run first to assign it, and the two other buttons act on
' whatever association it last held. Each handler shows the text of any exception in a message
' box.
Imports DataTransportAgent.Win32

Public Class ManageFileAssocationsForm
    Inherits System.Windows.Forms.Form

    Dim FA As FileAssociation

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btncreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncreate.Click
        Try
            If txtextension.Text = "" And txtfiletype.Text = "" Then
                MsgBox("enter values")
                Exit Sub
            End If

            If txtextension.Text <> "" And txtfiletype.Text <> "" Then

                FA = New FileAssociation(txtfiletype.Text)
                FA.SetExtension(txtextension.Text)

            ElseIf txtextension.Text <> "" Then

                FA = FileAssociation.GetFileTypeByExtension(txtextension.Text)
            Else
                MsgBox("balhdsafs")
                Exit Sub
            End If


            txtextension.Text = FA.Extension
            txtfiletype.Text = FA.FileType
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' If no create click has assigned FA, this call throws and the exception text is shown.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            FA.SetDescription("description for " + txtfiletype.Text)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnaddopenverb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnaddopenverb.Click
        Try
            ' The command line is the quoted executable path followed by the quoted "%1"
            ' placeholder, which the shell replaces with the path of the file being opened.
            FA.SetExtensionCommandLine("OpenFileBackupPro", """" + Application.ExecutablePath + """ ""%1""", "Open with &File Backup Pro")
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
End Class
