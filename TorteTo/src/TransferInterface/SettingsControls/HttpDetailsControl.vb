' Copies the web service URL, user ID and password between an IHttpSynchServerUser synchronizer
' and this panel. BindData fills the boxes. Save trims the values, stores them and then warns
' about any that are missing.
Imports SydaRa

Namespace TransferInterface.SettingsControls
    Public Class HttpDetailsControl

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        Public Overrides Sub BindData(ByVal Synch As SynchronizeBase)

            If Synch.GetType.GetInterface(GetType(IHttpSynchServerUser).ToString) Is Nothing Then Exit Sub

            With DirectCast(Synch, IHttpSynchServerUser)
                TxtURL.Text = .WebServiceURL
                TxtWSUser.Text = .WebServiceUserID
                TxtWSPassword.Text = .WebServicePassword
            End With

        End Sub

        Public Overrides Sub Save(ByRef Synch As SynchronizeBase)

            ' Save skips silently for synchronizers without the HTTP interface, as BindData does.
            If Synch.GetType.GetInterface(GetType(IHttpSynchServerUser).ToString) Is Nothing Then Exit Sub
            Dim strWarning As SydaRa.Text.StringBuilder = New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
            Dim strURL As String = Trim(TxtURL.Text)
            Dim strUserID As String = Trim(Me.TxtWSUser.Text)
            Dim strPassword As String

            strPassword = Trim(TxtWSPassword.Text)

            With DirectCast(Synch, IHttpSynchServerUser)

                ' The URL and user ID are lowercased but the password keeps its case, so a later
                ' BindData shows the lowercased forms.
                .WebServiceURL = strURL.ToLower
                .WebServiceUserID = strUserID.ToLower
                .WebServicePassword = strPassword

                ' Both messages go into one builder, so a single warning box lists every missing
                ' field.
                If .WebServiceURL = "" Then strWarning.Append("Please specify the URL to transport your data to")
                If .WebServiceUserID = "" Then strWarning.Append("Please specify your username in the transport settings")
                ' The values are already stored at this point, so the warning only informs the
                ' user and does not block the save.
                If .WebServiceURL = "" OrElse .WebServiceUserID = "" Then
                    MessageBox.Show(strWarning.ToString, "Transport settings", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End With

        End Sub

    End Class
End Namespace
