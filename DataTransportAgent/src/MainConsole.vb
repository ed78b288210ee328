Partial Public Module Main

  ''' <summary>
  ''' Opens the console, or hides it when it is open (the tray's "Open Console"/"Hide Console").
  ''' The form is created on first use and again after it has been closed.
  ''' </summary>
  Public Sub ShowSynchs()
    Try
      If FrmSynchs Is Nothing OrElse FrmSynchs.IsDisposed Then
        FrmSynchs = New ViewSynchsForm
        ' The console shows the error log button while errors are logged.
        ConsoleFormErrorLoggedMarshaller = AddressOf FrmSynchs.ShowErrorLogButton
        AddHandler FrmSynchs.FormClosed, AddressOf OnConsoleClosed
        ' The window state saved on closing is restored; a minimized console opens as normal.
        If Settings.GetSetting(LocalSettings.Keys.ViewSynchsWindowState, "") = FormWindowState.Maximized.ToString Then
          FrmSynchs.WindowState = FormWindowState.Maximized
        End If
        FrmSynchs.Show()
      ElseIf FrmSynchs.Visible Then
        FrmSynchs.Hide()
      Else
        FrmSynchs.Show()
        If FrmSynchs.WindowState = FormWindowState.Minimized Then FrmSynchs.WindowState = FormWindowState.Normal
        FrmSynchs.Activate()
      End If
    Catch ex As Exception
      MsgBox("The console could not be opened: " & ex.Message, MsgBoxStyle.OkOnly, ApplicationName)
    End Try
  End Sub

  Private Sub OnConsoleClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
    ' A closed console no longer takes error notices.
    ConsoleFormErrorLoggedMarshaller = Nothing
  End Sub

End Module
