Imports Xunit

' Windows Forms under Mono is not safe across threads: the test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ConversionTests
    <Fact>
    Public Sub ConversionsAreSafeForNothingDBNullAndText()
        ' Each call is expected to return a default instead of throwing on bad input: empty text
        ' for DBNull, 0 for text that is not a number, False for Nothing, and Nothing for text
        ' that is not a date.
        Assert.Equal("", SydaRa.Conversion.ToText(DBNull.Value))
        Assert.Equal(0, SydaRa.Conversion.ToInteger("abc"))
        Assert.Equal(12, SydaRa.Conversion.ToInteger("12"))
        Assert.False(SydaRa.Conversion.ToBoolean(Nothing))
        Assert.True(SydaRa.Conversion.ToBoolean("True"))
        Assert.Equal(0.0, SydaRa.Conversion.ToDouble("x"))
        Assert.Equal(Nothing, SydaRa.Conversion.ToDate("not a date"))
    End Sub
End Class

Public Class TextAndSerializationTests
    <Fact>
    Public Sub StringBuilderJoinsItemsAndSkipsEmptyOnesWhenAsked()
        ' The builder created with True as its third argument is expected to drop the empty item,
        ' while the builder with only a separator keeps it as two separators next to each other.
        Dim Skipping As New SydaRa.Text.StringBuilder(",", 100, True)
        Dim Keeping As New SydaRa.Text.StringBuilder(",")
        For Each Item As String In New String() {"a", "", "b"}
            Skipping.Append(Item)
            Keeping.Append(Item)
        Next
        Assert.Equal("a,b", Skipping.ToString)
        ' With the items "a", "" and "b", keeping the empty item puts an empty field between the
        ' two commas.
        Assert.Equal("a,,b", Keeping.ToString)
    End Sub

    <Fact>
    Public Sub DataFileWrapsTheSerializedObjectAndSkinsLoadFromIt()
        ' A new GUID in the folder name keeps repeated runs from reading each other's files. The
        ' folder is never created here, so the save is relied on to create it.
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath, "dta-skin-" & Guid.NewGuid.ToString("N"))
        Dim Plain As New DataTransportAgentCommon.Skin
        Plain.Title = "Plain"
        Plain.AllowedSynchs = New String() {"Some.Transport"}
        SydaRa.Objects.Serialization.SaveObjectToDisk(Plain, IO.Path.Combine(Folder, "Plain.ski"), "data")

        ' The saved file is read back as plain XML to check its layout: the root element takes the
        ' name passed to the save ("data"), and the serialized Skin is its first child.
        Dim Doc As New System.Xml.XmlDocument
        Doc.Load(IO.Path.Combine(Folder, "Plain.ski"))
        Assert.Equal("data", Doc.DocumentElement.Name)
        Assert.Equal("Skin", Doc.DocumentElement.FirstChild.Name)

        ' Load is given the skin name without its .ski extension, plus the folder it searches.
        Dim Loaded As DataTransportAgentCommon.Skin = DataTransportAgentCommon.Skin.Load("Plain", Folder, False)
        Assert.Equal("Plain", Loaded.Title)
        ' One transport name was saved in AllowedSynchs, so one licence is expected after loading.
        ' String is not that transport, so it must not be allowed.
        Assert.Equal(1, Loaded.SynchLicences.Count)
        Assert.False(Loaded.IsAllowedSynch(GetType(String)))

        ' A .ski file that is not XML must make Load throw, and the exception message must include
        ' the phrase the caller reports.
        IO.File.WriteAllText(IO.Path.Combine(Folder, "Hidden.ski"), "encrypted text")
        Dim Ex As Exception = Assert.ThrowsAny(Of Exception)(Function() DataTransportAgentCommon.Skin.Load("Hidden", Folder, False))
        Assert.Contains("could not be loaded", Ex.Message)
        IO.Directory.Delete(Folder, True)
    End Sub
End Class

Public Class ServiceTypeTests
    <Fact>
    Public Sub TheTransferServicesOfTorteToAreFoundUnderTheNameTheCallersUse()
        Dim Names As New List(Of String)
        ' Only the short type names are compared, so renaming or moving any of these five classes
        ' into another name breaks a caller that looks the service up by that name.
        For Each Service As TorteTo.TransferInterface.ServiceTypes.IDBSynchServer In TorteTo.SynchronizeBase.GetAllServiceTypes()
            Names.Add(Service.GetType.Name)
        Next
        Assert.Contains("XMLFileToDisk", Names)
        Assert.Contains("XMLFile", Names)
        Assert.Contains("SynchHttpRequest", Names)
        Assert.Contains("SynchHttpGET", Names)
        Assert.Contains("DTAWebService", Names)
    End Sub
End Class
