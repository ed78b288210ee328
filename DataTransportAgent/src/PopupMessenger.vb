Option Strict On
Option Explicit On
Option Compare Binary
Imports SydaRa
Imports System.Text
''' <summary>
''' Builds one combined HTML summary for a popup from the synchs that want one, and tracks the popup
''' size to use.
''' </summary>
Public Class PopupMessenger
    Private _HTML As New SydaRa.Text.StringBuilder("", 100, True)
    Public ReadOnly Property HTML() As String
        Get
            Return _HTML.ToString
        End Get
    End Property
    Public SynchList As New ArrayList
    Public Height As Integer = 285
    Public Width As Integer = 250
    Private HasSetDimensions As Boolean = False
    Public HasIgnoredNonSignificantResults As Boolean = False
    Public Sub AddSynch(ByRef Synch As TorteTo.SynchronizeBase)
        If Not Synch.ShowPopup Then Return
        Dim IgnoreThisSynch As Boolean = False
        ' A synch that only notifies when results exist still shows while it awaits the user's
        ' acknowledgement.
        If Synch.OnlySendNotificationIfResultsExist Then
            '           A synch is not ignored while it is still waiting for the user to acknowledge it,
            '           or when it has produced significant results.
            IgnoreThisSynch = Not ((Synch.ContinueToShowPopupUntilUserAcknowledges AndAlso Not Synch.UserHasAcknowledgedResult) Or Synch.ResultsAreSignificant)
        Else
            IgnoreThisSynch = False
        End If
        ' This reflects only the most recently added synch, not any earlier one.
        HasIgnoredNonSignificantResults = IgnoreThisSynch
        If IgnoreThisSynch Then Return
        'Let's get the html from this synch
        Dim Summary As String
        Summary = Synch.GetHtmlForPopup
        ' An empty summary adds nothing and leaves the synch out of SynchList.
        If Summary <> "" Then
            'Add it to the list
            'Update the HTML property
            If Synch.NotificationPrefix <> "" Then _HTML.Append(Synch.NotificationPrefix)
            _HTML.Append(Summary)
            If Synch.NotificationSuffix <> "" Then _HTML.Append(Synch.NotificationSuffix)
            _HTML.Append("<br><br>")
            SynchList.Add(Synch)
            If Synch.ForcePopupDimensions Then
                'Store the biggest dimensions.
                If HasSetDimensions Then
                    Me.Height = Math.Max(Me.Height, Synch.PopupHeight)
                    Me.Width = Math.Max(Me.Width, Synch.PopupWidth)
                Else
                    Me.Height = Synch.PopupHeight
                    Me.Width = Synch.PopupWidth
                    HasSetDimensions = True
                End If
            End If
        End If
    End Sub

End Class
