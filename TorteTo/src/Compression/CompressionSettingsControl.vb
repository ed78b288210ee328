' Lets the user edit the compression options of an ICompressableSynch. BindData fills the two
' dropdowns with ListViewItems, whose Tag holds the stored value and whose Text holds the caption,
' and then copies the object's values into the controls. Save reads the controls back into the
' object, matching dropdown entries by Tag. If nothing is selected, as happens when BindData has
' not filled the lists, Save writes compression level 6 and an empty timestamp suffix.
Imports TorteTo.Compression
Imports SydaRa
Imports System.Timers
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace Compression
Public Class CompressionSettingsControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub Save(ByRef Synch As ICompressableSynch)
        Synch.Compress = ChkZip.Checked
        Synch.CompressedFileName(False) = TxtCompressedFileName.Text
        If Not DrpCompressionLevel.SelectedItem Is Nothing Then
            ' The Tag is the numeric level, so choosing "9 (maximum compression)" stores 9.
            Synch.CompressionLevel = SydaRa.Conversion.ToInteger(CType(DrpCompressionLevel.SelectedItem, ListViewItem).Tag)
        Else
            Synch.CompressionLevel = 6
        End If

        If Not DrpTimestamp.SelectedItem Is Nothing Then
            Synch.AddTimeStampSuffix = SydaRa.Conversion.ToText(CType(DrpTimestamp.SelectedItem, ListViewItem).Tag)
        Else
            Synch.AddTimeStampSuffix = ""
        End If

        ' The full-copy dropdown uses index 0 for True and index 1 for False, the same mapping
        ' BindData applies when it loads.
        Synch.CopyAllFilesIntoArchive = (DrpFullCopy.SelectedIndex = 0)
    End Sub

    Public Sub BindData(ByVal Synch As ICompressableSynch)
        BindCompressionLevels()
        BindTimestampTypes()

        ChkZip.Checked = Synch.Compress
        ' The handler is called directly so the enabled state of the option fields matches the
        ' loaded value, because assigning an unchanged Checked value raises no CheckedChanged
        ' event.
        ChkZip_CheckedChanged(Nothing, Nothing)
        TxtCompressedFileName.Text = Synch.CompressedFileName(False)

        ' If no Tag equals the stored level, the selection is left as it is, so the next Save
        ' falls back to level 6.
        For Each MyItem As ListViewItem In DrpCompressionLevel.Items
            If SydaRa.Conversion.ToInteger(MyItem.Tag) = Synch.CompressionLevel Then
                DrpCompressionLevel.SelectedIndex = DrpCompressionLevel.Items.IndexOf(MyItem)
                Exit For
            End If
        Next

        For Each MyItem As ListViewItem In DrpTimestamp.Items
            If SydaRa.Conversion.ToText(MyItem.Tag) = Synch.AddTimeStampSuffix Then
                DrpTimestamp.SelectedIndex = DrpTimestamp.Items.IndexOf(MyItem)
                Exit For
            End If
        Next

        If Synch.CopyAllFilesIntoArchive Then
            DrpFullCopy.SelectedIndex = 0
        Else
            DrpFullCopy.SelectedIndex = 1
        End If
    End Sub

    Private Sub BindCompressionLevels()
        DrpCompressionLevel.Items.Clear()
        Dim LoopCount As Integer = 0
        ' Builds ten entries, with levels 0 through 9 stored as integer Tags.
        Do While LoopCount <= 9
            Dim NewItem As New ListViewItem()

            Select Case LoopCount
                Case 0
                    NewItem.Text = "0 (no compression)"
                Case 9
                    NewItem.Text = "9 (maximum compression)"
                Case Else
                    NewItem.Text = LoopCount.ToString
            End Select

            NewItem.Tag = LoopCount
            DrpCompressionLevel.Items.Add(NewItem)
            LoopCount += 1
        Loop

        DrpCompressionLevel.DisplayMember = "Text"
    End Sub

    Private Sub BindTimestampTypes()
        DrpTimestamp.Items.Clear()

        ' Each Tag is a date format string used as the archive name suffix, and the empty Tag
        ' means no timestamp.
        AddTimeStampItem("", "No timestamp (always overwrite the previous zip file)")
        AddTimeStampItem("MMMM yyyy", "Timestamp by month  - Archive February 1979.zip")
        AddTimeStampItem("yyyyMM", "Timestamp by month (sortable)  - Archive 197902.zip")
        AddTimeStampItem("d MMM yyyy", "Timestamp by day  - Archive 1 Feb 1979.zip")
        AddTimeStampItem("yyyyMMdd", "Timestamp by day (sortable) - Archive 19790201.zip")
        AddTimeStampItem("d MMM yyyy h.mm.ss tt", "Timestamp by second  - Archive 1 Feb 1979 4.30.15 pm.zip")
        AddTimeStampItem("yyyyMMddHHmmss", "Timestamp by second (sortable) - Archive 19790201163015.zip")

        DrpTimestamp.DisplayMember = "Text"
    End Sub

    Private Sub AddTimeStampItem(ByVal Value As String, ByVal Text As String)
        Dim NewItem As New ListViewItem(Text)
        NewItem.Tag = Value
        DrpTimestamp.Items.Add(NewItem)
    End Sub

    ''' <summary>
    ''' Also runs from BindData with Nothing arguments, which is fine because the handler never
    ''' reads them.
    ''' </summary>
    Private Sub ChkZip_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkZip.CheckedChanged
        TxtCompressedFileName.Enabled = ChkZip.Checked
        DrpCompressionLevel.Enabled = ChkZip.Checked
        DrpTimestamp.Enabled = ChkZip.Checked
        DrpFullCopy.Enabled = ChkZip.Checked
    End Sub

End Class
End Namespace
