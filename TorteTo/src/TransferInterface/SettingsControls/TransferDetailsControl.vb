' Edits a synchronisation's transfer settings: a drop-down of all service types, a batch size, and
' FTP, HTTP and file panels. BindData fills the list and selects the stored type. Save writes the
' choices back. Changing the selection shows only the panel for the user interface that the chosen
' type names.
Imports TorteTo.TransferInterface.ServiceTypes

Namespace TransferInterface.SettingsControls
Public Class TransferDetailsControl

    Public Sub BindData(ByVal Synch As SynchronizeBase)
        Try
            BindServerTypes()
            For Each SvrType As Object In DrpServerType.Items
                ' ServiceType holds the full type name that Save wrote, so a match reselects the
                ' same service; with no match, nothing is selected.
                If SvrType.GetType.FullName = Synch.ServiceType Then
                    DrpServerType.SelectedIndex = DrpServerType.Items.IndexOf(SvrType)
                    Exit For
                End If
            Next

            TxtBatchSize.Text = Synch.BatchSize
            FileDetails.BindData(Synch)
            FTPDetails.BindData(Synch)
            HttpDetails.BindData(Synch)
        Catch ex As Exception
            Trace.WriteLine("The server type could not be bound: " & ex.Message, "error")
        End Try

    End Sub

    Private Sub BindServerTypes()
        DrpServerType.Items.Clear()
        DrpServerType.DisplayMember = "Name"
        For Each SvrType As Object In SynchronizeBase.GetAllServiceTypes
            DrpServerType.Items.Add(SvrType)
        Next
    End Sub
    ''' <summary>
    ''' Only the panels whose interface the selected type names are saved, and the return value is
    ''' always an empty string.
    ''' </summary>
    Public Function Save(ByRef Synch As SynchronizeBase) As String
        Synch.BatchSize = SydaRa.Conversion.ToInteger(TxtBatchSize.Text)
        If DrpServerType.SelectedItem IsNot Nothing Then
            Synch.ServiceType = DrpServerType.SelectedItem.GetType.FullName
            If CType(DrpServerType.SelectedItem, TorteTo.TransferInterface.ServiceTypes.IDBSynchServer).AppliesToServerUserInterface = GetType(IFtpServerUser).ToString Then
                FTPDetails.Save(Synch)
            End If
            If CType(DrpServerType.SelectedItem, TorteTo.TransferInterface.ServiceTypes.IDBSynchServer).AppliesToServerUserInterface = GetType(IHttpSynchServerUser).ToString Then
                HttpDetails.Save(Synch)
            End If
            If CType(DrpServerType.SelectedItem, TorteTo.TransferInterface.ServiceTypes.IDBSynchServer).AppliesToServerUserInterface = GetType(IFileServerUser).ToString Then
                FileDetails.Save(Synch)
            End If
        Else
            ' With no selection the service type is cleared and no panel's details are saved.
            Synch.ServiceType = ""
        End If

        Return ""
    End Function

    Private Sub DrpServerType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpServerType.SelectedIndexChanged
        ' Hiding all three first leaves at most one panel visible, and none when nothing is
        ' selected or the type names some other interface.
        HttpDetails.Visible = False
        FTPDetails.Visible = False
        FileDetails.Visible = False
        Dim stype As TorteTo.TransferInterface.ServiceTypes.IDBSynchServer = CType(DrpServerType.SelectedItem, TorteTo.TransferInterface.ServiceTypes.IDBSynchServer)
        If stype Is Nothing Then
            Exit Sub
        End If
        If stype.AppliesToServerUserInterface = GetType(IFtpServerUser).ToString Then
            FTPDetails.Visible = True
        ElseIf stype.AppliesToServerUserInterface = GetType(IHttpSynchServerUser).ToString Then
            HttpDetails.Visible = True
        ElseIf stype.AppliesToServerUserInterface = GetType(IFileServerUser).ToString Then
            FileDetails.Visible = True
        End If
    End Sub
End Class
End Namespace
