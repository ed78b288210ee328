Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports TorteTo
Imports DataTransportAgent
Imports FileSynchLibrary.synchronizeFiles

''' <summary>
''' Helpers for the tests of part 006 that drive its forms: pumping messages while waiting,
''' reaching the designer's Friend controls, and answering the modal dialogs (message boxes,
''' input boxes, the program's own dialogs) that a click opens.
''' </summary>
Friend Module ConsoleKit

    ''' <summary>Pumps messages until Done is true; False when the time ran out.</summary>
    Public Function WaitFor(ByVal Done As Func(Of Boolean), Optional ByVal Seconds As Integer = 30) As Boolean
        Dim Until As Date = Date.Now.AddSeconds(Seconds)
        Do Until Done()
            If Date.Now > Until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>A Friend or Private member (a WithEvents control or a field) of a form.</summary>
    Public Function Member(Of T)(ByVal Owner As Object, ByVal Name As String) As T
        Dim Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim Tp As Type = Owner.GetType
        Do While Tp IsNot Nothing
            Dim P As PropertyInfo = Tp.GetProperty(Name, Flags Or BindingFlags.DeclaredOnly)
            If P IsNot Nothing Then Return DirectCast(P.GetValue(Owner, Nothing), T)
            Dim F As FieldInfo = Tp.GetField(Name, Flags Or BindingFlags.DeclaredOnly)
            If F IsNot Nothing Then Return DirectCast(F.GetValue(Owner), T)
            Tp = Tp.BaseType
        Loop
        Throw New ArgumentException("No member " & Name)
    End Function

    ''' <summary>Clicks a menu item or a button (a button also when hidden, as the program calls it).</summary>
    Public Sub Click(ByVal Owner As Object, ByVal Name As String)
        Dim M As Object = Member(Of Object)(Owner, Name)
        If TypeOf M Is MenuItem Then
            DirectCast(M, MenuItem).PerformClick()
        Else
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(M, {EventArgs.Empty})
        End If
    End Sub

    ''' <summary>
    ''' Runs Act while a timer hands each modal dialog it opens, in order, to the next handler
    ''' (a dialog left over is closed, and after a minute every dialog still open is closed).
    ''' Returns "caption|text" of each dialog seen.
    ''' </summary>
    Public Function WithDialogs(ByVal Act As Action, ByVal ParamArray Handlers As Action(Of Form)()) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Handled As New List(Of Form)
        Dim Index As Integer = 0
        Dim Tmr As New Timer With {.Interval = 100}
        Dim GiveUp As Date = Date.Now.AddMinutes(1)
        AddHandler Tmr.Tick, Sub()
                                 If Date.Now > GiveUp Then
                                     For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(X) X.Modal).ToList()
                                         F.Close()
                                     Next
                                 End If
                                 For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If F.Modal AndAlso F.Visible AndAlso Not Handled.Contains(F) Then
                                         Handled.Add(F)
                                         Seen.Add(F.Text & "|" & BoxText(F))
                                         Index += 1
                                         ' Posted, so that the tick ends first: Mono fires no tick while one runs,
                                         ' and a handler may open a dialog of its own.
                                         Dim Handler As Action(Of Form) = If(Index <= Handlers.Length, Handlers(Index - 1), Sub(D) D.Close())
                                         F.BeginInvoke(New Action(Sub() Handler(F)))
                                         Exit For
                                     End If
                                 Next
                             End Sub
        Tmr.Start()
        Try
            Act()
            WaitFor(Function() Index >= Handlers.Length, 10)
        Finally
            Tmr.Dispose()
        End Try
        Return Seen
    End Function

    ''' <summary>The message of a message box (Mono's MessageBoxForm keeps it in a field).</summary>
    Private Function BoxText(ByVal F As Form) As String
        Dim Fld As FieldInfo = F.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If Fld Is Nothing Then Return ""
        Return CStr(Fld.GetValue(F))
    End Function

    Public Function Answer(ByVal Result As DialogResult) As Action(Of Form)
        Return Sub(F) F.DialogResult = Result
    End Function

    ''' <summary>Types Text into an input box and presses OK.</summary>
    Public Function TypeIn(ByVal Text As String) As Action(Of Form)
        Return Sub(F)
                   F.Controls.OfType(Of TextBox).First.Text = Text
                   F.DialogResult = DialogResult.OK
               End Sub
    End Function

    ''' <summary>Collects what is traced while a test runs.</summary>
    Public Class TraceLines
        Inherits Diagnostics.TraceListener
        Public ReadOnly Lines As New List(Of String)
        Public Overrides Sub Write(ByVal message As String)
            SyncLock Lines
                Lines.Add(message)
            End SyncLock
        End Sub
        Public Overrides Sub WriteLine(ByVal message As String)
            Write(message)
        End Sub
        Public Function Has(ByVal Text As String) As Boolean
            SyncLock Lines
                Return Lines.Any(Function(L) L IsNot Nothing AndAlso L.Contains(Text))
            End SyncLock
        End Function
    End Class

End Module

''' <summary>
''' The setting of the tests that run part 006's Main module behind the licence: a plain New Skin
''' that grants nothing, settings in a temp folder (XDG_DATA_HOME), file transports (007) that the
''' tests build, each stored in X/Synchs/n with the mapping template in X/data, and the trace.
''' </summary>
Public MustInherit Class MainTestBase
    Implements IDisposable

    Protected ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dta-console-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly OldDataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
    Friend ReadOnly Traced As New TraceLines
    Private Count As Integer = 0

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Root, "data"))
        File.WriteAllText(Path.Combine(Root, "data", "DBSynchMappings_Empty.mdb"), "")
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Root, "appdata"))
        Main.Settings = New LocalSettings
        Main.CurrentSkin = New DataTransportAgentCommon.Skin
        Main.ErrorTrace = New SydaRa.IO.Trace.TraceTypeListener("error")
        Main.CurrentSynchs("").Clear()
        ' As Initialise does: the module's own timer would tick every 100 ms.
        Main.SynchTimer = New System.Timers.Timer(60000)
        Trace.Listeners.Add(Traced)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Trace.Listeners.Remove(Traced)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf F Is ViewSynchsForm Then F.Close()
        Next
        WaitFor(Function() Not Main.SystemWorking, 30)
        Main.CurrentSynchs("").Clear()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", OldDataHome)
        Main.Settings = New LocalSettings
        Try
            Directory.Delete(Root, True)
        Catch
        End Try
    End Sub

