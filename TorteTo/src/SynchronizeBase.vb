' Abstract base for a configured synchronization item: it holds settings that are XML-serialized
' into a per-item folder, runs the subclass's _Synchronize and _Transport steps under a lock file,
' and reports progress and completion through events. Shared functions find concrete item types
' and service types by reflection over the *SynchLibrary.dll assemblies beside the executable.
' They also load saved items from the Synchs folder by matching the first child element of each
' saved XML to a type name, and keep display orders per user group. Each run checks IsLocked,
' calls LockSynch, resets AbortRequested, does the work and raises SynchComplete, then calls
' UnlockSynch in a Finally block. The storage folder, GUID, log file name and mapping database are
' derived lazily and cached, so ResetProperties clears them together.
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Windows.Forms
Imports TorteTo.TransferInterface.ServiceTypes
Imports DataTransportAgentCommon

Public MustInherit Class SynchronizeBase
    Implements IDisposable
    Implements ICloneable

#Region "Properties"
#Region "Popup setup"
    Public ShowPopup As Boolean = True
    Public ForcePopupDimensions As Boolean = False
    Public PopupWidth As Integer = 250
    Public PopupHeight As Integer = 285
#End Region

    ''' <summary>
    ''' Private fields are not written by XML serialization, so a freshly loaded item never starts
    ''' out owning a lock.
    ''' </summary>
    Private ThisSynchLockedByMe As Boolean = False

#Region "Notification"
    ''' <summary>
    ''' Serialized as a flat list of string elements; AddUserGroup keeps the entries unique and
    ''' IsInUserGroup tests exact matches.
    ''' </summary>
    <XmlElement(GetType(String))> Public UserGroups As New ArrayList
    Public EmailAddresses As String = ""
    Public SendEmail As Boolean = False
    Public OnlySendNotificationIfResultsExist As Boolean = True 'Must set to true to ensure backwards compatibility with .8.3. Newer versions of DTA use a separate property in the skin called OnlySendNotificationIfResultsExist, which that setting to false and prevented the synch setting from being used. This produced unexpected results where results may not be found, but email may still be sent; In .9+, the skin setting will be deprecated

    Public ContinueToShowPopupUntilUserAcknowledges As Boolean = False
    ''' <summary>
    ''' Nothing in this class sets this to True; ClearCache and ResetProperties clear it.
    ''' </summary>
    Public UserHasAcknowledgedResult As Boolean = False

    Public AlwaysSendSeperateEmail As Boolean = False

    Public NotificationPrefix As String = ""
    Public NotificationSuffix As String = ""

    Public Const SQL_DATE_FORMAT_STRING As String = "yyyy MM dd"
#End Region

    Public BatchSize As Integer = 0

#Region "Polling setup"
    Public PollDaily As Date
    Public PollInterval As Integer
#End Region

#Region "Grouping and display"
    ''' <summary>
    ''' Not serialized: GetAllSynchTypes fills it from the library file name, and the SynchName sort
    ''' compares it before SynchName.
    ''' </summary>
    <XmlIgnore()> Public GroupName As String = ""
#End Region

#Region "Limits"
    Public RestrictNumberOfSynchs As Boolean = False
    Public RestrictNumberOfSynchsTo As Integer = 1
    ''' <summary>
    ''' Counts completed runs for this instance; being XmlIgnore'd it restarts at zero on each load,
    ''' and ClearCache and ResetProperties zero it too.
    ''' </summary>
    <XmlIgnore()> Public SynchsSinceStartup As Integer = 0
    Public SynchAutomatically As Boolean = True
    ''' <summary>
    ''' Also cleared whenever AbortRequested is set to True.
    ''' </summary>
    <XmlIgnore()> Public ForceSynch As Boolean = False
#End Region


