''' <summary>
''' Asks for the Access database that the Database Inspector at PathToFile should open, and builds
''' its command line from the file, workgroup, username and password. IsSaved is only set by Save.
''' </summary>
Public Class DBInspectorSettings
    Public IsSaved As Boolean = False
    Public PathToFile As String = ""

    Public Sub New(ByVal PathToFile As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.PathToFile = PathToFile
        Me.LblPathToFile.Text = "Command line for '" & PathToFile & "'"
    End Sub

    ''' <summary>
    ''' Returns "" when no Access file has been given. Blank values leave their switch out.
    ''' </summary>
    Public Function CreateCommandLine() As String
        If Trim(CtlMSAccess.TxtAccess.Text) = "" Then
            Return ""
        End If
        Dim strCL As New SydaRa.Text.StringBuilder(" ", 100, True)
        strCL.Append(FormatSwitch("-sourcefile", CtlMSAccess.TxtAccess.Text))
        strCL.Append(FormatSwitch("-sourceworkgroup", CtlMSAccess.TxtWorkgroup.Text))
        strCL.Append(FormatSwitch("-sourceusername", CtlMSAccess.TxtUsername.Text))
        strCL.Append(FormatSwitch("-sourcepassword", CtlMSAccess.TxtPassword.Text))
        Return strCL.ToString
    End Function

    Private Function FormatSwitch(ByVal Name As String, ByVal Value As String) As String
        Value = Trim(Value)
        If Value = "" Then
            Return ""
        End If
        Return Name & " """ & Value & """"
    End Function

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        IsSaved = True
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub
End Class