#Region "Helpers"

    ''' <summary>A file transport from X/src-n to X/dest-n holding one file, added to Main.</summary>
    Protected Function AddTransport(ByVal Name As String) As SynchronizeFiles
        Count += 1
        Dim S As New SynchronizeFiles
        S.Name = Name
        S.ShowPopup = False
        S.PollInterval = 15
        S.StorageFolderOnDiskOverride = Directory.CreateDirectory(Path.Combine(Root, "Synchs", CStr(Count))).FullName
        S.SourceDirectory = Directory.CreateDirectory(Path.Combine(Root, "src-" & Count)).FullName & Path.DirectorySeparatorChar
        S.DestinationDirectory = Directory.CreateDirectory(Path.Combine(Root, "dest-" & Count)).FullName & Path.DirectorySeparatorChar
        File.WriteAllText(Path.Combine(S.SourceDirectory, "a.txt"), Name)
        S.DisplayOrder("") = Count - 1
        S.SaveToDisk()
        S.Initialize()
        Main.AddSynch(S, "test")
        Return S
    End Function

    Protected Shared Function Copied(ByVal S As SynchronizeFiles) As Boolean
        Return File.Exists(Path.Combine(S.DestinationDirectory, "a.txt"))
    End Function

    ''' <summary>Opens the console as the tray does and waits until it has bound the transports.</summary>
    Protected Shared Function OpenConsole() As ViewSynchsForm
        Main.ShowSynchs()
        Dim F As ViewSynchsForm = Application.OpenForms.OfType(Of ViewSynchsForm).Last
        Assert.True(WaitFor(Function() Member(Of Boolean)(F, "IsLoaded")))
        Return F
    End Function

    Protected Shared Function Rows(ByVal F As ViewSynchsForm) As ListView.ListViewItemCollection
        Return Member(Of ListView)(F, "LstSynchs").Items
    End Function

    Protected Shared Sub SelectOnly(ByVal F As ViewSynchsForm, ByVal S As SynchronizeBase)
        For Each LI As ListViewItem In Rows(F)
            LI.Selected = LI.Tag Is S
        Next
    End Sub

    Protected Shared Sub RunAndWait(ByVal Act As Action)
        Act()
        Assert.True(WaitFor(Function() Not Main.SystemWorking))
    End Sub

    Protected Shared Function Reload(ByVal S As SynchronizeBase) As SynchronizeBase
        Return SynchronizeBase.LoadSynchFromDisk(S.StoragePathOnDisk, New ArrayList From {New SynchronizeFiles})
    End Function

#End Region

End Class