#Region "Display order"
    ''' <summary>
    ''' Maps user group name to display order, with key "" holding the order across all items; it
    ''' reaches the XML only through DisplayOrderStringForSerialization.
    ''' </summary>
    Private DisplayOrders As New Hashtable
    'the display order is not used directly, but this adds backward compatibility so that we can convert the stored display order to the new system, and map out old synchs
    <XmlAttribute("DisplayOrder")> _
    Public _OldDisplayOrderAcrossAllSynchs As Integer = 0

    ''' <summary>
    ''' Orders items for ArrayList.Sort either by display order within UserGroupName, or by library
    ''' group name and then SynchName.
    ''' </summary>
    Public Class SynchronizeComparer
        Implements IComparer

        Enum SortTypes
            DisplayOrder
            SynchName
        End Enum

        Public SortType As SortTypes = SortTypes.DisplayOrder
        Public UserGroupName As String = ""
        Public Sub New(ByVal UserGroupName As String)
            Me.UserGroupName = UserGroupName
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Select Case SortType
                Case SortTypes.DisplayOrder
                    ' The difference gives the sign, e.g. orders 2 and 5 give -3, so x sorts
                    ' first.
                    Return DirectCast(x, SynchronizeBase).DisplayOrder(UserGroupName) - DirectCast(y, SynchronizeBase).DisplayOrder(UserGroupName)

                Case SortTypes.SynchName
                    ' Library group first keeps the types from one library together, then
                    ' SynchName orders them within it.
                    Dim OrderCompare As Integer = String.Compare(DirectCast(x, SynchronizeBase).GroupName, DirectCast(y, SynchronizeBase).GroupName)
                    If OrderCompare = 0 Then
                        Return String.Compare(DirectCast(x, SynchronizeBase).SynchName, DirectCast(y, SynchronizeBase).SynchName)
                    Else
                        Return OrderCompare

                    End If
            End Select

        End Function

    End Class

    ''' <summary>
    ''' Exact match over the list; an empty list returns False.
    ''' </summary>
    Public Function IsInUserGroup(ByVal GroupName As String) As Boolean
        For Each G As String In UserGroups
            If G = GroupName Then
                Return True

            End If

        Next

        Return False

    End Function

    Public Sub AddUserGroup(ByVal GroupName As String)
        If Not IsInUserGroup(GroupName) Then
            UserGroups.Add(GroupName)

        End If

    End Sub

    ''' <summary>
    ''' Removes only the first matching entry, which is normally the only one since AddUserGroup
    ''' blocks duplicates; an absent name leaves the list unchanged.
    ''' </summary>
    Public Sub RemoveUserGroup(ByVal GroupName As String)
        For i As Integer = 0 To UserGroups.Count - 1
            If SydaRa.Conversion.ToText(UserGroups(i)) = GroupName Then
                UserGroups.RemoveAt(i)
                Exit For

            End If

        Next

    End Sub

    ''' <summary>
    ''' Renames a group and carries its display order across, e.g. "A" with order 4 becomes "B" with
    ''' order 4 and the "A" key is dropped. A failure while moving the order is only traced, and the
    ''' membership stays renamed.
    ''' </summary>
    Public Sub ChangeUserGroupName(ByVal FromName As String, ByVal ToName As String)
        RemoveUserGroup(FromName)
        AddUserGroup(ToName)
        Try
            DisplayOrder(ToName) = DisplayOrder(FromName)
            DisplayOrders.Remove(FromName)

        Catch ex As Exception
            Trace.WriteLine("The display order could not be changed: " & ex.Message, "error")

        End Try


    End Sub
