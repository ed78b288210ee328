' Edits a DownloadHTTP synch object through a Windows Forms panel. On Load it copies the object's
' values into the controls and builds one checkbox per regex option flag. Save writes the control
' values back and rebuilds the option flags from the checkbox captions, so it relies on
' BindRegexOptions having filled the panel first. Panel visibility follows the save-to-disk
' checkbox and the send-part radio button, and RSS feed synchs get RSS details instead of regex
' ones.
Imports System.Text.RegularExpressions
Imports TorteTo
Imports TorteTo.Compression
Imports WebSynchLibrary.RssFeed

Namespace DownloadHTTP
Public Class SettingsControl
    Inherits SettingsControlBase
    Public Sub New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call


    End Sub

#Region "Properties"

    ''' <summary>
    ''' CType casts SynchToEdit on every access and throws if the edited object is not a
    ''' DownloadHTTP.
    ''' </summary>
    Private ReadOnly Property Synch() As DownloadHTTP
        Get
            Return CType(MyBase.SynchToEdit, DownloadHTTP)
        End Get
    End Property

#End Region

    Private Sub SettingsControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BindRegexOptions()

        TxtSourceURL.Text = Synch.SourceURL
        ChkIncludeDescription.Checked = Synch.ShowDescriptionInfo
        ChkIncludeHeader.Checked = Synch.ShowHeaderInfo

        TxtDestinationDirectory.Text = Synch.DestinationDirectory
        ChkSaveToDisk.Checked = Synch.SaveResponseToDisk
        ' Setting Checked to its current value raises no CheckedChanged, so the handler is called
        ' directly to sync PnlSave with the loaded value.
        ChkSaveToDisk_CheckedChanged(Nothing, Nothing)
        ChkTraceResponse.Checked = Synch.ShowResponseInDTATrace
        TxtRegex.Text = Synch.EmailRegexInput
        TxtReplace.Text = Synch.EmailRegexReplace

        TxtShowTopItems.Text = Synch.LimitRegexItems
        CtlCompressionSettings.BindData(Synch)
        If Synch.EmailEntirePage = True Then
            RadSendEntirePage.Checked = True
        Else
            RadSendPartOfPage.Checked = True
        End If
        ' Called directly for the same reason, so the regex and RSS panels match the loaded choice
        ' even when no radio event fires.
        RadSendPartOfPage_CheckedChanged(Nothing, Nothing)
    End Sub


    Private Sub BindRegexOptions()
        ' The enum values are read as plain integers so they can be compared and combined as bit
        ' flags.
        Dim Options As Integer() = CType([Enum].GetValues(GetType(System.Text.RegularExpressions.RegexOptions)), Integer())
        Dim I As Integer = 0
        Dim NextTop As Integer = 0
        Dim ColumnLeft As Integer = 0
        Dim CurrCheck As CheckBox
        For Each Opt As Integer In Options
            ' The zero value has no bit of its own, so it gets no checkbox.
            If Opt > 0 Then
                CurrCheck = New CheckBox()
                If I >= Options.Length / 2 Then
                    ColumnLeft = PHRegexOptions.Width / 2
                    NextTop = 0
                    I = -2
                End If
                CurrCheck.Left = ColumnLeft
                CurrCheck.Top = NextTop
                CurrCheck.Width = (PHRegexOptions.Width / 2) - 2
                ' A space goes before each capital, so "ECMAScript" becomes " E C M A Script".
                ' Save strips the spaces to parse the name back.
                CurrCheck.Text = Regex.Replace(CType(Opt, System.Text.RegularExpressions.RegexOptions).ToString(), "[A-Z]", " ${0}")
                Me.PHRegexOptions.Controls.Add(CurrCheck)
                NextTop += CurrCheck.Height
                ' The box is ticked when the flag's bit is set in the stored options.
                If (Opt And Synch.RegexOptions) = Opt Then
                    CurrCheck.Checked = True
                End If
                I = I + 1
            End If
        Next
    End Sub
    Public Overrides Sub Save()
        ' Cleared first so only the currently ticked boxes contribute.
        Synch.RegexOptions = 0
        Dim RegexOption As System.Text.RegularExpressions.RegexOptions
        ' Every control in PHRegexOptions must be a CheckBox, or this loop throws.
        For Each Ctl As CheckBox In PHRegexOptions.Controls
            If Ctl.Checked = True Then


                RegexOption = CType([Enum].Parse(GetType(System.Text.RegularExpressions.RegexOptions), Ctl.Text.Replace(" ", "")), System.Text.RegularExpressions.RegexOptions)

                ' Each flag is a distinct bit and appears once, so adding gives the same result as
                ' Or.
                Synch.RegexOptions += RegexOption
            End If
        Next
        Synch.ShowDescriptionInfo = ChkIncludeDescription.Checked
        Synch.ShowHeaderInfo = ChkIncludeHeader.Checked
        Synch.EmailEntirePage = RadSendEntirePage.Checked
        Synch.EmailRegexInput = TxtRegex.Text
        Synch.EmailRegexReplace = TxtReplace.Text

        Synch.ShowResponseInDTATrace = ChkTraceResponse.Checked
        Synch.DestinationDirectory = TxtDestinationDirectory.Text
        Synch.SourceURL = TxtSourceURL.Text
        Synch.SaveResponseToDisk = ChkSaveToDisk.Checked
        Synch.LimitRegexItems = SydaRa.Conversion.ToInteger(TxtShowTopItems.Text)
        CtlCompressionSettings.Save(Synch)
    End Sub


    Private Sub BtnBrowseDestination_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseDestination.Click
        Dim FB As FolderBrowserDialog
        Try
            FB = New FolderBrowserDialog
            If FB.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                TxtDestinationDirectory.Text = FB.SelectedPath
            End If

        Catch ex As Exception
            ' If the dialog fails, the user is asked to type the path by hand.
            MsgBox("Your folder could not be loaded. Please type it in manually", , "Settings")
        Finally
            FB.Dispose()
        End Try
    End Sub

    Private Sub ChkSaveToDisk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSaveToDisk.CheckedChanged
        PnlSave.Visible = ChkSaveToDisk.Checked
    End Sub

    Private Sub RadSendPartOfPage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadSendPartOfPage.CheckedChanged
        ' True for RssFeedBase itself or any subclass of it.
        Dim RssType As Boolean = Me.Synch.GetType().IsSubclassOf(GetType(RssFeedBase)) Or Me.Synch.GetType() Is GetType(RssFeedBase)
        ' Both panels stay hidden when the entire page is sent.
        PnlRegexDetails.Visible = RadSendPartOfPage.Checked And Not RssType
        PnlRssDetails.Visible = RadSendPartOfPage.Checked And RssType

    End Sub

    Private Sub BtnRegExLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRegexLibrary.Click
        ' The picker is modeless and returns its choice through OnRegExSelected. Owning it keeps
        ' it above the parent form.
        Dim RegExSelect As New SelectRegexForm(AddressOf Me.OnRegExSelected, RegexLibraryItem.RegexTypes.TextParsingAndReplacement)
        Me.ParentForm.AddOwnedForm(RegExSelect)
        RegExSelect.Show()
    End Sub

    ''' <summary>
    ''' Overwrites both the expression and the replacement with the picked library item.
    ''' </summary>
    Private Sub OnRegExSelected(ByVal R As RegexLibraryItem)
        TxtRegex.Text = R.Expression
        TxtReplace.Text = R.Replacement
    End Sub


End Class
End Namespace
