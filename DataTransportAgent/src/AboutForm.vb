' Shows the program's About dialog, filled from the current skin in Main.CurrentSkin. On load it
' sets the version and contact labels, sizes the form to the skin's logo, and lists each licensed
' module. It then writes either the skin's HTML or a built-in default page into the embedded
' browser. SetHTML relies on the WebDoc and WebBody properties, which re-read the browser's live
' document on every access, so they only return content once a page has loaded.
Imports mshtml
Imports System.Runtime.InteropServices
Imports DataTransportAgentCommon

Public Class AboutForm
    Inherits BaseForm

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Hands the vendor's web address to the shell, which opens it in the user's default browser.
    ''' </summary>
    Private Sub BtnSydara_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles BtnSydara.LinkClicked
        System.Diagnostics.Process.Start("http://www.contoso.example")
    End Sub

#End Region

    ''' <summary>
    ''' Casts whatever document the browser currently holds to the MSHTML type, so callers can reach
    ''' its DOM members directly.
    ''' </summary>
    Private ReadOnly Property WebDoc() As HTMLDocument
        Get
            Return CType(WebBrowser.Document, HTMLDocument)
        End Get
    End Property

    ''' <summary>
    ''' Read through WebDoc each time, so it reflects the page loaded most recently rather than a
    ''' cached body.
    ''' </summary>
    Private ReadOnly Property WebBody() As HTMLBody
        Get
            Return CType(WebDoc.body, HTMLBody)
        End Get
    End Property

    Private Sub AboutForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Column types set how each column behaves in the list: module name, expiry date, then
            ' synch count. Their order must match the subitems added for each row below.
            Me.LstModules.ColumnTypes.Item(0) = SydaRa.Forms.Controls.ListView.ColumnType.Normal
            Me.LstModules.ColumnTypes.Item(1) = SydaRa.Forms.Controls.ListView.ColumnType.Date
            Me.LstModules.ColumnTypes.Item(2) = SydaRa.Forms.Controls.ListView.ColumnType.Numeric

            Me.LblVersion.Text = Application.ProductVersion

            ' Set the defaults
            Dim Skin As Skin = Main.CurrentSkin

            If Not Skin.AboutLogo Is Nothing Then
                Me.PictureBox1.Image = Skin.AboutLogo
                ' The picture box is shrunk to the image and the form shrinks by the same amount.
                ' For example, a 120-pixel box with an 80-pixel image gives diff 40, so the form
                ' loses 40 pixels. A taller image gives a negative diff, which grows the form
                ' instead.
                Dim diff As Integer = PictureBox1.Height - PictureBox1.Image.Height
                PictureBox1.Height = PictureBox1.Image.Height
                Me.Height -= diff
                ' Equal minimum and maximum sizes lock the form at its adjusted size.
                Me.MaximumSize = Me.Size
                Me.MinimumSize = Me.Size
            End If

            If Skin.Contact <> "" Then Me.LblContact.Text = Skin.Contact Else Me.LblContact.Text = "http://www.contoso.example"
            Me.Text = Skin.Title
            ' When the skin gives no licensee, the label keeps its designer text.
            If Skin.LicensedTo <> "" Then Me.LblLicensedTo.Text = Skin.LicensedTo

            Dim m_item As ListViewItem
            Dim AssemblyName As String
            ' Each licence becomes one row. The expiry date is formatted as day, short month name
            ' and four-digit year, and the synch limit goes in the numeric column.
            For Each licence As Skin.SynchLicence In Skin.SynchLicences
                AssemblyName = licence.AssemblyName
                m_item = New ListViewItem(AssemblyName)
                m_item.SubItems.Add(licence.WhenExpires.ToString("d MMM yyyy"))
                m_item.SubItems.Add(licence.MaximumSynchs.ToString)
                Me.LstModules.Items.Add(m_item)
            Next

            ' Insert an unlimited module if required
            If Skin.HasUnlimitedLicense Then
                ' The unlimited licence is shown in red and inserted at index 0, so it sits above
                ' the per-module rows. Its synch column shows a fixed "10000".
                Dim item As New ListViewItem("Unlimited licence")
                item.ForeColor = Color.Red
                item.SubItems.Add(Skin.UnlimitedLicensesExpire.ToString("d MMM yyyy"))
                item.SubItems.Add("10000")
                Me.LstModules.Items.Insert(0, item)
            End If

            ' A non-empty skin HTML replaces the built-in page entirely.
            If Skin.AboutHTML <> "" Then
                SetHTML(Skin.AboutHTML)
            Else
                SetHTML(GenerateDefaultHTML)
            End If


        Catch ex As Exception
            ' Any failure during load is reported with the full exception text. The form still
            ' opens with whatever was filled before the error.
            MsgBox("The form failed to load: " & ex.ToString, MsgBoxStyle.OkOnly, "About")
        End Try
    End Sub

    Private Sub SetHTML(ByVal HTML As String)
        ' Missing.Value fills the optional COM parameters of Navigate that are not used.
        Dim missing As Object = System.Reflection.Missing.Value
        WebBrowser.Navigate("about:blank", missing, missing, missing, missing)
        ' Navigation is asynchronous, so this loop pumps messages until the blank page has a body.
        ' The style writes below would otherwise hit Nothing.
        While Me.WebBody Is Nothing
            Application.DoEvents()
        End While
        ' Styles are set on the body before the content is inserted, so the inserted HTML inherits
        ' these defaults.
        WebBody.style.backgroundColor = "white"
        WebBody.style.fontFamily = "Verdana,tahoma,arial"
        WebBody.style.fontSize = "11"
        WebDoc.alinkColor = "blue"
        WebBody.innerHTML = HTML
    End Sub

    Private Function GenerateDefaultHTML() As String
        Dim sb As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
        ' The tabs placed between style declarations are only whitespace inside the CSS and do not
        ' change the rendering.
        sb.Append("<h1 style=""font-family:Arial;" & vbTab & "font-size:12;" & vbTab & "color:#444444;" & vbTab & "padding:0 0 0 0;" & vbTab & "margin:0 0 0 0;"">The Contoso Data Transport Agent</h1><hr>")
        sb.Append("<h2 style=""font-family:verdana;" & vbTab & "font-size:11;" & vbTab & "color:#D47519;" & vbTab & "padding:0 0 0 0;" & vbTab & "margin:0 0 0 0;}"">What is the DTA?</h2>")
        sb.Append("The Data Transport Agent provides a common mechanism for synchronizing and transporting a variety of data between a variety of systems.  The software sits in your system tray, periodically checking for modified information and then copying or moving it to another location, based on criteria of your choice. " & _
            "Doesn't" & vbTab & "sound like much? - consider these common applications:")
        sb.Append("<ul style=""list-style-type:disc;" & vbTab & "color:#222222;""><li>" & _
            "File backup and restore to removable disk " & _
            "<li>" & _
            "Offsite file backup and restore to FTP server of your choice " & _
            "<li>" & _
            "Uploading invoicing information from your accounting software to an online customer website " & _
            "<li>" & _
            "Synchronizing product information between your product database and your e-commerce website</li>" & _
            "</ul>")

        sb.Append("The Data Transport Agent has been developed primarily to provide other developers with a robust, managed interface and synchronization architecture from which they can create their own synchronization modules (using the Microsoft .Net Framework) based on the synchronization requirements of their own company.  However, most people find they are able to satisfy their requirements with the range of built in transport solutions:")
        ' The nested database list is closed inside this string, and the outer list receives its
        ' last item and closing tag from the next append.
        sb.Append("<ul style=""list-style-type:disc;" & vbTab & "color:#222222;""><li>" & _
            "File archive and backup " & _
            "<li>" & _
            "Website synchronization " & _
            "<li>" & _
            "Synchronization of common database-driven applications, including:" & _
            "<ul style=""list-style-type:disc;" & vbTab & "color:#222222;""><li>MYOB" & _
            "<li>Cashbook Complete " & _
            "<li>Microsoft Access" & _
            "<li>Microsoft Visual Foxpro" & _
            "<li>Quickbooks" & _
            "<li>Generic DSN-based database synchronization</li>" & _
            "</ul>")
        sb.Append("<li>" & _
            "Offsite data backups and restore via FTP</li>" & _
            "</ul>")

        ' target="_blank" makes the link open in a new browser window instead of replacing the
        ' About content.
        sb.Append("To unlock the full potential of the Data Transport Agent, <a style=""color:blue"" href=""http://www.contoso.example/datatransportagent"" target=""_blank"">visit our website</a>.")
        Return sb.ToString
    End Function

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://www.dotnetmagic.com")
    End Sub

    ''' <summary>
    ''' Closing the form is the only action of this button.
    ''' </summary>
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

End Class
