''' <summary>
''' Lists the errors logged since the program started (Main.ErrorTrace), with the time of each.
''' Its icon is the error icon that the tray borrows while errors exist.
''' </summary>
Public Class ErrorForm
    Inherits BaseForm

    Private LstErrors As New System.Windows.Forms.ListView
    Private WithEvents BtnClose As New Button

    Public Sub New()
        MyBase.New()
        Me.Text = "Error Log"
        Me.Icon = SystemIcons.Error
        Me.ClientSize = New Size(640, 320)

        LstErrors.View = View.Details
        LstErrors.FullRowSelect = True
        LstErrors.Columns.Add("Time", 140, HorizontalAlignment.Left)
        LstErrors.Columns.Add("Message", 470, HorizontalAlignment.Left)
        LstErrors.SetBounds(8, 8, 624, 272)
        ' Anchored on all four sides, the list grows with the window while the Close button keeps
        ' to the bottom-right corner.
        LstErrors.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        BtnClose.SetBounds(548, 288, 84, 24)
        BtnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnClose.Text = "&Close"
        Me.CancelButton = BtnClose
        Me.Controls.AddRange(New Control() {LstErrors, BtnClose})

        ' When ErrorTrace is Nothing the list stays empty. The errors are read only once, here, so
        ' errors logged later appear only in a newly opened form.
        If ErrorTrace IsNot Nothing Then
            For Each E As SydaRa.IO.Trace.TraceTypeListener.ErrorLogItem In ErrorTrace.Errors
                ' Each time is shown as day, short month name, four-digit year and 12-hour time
                ' with seconds and AM/PM, in the current culture.
                Dim LI As New ListViewItem(E.WhenOccurred.ToString("d MMM yyyy h:mm:ss tt"))
                LI.SubItems.Add(E.Message)
                LstErrors.Items.Add(LI)
            Next
        End If
    End Sub

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

End Class