#End Region

    <XmlIgnore()> _
    Public ReadOnly Property HasExceededMaxNumberOfSynchs() As Boolean
        Get
            ' The limit applies only while RestrictNumberOfSynchs is on; with
            ' RestrictNumberOfSynchsTo = 1, the first completed run makes this True.
            Return RestrictNumberOfSynchs And Me.SynchsSinceStartup >= Me.RestrictNumberOfSynchsTo
        End Get

    End Property

    ''' <summary>
    ''' There is one lock file per storage folder, so items that share a folder through
    ''' StorageFolderOnDiskOverride also share the lock.
    ''' </summary>
    Public ReadOnly Property LockFileName() As String
        Get
            Return IO.Path.Combine(Me.StorageFolderOnDisk, "dta.lock")
        End Get
    End Property

    ''' <summary>
    ''' A lock file older than an hour counts as unlocked, so it is recreated and taken over here.
    ''' Errors are traced, not thrown, so the caller carries on without holding the lock.
    ''' </summary>
    Private Sub LockSynch()
        Try
            If Not Me.IsLocked Then
                Dim F As IO.FileStream = IO.File.Create(Me.LockFileName)
                F.Close()
                ' The write time is set explicitly because IsLocked judges freshness by it.
                IO.File.SetLastWriteTime(Me.LockFileName, Date.Now)

                ' Ownership is recorded only when this instance created or replaced the file.
                ' A current lock held by another instance is left alone, and a plain
                ' UnlockSynch will not delete it.
                ThisSynchLockedByMe = True

            End If

        Catch ex As System.Exception
            Trace.WriteLine("Item '" & Name & "' could not be locked: " & ex.Message, "error")

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the lock only if this instance owns it or the caller forces it. The ownership flag
    ''' is cleared only when a file was actually deleted, and errors are traced along with the path
    ''' for manual removal.
    ''' </summary>
    Public Sub UnlockSynch(Optional ByVal ForceBreakEvenIfNotMine As Boolean = False)
        Try
            If ForceBreakEvenIfNotMine Or ThisSynchLockedByMe Then
                If IO.File.Exists(Me.LockFileName) Then
                    IO.File.Delete(Me.LockFileName)

                    ThisSynchLockedByMe = False

                End If

            End If

        Catch ex As System.Exception
            Trace.WriteLine("Item '" & Me.Name & "' could not be unlocked: " & ex.Message & ". Please try deleting the file manually from '" & Me.LockFileName & "'", "error")

        End Try


    End Sub

    ''' <summary>
    ''' A lock counts only if the file exists and was written in the last 60 minutes, e.g. a file
    ''' written 61 minutes ago reads as unlocked. If the file can't be inspected, the item reports
    ''' as locked, so the run methods skip it.
    ''' </summary>
    Public ReadOnly Property IsLocked() As Boolean
        Get
            Dim L As IO.FileInfo = Nothing
            Try
                L = New IO.FileInfo(Me.LockFileName)
                If Not L.Exists Then
                    Return False

                Else
                    Return L.LastWriteTime > Date.Now.AddMinutes(-60)

                End If

            Catch ex As Exception
                Trace.WriteLine("The lock file status could not be ascertained: " & ex.Message, "error")
                Return True

            Finally
                L = Nothing

            End Try

        End Get

    End Property

    ''' <summary>
    ''' Default indexed property, so item("Group") reads it. For the empty name with no stored entry
    ''' it falls back to the legacy DisplayOrder attribute, so older saved items keep their
    ''' position.
    ''' </summary>
    <XmlIgnore()> _
    Default Public Property DisplayOrder(ByVal UserGroupName As String) As Integer
        Get
            If UserGroupName = "" AndAlso DisplayOrders(UserGroupName) Is Nothing Then
                Return Me._OldDisplayOrderAcrossAllSynchs

            Else
                Return SydaRa.Conversion.ToInteger(DisplayOrders(UserGroupName))

            End If

        End Get
        Set(ByVal value As Integer)
            ' Any assignment stores an entry, which ends the legacy fallback for that name.
            DisplayOrders(UserGroupName) = value

        End Set

    End Property

    Public Property DisplayOrderStringForSerialization() As String
        Get
            Dim Ret As New SydaRa.Text.StringBuilder("|", 100, True)
            For Each D As DictionaryEntry In DisplayOrders
                Dim Name As String = SydaRa.Conversion.ToText(D.Key)
                Dim Order As Integer = SydaRa.Conversion.ToInteger(D.Value)
                Ret.Append(Name & "=" & Order)

            Next
            Return Ret.ToString

        End Get
        Set(ByVal value As String)
            ' Parsing merges into DisplayOrders without clearing it. Pieces that are empty or lack
            ' '=' are skipped, and the name is the text before the first '='; e.g. "|Sales=2|=0"
            ' sets Sales to 2 and "" to 0.
            For Each L As String In value.Split("|"c)
                If L <> "" AndAlso L.IndexOf("="c) <> -1 Then
                    Dim Name As String = SydaRa.Conversion.ToText(L.Split("="c)(0))
                    Dim Order As Integer = SydaRa.Conversion.ToInteger(L.Split("="c)(1))
                    DisplayOrders(Name) = Order

                End If

            Next

        End Set
    End Property
#End Region

    Protected _MappingDB As SydaRa.DB.MSAccess

    ''' <summary>
    ''' Opened on first use and cached in _MappingDB; that first access may create the database file
    ''' from its template through MappingDBPathOnDisk.
    ''' </summary>
    Protected ReadOnly Property MappingDB() As SydaRa.DB.MSAccess
        Get
            If _MappingDB Is Nothing Then
                Trace.WriteLine("Connecting to mappings database")
                _MappingDB = New SydaRa.DB.MSAccess(CStr(MappingDBPathOnDisk))

            End If

            Return _MappingDB

        End Get
    End Property

    Public MustOverride ReadOnly Property SynchName() As String
    Public MustOverride ReadOnly Property SynchDescription() As String

    Public ServiceType As String = ""
    Public WhenCreated As Date
    Public Name As String = ""

#Region "Synch status"
    Private _NextSynch As Date

    Private _GUID As String = ""

    Public StorageFolderOnDiskOverride As String = ""
    Private _StorageFolderOnDisk As String = ""

    Private _LogFile As String = ""

    Public Event StatusChanged(ByVal Msg As String)
    ''' <summary>
    ''' Write-only: assigning just raises StatusChanged and keeps no value; the run methods assign
    ''' "" when they finish.
    ''' </summary>
    Public WriteOnly Property Status() As String
        Set(ByVal value As String)
            RaiseEvent StatusChanged(value)

        End Set
    End Property

    Public Event SynchComplete(ByVal Synch As SynchronizeBase, ByVal Success As Boolean, ByVal Msg As String)
    Public Event NextSynchChanged(ByVal D As Date)
    ''' <summary>
    ''' The setter raises NextSynchChanged on every assignment, even when the date doesn't change.
    ''' </summary>
    Public Property NextSynch() As Date
        Get
            Return _NextSynch

        End Get
        Set(ByVal value As Date)
            _NextSynch = value
            RaiseEvent NextSynchChanged(value)

        End Set
    End Property

    ''' <summary>
    ''' When empty, it is built from WhenCreated as a 14-digit yyyyMMddHHmmss timestamp, and
    ''' WhenCreated is set to now if it was never set. It names the storage folder and isn't
    ''' serialized, so on load it is rebuilt from the folder name or from the saved WhenCreated.
    ''' </summary>
    <XmlIgnore()> Public Property GUID() As String
        Get

            If _GUID = "" Then
                If WhenCreated = Nothing Then WhenCreated = Date.Now
                _GUID &= WhenCreated.ToString("yyyyMMddHHmmss")

            End If

            Return _GUID

        End Get
        Set(ByVal value As String)
            _GUID = value

        End Set
    End Property

    ''' <summary>
    ''' An override path wins; otherwise the path is &lt;parent of executable
    ''' folder&gt;\Synchs\&lt;GUID&gt;, created on demand and cached. Because of the cache, a new
    ''' GUID takes effect only once _StorageFolderOnDisk is cleared, as ResetProperties does.
    ''' </summary>
    Protected ReadOnly Property StorageFolderOnDisk() As String
        Get
            'Conversion to referenced synch
            If StorageFolderOnDiskOverride <> "" Then
                Return StorageFolderOnDiskOverride
            End If

            If _StorageFolderOnDisk = "" Then
                Dim I As New IO.DirectoryInfo(IO.Path.GetDirectoryName(Application.ExecutablePath))
                I = I.Parent
                I = New IO.DirectoryInfo(IO.Path.Combine(I.FullName, "Synchs"))

                If Not I.Exists Then I.Create()

                I = New IO.DirectoryInfo(IO.Path.Combine(I.FullName, Me.GUID))
                If Not I.Exists Then I.Create()

                _StorageFolderOnDisk = I.FullName

            End If

            Return _StorageFolderOnDisk

        End Get
    End Property

    ''' <summary>
    ''' True for an item whose files live in a folder other than the one its GUID implies.
    ''' </summary>
    Public ReadOnly Property IsReferencedSynch() As Boolean
        Get
            Return Me.StorageFolderOnDiskOverride <> ""
        End Get
    End Property

    Public ReadOnly Property StoragePathOnDisk() As String
        Get
            Return IO.Path.Combine(Me.StorageFolderOnDisk, "synch.dta")

        End Get
    End Property

    ''' <summary>
    ''' Named by the full month name and year at first access, and cached, so one instance keeps
    ''' returning the month it started in.
    ''' </summary>
    Public ReadOnly Property LogFile() As String
        Get
            If _LogFile = "" Then
                _LogFile = IO.Path.Combine(Me.StorageFolderOnDisk, "Log, " & Date.Now.ToString("MMMM yyyy") & ".htm")

            End If

            Return _LogFile

        End Get
    End Property

    ''' <summary>
    ''' Returns the item's SynchMappings.mdb. If it is missing, DBSynchMappings_Empty.mdb is first
    ''' copied from the data folder two levels above the storage folder, which in the default layout
    ''' is the folder holding Synchs. A missing data folder or a failed copy throws with its own
    ''' message.
    ''' </summary>
    Private ReadOnly Property MappingDBPathOnDisk() As Object
        Get
            Dim Ret As New IO.FileInfo(IO.Path.Combine(Me.StorageFolderOnDisk, "SynchMappings.mdb"))
            If Not Ret.Exists Then
                Dim D As New IO.DirectoryInfo(Me.StorageFolderOnDisk)
                D = D.Parent.Parent
                If D.GetDirectories("data").Length = 0 Then
                    Throw New Exception("The transport data database could not be loaded as the template directory does not exist (expected '" & D.FullName & "\data'")

                End If

                D = D.GetDirectories("data")(0)

                Dim T As New IO.FileInfo(IO.Path.Combine(D.FullName, "DBSynchMappings_Empty.mdb"))
                If T Is Nothing Then
                    Throw New Exception("The transport data database could not be loaded as the template database can not be found")

                End If

                Try
                    IO.File.Copy(T.FullName, Ret.FullName)

                Catch ex As Exception
                    Throw New Exception("The transport data database could not be loaded as the template database could not be copied (" & ex.Message & ")")

                End Try

            End If

            Return Ret.FullName

        End Get

    End Property

#End Region

    ''' <summary>
    ''' Subclass hooks: the run methods call _Synchronize and _Transport under the lock, Dispose
    ''' calls _Dispose, and ClearCache calls _ClearCache.
    ''' </summary>
    Protected MustOverride Sub _Synchronize()
    Protected MustOverride Sub _Transport()
    Protected MustOverride Sub _Dispose()
    Public MustOverride Function CheckSettings() As String
    Public MustOverride Function GetSettingsControl() As SettingsControlBase
    Protected MustOverride Sub _ClearCache()
    Public MustOverride Sub Initialize()


    Protected _AbortRequested As Boolean = False
    ''' <summary>
    ''' Overridable so subclasses can react to an abort. Setting it True also cancels a pending
    ''' ForceSynch, and each run method resets it to False before starting work.
    ''' </summary>
    Public Overridable Property AbortRequested() As Boolean
        Get
            Return _AbortRequested
        End Get
        Set(ByVal value As Boolean)
            _AbortRequested = value
            If _AbortRequested Then Me.ForceSynch = False
        End Set
    End Property

    Protected Sub RaiseSynchComplete(ByVal Success As Boolean, ByVal Msg As String)
        RaiseEvent SynchComplete(Me, Success, Msg)

    End Sub

    ''' <summary>
    ''' Releases the lock first, which deletes the file only if this instance owns it, then lets the
    ''' subclass free its resources; any error from either step is traced and swallowed.
    ''' </summary>
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try
            UnlockSynch()
            _Dispose()

        Catch ex As Exception
            Trace.WriteLine("Dispose failed: " & ex.ToString, "error")

        End Try

    End Sub

    ''' <summary>
    ''' Shallow copy with its own UserGroups list and an empty DisplayOrders table, so the copy
    ''' shows the legacy order until it is given new ones. Other reference fields, such as
    ''' _MappingDB and the event subscriber lists, are shared with the original through
    ''' MemberwiseClone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim C As SynchronizeBase = CType(Me.MemberwiseClone(), SynchronizeBase)
        C.UserGroups = New ArrayList
        For Each S As String In Me.UserGroups
            C.UserGroups.Add(String.Copy(S))

        Next
        C.DisplayOrders = New Hashtable
        Return C

    End Function

    ''' <summary>
    ''' Returns one instance of each type in the synch libraries or this class's own assembly that
    ''' implements IDBSynchServer, each built through its parameterless constructor. Unlike
    ''' GetAllSynchTypes, any load or creation error reaches the caller.
    ''' </summary>
    Public Shared Function GetAllServiceTypes() As ArrayList
        Dim Ret As New ArrayList

        Dim D As New IO.DirectoryInfo(IO.Path.GetDirectoryName(Application.ExecutablePath))
        ' The service types of TorteTo itself are searched as well as those of the synch libraries.
        Dim Libraries As New ArrayList(D.GetFiles("*SynchLibrary.dll"))
        Libraries.Add(New IO.FileInfo(GetType(SynchronizeBase).Assembly.Location))

        For Each F As IO.FileInfo In Libraries
            Dim LibName As String = IO.Path.GetFileNameWithoutExtension(F.Name)
            Dim A As [Assembly] = System.Reflection.Assembly.Load(LibName)
            For Each T As Type In A.GetTypes
                Dim Include As Boolean = False
                For Each I As Type In T.GetInterfaces
                    If I Is GetType(IDBSynchServer) Then
                        Include = True
                        Exit For

                    End If

                Next

                If Include Then
                    Dim TypeName As String = T.FullName
                    Dim ST As IDBSynchServer = DirectCast(A.CreateInstance(TypeName), IDBSynchServer)
                    Ret.Add(ST)

                End If

            Next

        Next

        Return Ret

    End Function

    ''' <summary>
    ''' Retrives a list of types of transports that can be used in this library
    ''' <example>
    ''' For Each SynchType as SynchroniseBase in SynchronizeBase.GetAllSynchTypes
    '''   Msgbox(SynchType.SynchDescription)
    ''' Next
    ''' </example>
    ''' </summary>
    Public Shared Function GetAllSynchTypes(Optional ByVal CurrentSkin As DataTransportAgentCommon.Skin = Nothing) As ArrayList
        Dim Ret As New ArrayList

        Dim D As New IO.DirectoryInfo(IO.Path.GetDirectoryName(Application.ExecutablePath))

        For Each F As IO.FileInfo In D.GetFiles("*SynchLibrary.dll")
            Dim LibName As String = IO.Path.GetFileNameWithoutExtension(F.Name)
            Dim A As [Assembly] = System.Reflection.Assembly.Load(LibName)
            ' The group name comes from the file name: "synchlibrary" is removed in any case, then
            ' a space goes before each capital, e.g. FileShareSynchLibrary becomes " File Share",
            ' with a leading space.
            Dim GroupName As String = System.Text.RegularExpressions.Regex.Replace(LibName, "synchlibrary", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            GroupName = System.Text.RegularExpressions.Regex.Replace(GroupName, "(?-i)([A-Z])", " $1")
            ' A library whose types fail to load is traced and skipped, so the other libraries
            ' still contribute.
            Try
                For Each T As Type In A.GetTypes
                    ' Only concrete subclasses are instantiated, and a supplied skin can veto
                    ' types; with no skin all of them are kept.
                    If T.IsSubclassOf(GetType(SynchronizeBase)) AndAlso Not T.IsAbstract Then
                        If CurrentSkin Is Nothing OrElse CurrentSkin.IsAllowedSynch(T) Then
                            Dim TypeName As String = T.FullName
                            Dim ST As SynchronizeBase = DirectCast(A.CreateInstance(TypeName), SynchronizeBase)
                            ST.GroupName = GroupName
                            Ret.Add(ST)

                        End If

                    End If

                Next

            Catch ex As Exception
                Trace.WriteLine("The transports in library '" & LibName & "' failed to load: " & ex.Message, "error")

            End Try
        Next

        Dim Comp As New SynchronizeComparer("")
        Comp.SortType = SynchronizeComparer.SortTypes.SynchName
        Ret.Sort(Comp)

        Return Ret

    End Function

    ''' <summary>
    ''' Returns Nothing when the file doesn't exist; otherwise returns the deserialized item or
    ''' throws with a short reason.
    ''' </summary>
    Public Shared Function LoadSynchFromDisk(ByVal PathToSynchFile As String, Optional ByVal SynchTypes As ArrayList = Nothing) As SynchronizeBase
        Dim F As New IO.FileInfo(PathToSynchFile)

        If F.Exists Then
            Dim Xml As String
            Dim R As IO.StreamReader = Nothing
            Try
                R = IO.File.OpenText(F.FullName)
                Xml = R.ReadToEnd()

            Catch ex As Exception
                Throw New Exception("Could not read file from disk: " & ex.Message)

            Finally
                If R IsNot Nothing Then R.Close()

            End Try

            ' Text that doesn't start with '<' is taken as encrypted and decrypted before parsing.
            If Not Xml.StartsWith("<") Then
                Try
                    Dim E As New SydaRa.Encryption.ASCII
                    Xml = E.Decrypt(Xml)

                Catch ex As Exception
                    Throw New Exception("Could not decrypt file")
                End Try
            End If

            Dim Doc As New System.Xml.XmlDocument
            Try
                Doc.LoadXml(Xml)

            Catch ex As Exception
                Throw New Exception("Could not load xml")

            End Try

            ' The first child of the root names the item type, which is matched against the short
            ' class name, without namespace, of each known type.
            Dim E2 As System.Xml.XmlElement = DirectCast(Doc.DocumentElement.ChildNodes(0), System.Xml.XmlElement)
            Dim Name As String = E2.Name

            Try
                ' Callers that load many files pass SynchTypes, so the libraries aren't scanned
                ' once per file.
                If SynchTypes Is Nothing Then
                    SynchTypes = GetAllSynchTypes()
                End If
            Catch ex As Exception
                Throw New Exception("Could not load synch types: " & ex.Message)
            End Try

            For Each S As SynchronizeBase In SynchTypes
                If S.GetType.Name = Name Then
                    Dim Synch As SynchronizeBase = DirectCast(S.Clone(), SynchronizeBase)

                    Try
                        ' Deserializes the file using the matched concrete type.
                        Synch = DirectCast(SydaRa.Objects.Serialization.LoadObjectFromDisk(S.GetType, F.FullName, "data"), SynchronizeBase)

                    Catch ex As Exception
                        Throw New Exception("Could not serialize: " & ex.Message)

                    End Try

                    Return Synch

                End If

            Next

            ' Reached when no loaded library defines a type whose name matches.
            Throw New Exception("Synch type '" & Name & "' is not supported by this version of the Data Transport Agent")

        End If

        Return Nothing


    End Function

    ''' <summary>
    ''' The largest order within the group, or -1 for an empty list, so max + 1 gives 0 as the first
    ''' free position.
    ''' </summary>
    Public Shared Function GetMaximumDisplayOrder(ByVal Synchs As ArrayList, ByVal UserGroupName As String) As Integer
        Dim Ret As Integer = -1
        For Each S As SynchronizeBase In Synchs
            Ret = Math.Max(Ret, S.DisplayOrder(UserGroupName))

        Next
        Return Ret

    End Function

    ''' <summary>
    ''' Renumbers the group's members 0, 1, 2… in their current order, e.g. orders 3, 7, 9 become 0,
    ''' 1, 2; an empty group name renumbers every item. Items outside the group are sorted but
    ''' untouched. ArrayList.Sort isn't stable, so equal orders may come out in either sequence.
    ''' </summary>
    Public Shared Sub NormalizeDisplayOrder(ByRef Synchs As ArrayList, ByVal UserGroupName As String)
        Dim Comp As New SynchronizeComparer(UserGroupName)
        Comp.SortType = SynchronizeComparer.SortTypes.DisplayOrder
        Synchs.Sort(Comp)
        Dim Order As Integer = 0
        For Each S As SynchronizeBase In Synchs
            If S.IsInUserGroup(UserGroupName) Or UserGroupName = "" Then
                ' Reads the raw entry rather than DisplayOrder, so an item with no stored value,
                ' including one relying on the legacy fallback, counts as changed and gets an
                ' entry saved.
                Dim D As Object = S.DisplayOrders(UserGroupName)
                If D Is Nothing OrElse D <> Order Then
                    S.DisplayOrder(UserGroupName) = Order
                    S.SaveToDisk()

                End If
                Order += 1

            End If

        Next

    End Sub

    ''' <summary>
    ''' Loads each folder in Locations, tracing and skipping any that fail, and caps each concrete
    ''' type at the skin's limit, counting in folder order. The result is sorted by the all-items
    ''' display order.
    ''' </summary>
    Public Shared ReadOnly Property LoadExistingSynchsFromDisk(ByVal CurrentSkin As DataTransportAgentCommon.Skin, ByVal Locations() As IO.DirectoryInfo) As ArrayList
        Get
            Dim Ret As New ArrayList

            Dim SynchTypes As ArrayList = GetAllSynchTypes()
            Dim CurrentCounts As New Hashtable

            For Each D As IO.DirectoryInfo In Locations
                Try
                    Dim L As SynchronizeBase = LoadSynchFromDisk(IO.Path.Combine(D.FullName, "synch.dta"), SynchTypes)
                    If L IsNot Nothing Then
                        ' Folder names without a digit become the GUID; names containing a digit
                        ' keep the GUID derived from the saved WhenCreated.
                        If Not System.Text.RegularExpressions.Regex.IsMatch(D.Name, "\d+") Then
                            L.GUID = D.Name
                        End If

                        ' Reading StorageFolderOnDisk resolves, and creates if missing, the folder
                        ' that the GUID implies. If that isn't where the file was found, the
                        ' override keeps the item using its actual folder.
                        If D.FullName <> L.StorageFolderOnDisk Then
                            L.StorageFolderOnDiskOverride = D.FullName
                        End If

                        Dim Tp As String = L.GetType.ToString
                        Dim Total As Integer = SydaRa.Conversion.ToInteger(CurrentCounts(Tp)) + 1
                        CurrentCounts(Tp) = Total

                        ' E.g. with a limit of 2, the third folder holding that type is traced and
                        ' skipped.
                        Dim MaxAllowed As Integer = CurrentSkin.GetMaximumSynchsForType(L.GetType)
                        If Total > MaxAllowed Then
                            Trace.WriteLine("Item '" & L.Name & "' will not be loaded as you have reached the maximum number of allowed instances of this type (" & CStr(MaxAllowed) & ")", "info")

                        Else
                            Ret.Add(L)

                        End If

                    End If

                Catch ex As Exception
                    Trace.WriteLine(ex.Message, "error")

                End Try

            Next

            Dim Comp As New SynchronizeComparer("")
            Comp.SortType = SynchronizeComparer.SortTypes.DisplayOrder
            Ret.Sort(Comp)
            Return Ret

        End Get

    End Property

    ''' <summary>
    ''' Default location: the Synchs folder beside the executable's folder, created if absent, with
    ''' each subfolder treated as one item.
    ''' </summary>
    Public Shared ReadOnly Property LoadExistingSynchsFromDisk(ByVal CurrentSkin As DataTransportAgentCommon.Skin) As ArrayList
        Get

            Dim D As New IO.DirectoryInfo(IO.Path.GetDirectoryName(Application.ExecutablePath))
            D = D.Parent
            D = New IO.DirectoryInfo(IO.Path.Combine(D.FullName, "Synchs"))
            If Not D.Exists Then D.Create()

            Return SynchronizeBase.LoadExistingSynchsFromDisk(CurrentSkin, D.GetDirectories())

        End Get

    End Property

    ''' <summary>
    ''' Prepares a copied item to be saved as a new one: fresh WhenCreated, a GUID regenerated from
    ''' it on next read and a new storage folder, with run counters and flags cleared.
    ''' </summary>
    Public Sub ResetProperties()
        Me.WhenCreated = Date.Now
        Me.GUID = ""

        _StorageFolderOnDisk = ""

        Me.UserHasAcknowledgedResult = False
        Me.AbortRequested = False
        Me.ForceSynch = False
        Me.SynchsSinceStartup = 0

        ' Drops the cached database so the next access opens the one in the new folder; reading
        ' MappingDB here opens it first if it wasn't open yet.
        MappingDB.CloseConnection()
        _MappingDB = Nothing
        ' A copy of a referenced item gets a folder of its own too.
        StorageFolderOnDiskOverride = ""

        ' Subclass hook, called last so it sees the base fields already reset.
        _ResetProperties()

    End Sub

    Protected Overridable Sub _ResetProperties()

    End Sub

    ''' <summary>
    ''' Writes the whole object to synch.dta in its storage folder, which is the file
    ''' LoadSynchFromDisk reads back.
    ''' </summary>
    Public Sub SaveToDisk()
        SydaRa.Objects.Serialization.SaveObjectToDisk(Me, Me.StoragePathOnDisk, "data")

    End Sub

    ''' <summary>
    ''' Zeroing SynchsSinceStartup here also lifts a reached RestrictNumberOfSynchsTo limit.
    ''' </summary>
    Public Sub ClearCache()
        _ClearCache()
        Me.SynchsSinceStartup = 0
        Me.UserHasAcknowledgedResult = False

    End Sub

    ''' <summary>
    ''' Runs only the transport step. If another instance holds a fresh lock it returns at once; the
    ''' Finally block still runs, but UnlockSynch leaves that file alone because this instance
    ''' doesn't own it.
    ''' </summary>
    Public Sub Transport()
        Try
            If Me.IsLocked Then
                Trace.WriteLine("Item '" & Me.Name & "' cannot run because it has been locked by another instance of the DTA. If this is a recurring problem, you may break the lock via the Admin tab of the Settings form for this item.", "info")
                Return

            End If

            Me.LockSynch()

            Me.AbortRequested = False
            _Transport()
            ' Counted only after _Transport returns normally; a throw skips the count and reports
            ' failure with the full exception text.
            Me.SynchsSinceStartup += 1

            ' Reaching the limit only writes a trace message here.
            If Me.HasExceededMaxNumberOfSynchs Then
                Trace.WriteLine("This item has reached its specified maximum number of synchronizations, and will desist until the application restarts or the transport log is cleared", "info")

            End If

            RaiseSynchComplete(True, "Transport complete")

        Catch ex As System.Exception
            RaiseSynchComplete(False, "Upload failed: " & ex.ToString)

        Finally
            Me.UnlockSynch()
            Me.Status = ""

        End Try

    End Sub

    ''' <summary>
    ''' Runs _Synchronize and then _Transport. If AbortRequested gets set during synchronization,
    ''' the transport and the count are skipped, yet success is still reported. Failures report only
    ''' ex.Message.
    ''' </summary>
    Public Sub SynchronizeAndUpdate()
        Try
            If Me.IsLocked Then
                Trace.WriteLine("Item '" & Me.Name & "' cannot run because it has been locked by another instance of the DTA. If this is a recurring problem, you may break the lock via the Admin tab of the Settings form for this item.", "info")
                Return

            End If

            Me.LockSynch()

            Me.AbortRequested = False

            _Synchronize()

            If Not Me.AbortRequested Then
                _Transport()
                Me.SynchsSinceStartup += 1

                If Me.HasExceededMaxNumberOfSynchs Then
                    Trace.WriteLine("This item has reached its specified maximum number of synchronizations, and will desist until the application restarts or the transport log is cleared", "info")

                End If

            End If

            RaiseSynchComplete(True, "Synchronization and update complete")

        Catch ex As System.Exception
            RaiseSynchComplete(False, ex.Message)

        Finally
            Me.UnlockSynch()
            Me.Status = ""

        End Try

    End Sub


    ''' <summary>
    ''' Runs only _Synchronize, which doesn't count toward the run limit; it raises SynchComplete
    ''' directly instead of through RaiseSynchComplete, with the same effect.
    ''' </summary>
    Public Sub Synchronize()
        Try
            If Me.IsLocked Then
                Trace.WriteLine("Item '" & Me.Name & "' cannot run because it has been locked by another instance of the DTA. If this is a recurring problem, you may break the lock via the Admin tab of the Settings form for this item.", "info")
                Return

            End If

            Me.LockSynch()

            Me.AbortRequested = False
            _Synchronize()

            RaiseEvent SynchComplete(Me, True, "synchronization complete")
        Catch ex As System.Exception
            RaiseEvent SynchComplete(Me, False, "synchronization failed: " & ex.ToString)

        Finally
            Me.UnlockSynch()
            Me.Status = ""

        End Try

    End Sub

    Public Overridable Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
        ' By default the body is left unchanged; subclasses override this to add their results to
        ' a notification mail.
        Msg.Body &= ""

    End Sub

    ''' <summary>
    ''' returns html that may be shown once a synch has completed
    ''' </summary>
    Public Overridable Function GetHtmlForPopup() As String
        Return "Completed"

    End Function

    ''' <summary>
    ''' It may be possible for a transport to fetch History values, 
    ''' but the values come back as not being worth recording - in which
    ''' case the routine can make them unavailable for transport 
    ''' perhaps this should not return a value but rather fire an event
    ''' or change an arraylist
    ''' </summary>
    Public Overridable Function ResultsAreSignificant() As Boolean
        ' By default every result counts as significant.
        Return True

    End Function

    ''' <summary>
    ''' Empty hook for subclasses.
    ''' </summary>
    Public Overridable Sub CleanUp()

    End Sub

End Class
