''' <summary>
''' A list row whose status and date columns can be updated from any thread: the public setters
''' marshal onto the owning form's UI thread with Invoke, which waits for the update, and the
''' underscore methods write the cells directly.
''' </summary>
Public Class SynchListViewItem
  Inherits System.Windows.Forms.ListViewItem

  Dim SynchroForm As Form

  Private Delegate Sub SetDateDelegate(D As Date)
  Private Delegate Sub SetStatusDelegate(ByVal Msg As String)
  Dim SetStatusMarshaller As New SetStatusDelegate(AddressOf Me._SetStatus)
  Dim SetDateMarshaller As New SetDateDelegate(AddressOf Me._SetDate)

  Public Sub SetStatus(Msg As String)
    ' A closed console's row has nothing to show.
    If SynchroForm.IsDisposed Then Return
    If SynchroForm.InvokeRequired Then
      SynchroForm.Invoke(SetStatusMarshaller, New Object() {Msg})
    Else
      _SetStatus(Msg)
    End If
  End Sub

  ''' <summary>
  ''' Non-idle text gets an ellipsis, so "Copying" shows "Copying..."; empty text or "idle" in any
  ''' case shows "Idle". Errors, such as a row without a fifth column, are swallowed.
  ''' </summary>
  Public Sub _SetStatus(Msg As String)
    Try
      If Msg <> "" AndAlso Msg.ToLower <> "idle" Then
        Msg = Msg & "..."
      Else
        Msg = "Idle"
      End If
      Me.SubItems(4).Text = Msg
      EnsureVisible()
    Catch
    End Try
  End Sub

  Public Sub SetDate(D As Date)
    If SynchroForm.IsDisposed Then Return
    If SynchroForm.InvokeRequired Then
      SynchroForm.Invoke(SetDateMarshaller, New Object() {D})
    Else
      _SetDate(D)
    End If
  End Sub

  ''' <summary>
  ''' Any date already past shows "Manual"; a future date shows its time of day, such as 2:05:09 PM.
  ''' </summary>
  Public Sub _SetDate(D As Date)
    Try
      If D < Date.Now Then
        Me.SubItems(3).Text = "Manual"
      Else
        Me.SubItems(3).Text = D.ToString("h:mm:ss tt")
      End If
    Catch
    End Try
  End Sub

  Public Sub New(Text As String, ByRef ParentForm As Form)
    MyBase.New(Text)
    SynchroForm = ParentForm
  End Sub

End Class
