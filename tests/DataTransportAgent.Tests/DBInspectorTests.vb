Imports SydaRa.DB
Imports SydaRa.DB.DBInspector
Imports SydaRa.DB.DBInspector.DBEntities
Imports Xunit
Imports Xunit.Abstractions

''' <summary>
''' The DB Inspector Engine on two Access databases (the Jet stand-in), filled through MSAccess. Engine waits
''' with Application.DoEvents, so these tests need a display (xvfb-run).
''' </summary>
Public Class DBInspectorTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath, "dta-inspector-" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Every engine that LoadedEngine builds is kept here so that Dispose disposes it.
    ''' </summary>
    Private ReadOnly Engines As New List(Of Engine)
    Private ReadOnly Output As ITestOutputHelper

    Public Sub New(Output As ITestOutputHelper)
        Me.Output = Output
        IO.Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each E As Engine In Engines
            E.Dispose()
        Next
        IO.Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Writes a zero-byte file, opens it through MSAccess and runs the statements in the given
    ''' order. With no statements, the empty file itself is returned.
    ''' </summary>
    Private Function NewDatabase(Name As String, ParamArray Sql As String()) As String
        Dim Path As String = IO.Path.Combine(Folder, Name)
        IO.File.WriteAllBytes(Path, New Byte() {})
        Using DB As New MSAccess(Path)
            For Each S As String In Sql
                DB.RunSQL(S)
            Next
        End Using
        Return Path
    End Function

    ''' <summary>
    ''' The source has Customers.Email, Customers.Name as text(50) and Orders, which the destination lacks; the
    ''' destination has Old, which the source lacks. Prices differ in rows, Units do not.
    ''' </summary>
    Private Function NewProfile(ParamArray Mapped As String()) As Profile
        ' The profile's MappingTables start empty, so only named tables have their rows compared.
        Dim P As New Profile With {.Name = "Test"}
        P.Source.MsAccessFile = NewDatabase("source.mdb",
            "create table Customers (Id integer not null, Name text(50), Email text(100), constraint PK primary key (Id))",
            "create table Orders (Id integer)",
            "create table Prices (Code text(10), Price double)", "insert into Prices values ('A', 1.5)", "insert into Prices values ('B', 2)",
            "create table Units (Name text(10))", "insert into Units values ('kg')")
        P.Destination.MsAccessFile = NewDatabase("destination.mdb",
            "create table Customers (Id integer not null, Name text(20), constraint PK primary key (Id))",
            "create table Old (X integer)",
            "create table Prices (Code text(10), Price double)", "insert into Prices values ('A', 1.5)",
            "create table Units (Name text(10))", "insert into Units values ('kg')")
        ' The workgroup is an empty database made with no statements, and both sides share it.
        P.Source.MsAccessWorkgroup = NewDatabase("System.mdw")
        P.Destination.MsAccessWorkgroup = P.Source.MsAccessWorkgroup
        For Each Name As String In Mapped
            P.MappingTables.Add(New Profile.MappedTable With {.Name = Name})
        Next
        Return P
    End Function

    ''' <summary>
    ''' The order is fixed: Connect, then LoadSource, then LoadDestination. The engine is registered
    ''' before the asserts so it is disposed even when one fails.
    ''' </summary>
    Private Function LoadedEngine(P As Profile) As Engine
        Dim E As New Engine With {.CurrentProfile = P}
        Engines.Add(E)
        Assert.True(E.Connect(True, True))
        Assert.True(E.LoadSource)
        Assert.True(E.LoadDestination)
        Return E
    End Function

    ''' <summary>
    ''' Flattens the SQL of each command, in command order, into one array.
    ''' </summary>
    Private Shared Function Statements(Commands As ArrayList) As String()
        Return Commands.Cast(Of SqlCommand).SelectMany(Function(C) C.SQL.Cast(Of String)).ToArray
    End Function

    ''' <summary>
    ''' Counts its calls and marks commands of its own Type as ignored. It returns True only for
    ''' those.
    ''' </summary>
    Private Class IgnoreRule
        Inherits Rules.BaseRule
        Public Type As SqlCommand.SqlCommandTypes
        Public Calls As Integer
        Public Overrides Function Apply(Cmd As SqlCommand) As Boolean
            Calls += 1
            If Cmd.Type <> Type Then Return False
            Cmd.Ignore = True
            Return True
        End Function
    End Class

    <Fact>
    Public Sub CompareGivesTheCommandsThatTurnTheDestinationIntoTheSource()
        Dim E As Engine = LoadedEngine(NewProfile())
        ' LoadSource inspects the source: its structure script creates every table.
        Assert.Equal({"create table [Customers] ([Id] integer not null, [Name] text(50), [Email] text(100), constraint [PK_Customers] primary key ([Id]))",
                      "create table [Orders] ([Id] integer)", "create table [Prices] ([Code] text(10), [Price] double)", "create table [Units] ([Name] text(10))"},
                     Statements(E.Inspector1Structure.PendingSql))

        ' Old is dropped, Name is widened from text(20) to text(50), Email is added and Orders is
        ' created. Prices and Units match in structure, so they add nothing.
        E.Compare(True)
        Assert.Equal({"drop table [Old]", "alter table [Customers] alter column [Name] text(50)", "alter table [Customers] add column [Email] text(100)", "create table [Orders] ([Id] integer)"},
                     Statements(E.Inspector2.PendingSql))
        ' Without the advanced changes, only the missing tables are created.
        E.Compare(False)
        ' Without the advanced changes, drop, alter and add column are left out.
        Assert.Equal({"create table [Orders] ([Id] integer)"}, Statements(E.Inspector2.PendingSql))
    End Sub

    <Fact>
    Public Sub ASavedSourceInspectorComparesLikeTheLiveSource()
        Dim Live As Engine = LoadedEngine(NewProfile())
        Live.Compare(True)
        Dim Saved As String = IO.Path.Combine(Folder, "source.xml")
        ' Inspector1 is saved as XML so a later engine can load the source from that file instead
        ' of the database.
        SydaRa.Objects.Serialization.SaveObjectToDisk(Live.Inspector1, Saved, "data")

        Dim P As Profile = Live.CurrentProfile
        P.Source.MsAccessFile = ""
        P.Source.LoadFromSerializedFilePath = True
        ' With MsAccessFile cleared, the source can only come from the serialized file.
        P.Source.SerializedFilePath = Saved
        Dim E As Engine = LoadedEngine(P)
        Assert.IsType(Of MSAccessInspector)(E.Inspector1)
        E.Compare(True)
        ' The script built from the saved source matches the live one statement for statement.
        Assert.Equal(Statements(Live.Inspector2.PendingSql), Statements(E.Inspector2.PendingSql))
    End Sub

    <Fact>
    Public Sub CompareMirrorsTheRowsOfMappedTablesThatDiffer()
        Dim P As Profile = NewProfile("Prices", "Units")
        Using Source As New MSAccess(P.Source.MsAccessFile)
            ' This row leaves Price null, so Prices then differs in three rows against one.
            Source.RunSQL("insert into Prices (Code) values ('C')")
        End Using
        Dim E As Engine = LoadedEngine(P)
        E.Compare(False)
        ' Single also shows that Units, whose rows are equal, gets no mirror command.
        Dim Mirror As SqlCommand = E.Inspector2.PendingSql.Cast(Of SqlCommand).Single(Function(C) C.Type = SqlCommand.SqlCommandTypes.MirrorData)
        ' The mirror deletes every destination row and inserts all source rows, with lower-case
        ' column names and null for the missing price.
        Assert.Equal({"delete from [Prices]", "insert into [Prices]([code], [price]) values ('A', 1.5)", "insert into [Prices]([code], [price]) values ('B', 2)",
                      "insert into [Prices]([code], [price]) values ('C', null)"},
                     Mirror.SQL.Cast(Of String).ToArray)
    End Sub

    <Fact>
    Public Sub ARuleIgnoresACommand()
        Dim P As Profile = NewProfile()
        ' The rule matches only the one AddColumn command, the added Email column.
        P.Rules.Add(New IgnoreRule With {.Type = SqlCommand.SqlCommandTypes.AddColumn})
        Dim E As Engine = LoadedEngine(P)
        E.Compare(True)
        Dim Counts As New Hashtable, Applied As Integer, Ignored As Integer
        ' Applied, Ignored and Counts are read back after the call. The assertions expect one
        ' command applied and ignored, counts that total 3, and a SelectedSql without the add
        ' column.
        E.ApplyRulesToDifference(5, Counts, Applied, Ignored)
        Assert.Equal(1, Applied)
        Assert.Equal(1, Ignored)
        Assert.Equal(3, Counts.Values.Cast(Of Integer).Sum)
        Assert.DoesNotContain(E.Inspector2.SelectedSql.Cast(Of SqlCommand), Function(C) C.Type = SqlCommand.SqlCommandTypes.AddColumn)
    End Sub

    ''' <summary>
    ''' The README example: it prints the script of the difference.
    ''' </summary>
    <Fact>
    Public Sub TheReadmeExampleScriptsTheDifferenceWithGOAfterEachCommand()
        ' Prices is mapped, so the script ends with its mirror command.
        Dim P As Profile = NewProfile("Prices")
        ' Only Folder exists, so the scripts subfolder has to be made when the script is written.
        Dim Script As String = IO.Path.Combine(Folder, "scripts", "difference.sql")

        ' This engine is disposed by Using and is not added to Engines.
        Using E As New Engine With {.CurrentProfile = P}
            E.Connect(True, True)
            E.LoadSource()
            E.LoadDestination()
            E.Compare(True)
            ' The counters are passed as literals because their results are not used here.
            E.ApplyRulesToDifference(10, New Hashtable, 0, 0)
            E.ScriptDifference(Script)
        End Using
        Output.WriteLine(IO.File.ReadAllText(Script))

        ' Blank lines are dropped, so the check sees only statements and GO lines.
        Dim Lines As String() = IO.File.ReadAllLines(Script).Where(Function(L) L.Trim <> "").ToArray
        ' Each command is followed by one GO. The three statements of the mirror command share a
        ' single GO.
        Assert.Equal({"drop table [Old]", "GO", "alter table [Customers] alter column [Name] text(50)", "GO", "alter table [Customers] add column [Email] text(100)", "GO",
                      "create table [Orders] ([Id] integer)", "GO",
                      "delete from [Prices]", "insert into [Prices]([code], [price]) values ('A', 1.5)", "insert into [Prices]([code], [price]) values ('B', 2)", "GO"},
                     Lines)
    End Sub

    <Fact>
    Public Sub ConnectAsksForTheWorkgroupWhenNoneIsGivenOrFound()
        Dim P As Profile = NewProfile()
        ' Only the source workgroup is cleared, so the message names the source switch.
        P.Source.MsAccessWorkgroup = ""
        Dim E As New Engine With {.CurrentProfile = P}
        Dim Ex As Exception = Assert.ThrowsAny(Of Exception)(Function() E.Connect(True, True))
        Assert.Equal("Please specify the path to your Microsoft Access Workgroup file (*.mdw) using the '-sourceworkgroup' switch", Ex.Message)
    End Sub

    <Fact>
    Public Sub OnlyTheAllowedNumberOfRulesRunOnEachCommand()
        Dim P As Profile = NewProfile()
        ' The first rule ignores CreateTable and the second DropTable. Both are in the profile in
        ' this order.
        Dim First As New IgnoreRule With {.Type = SqlCommand.SqlCommandTypes.CreateTable}
        Dim Second As New IgnoreRule With {.Type = SqlCommand.SqlCommandTypes.DropTable}
        P.Rules.AddRange({First, Second})
        Dim E As Engine = LoadedEngine(P)
        E.Compare(True)
        Dim Errors As New SydaRa.IO.Trace.TraceTypeListener("error")
        Trace.Listeners.Add(Errors)
        Try
            ' With only one rule allowed on each command, the second rule is never reached.
            E.ApplyRulesToDifference(1, New Hashtable, 0, 0)
        Finally
            Trace.Listeners.Remove(Errors)
        End Try
        ' First is called on each of the four commands, and the abort message is traced once per
        ' command.
        Assert.Equal(4, First.Calls)
        Assert.Equal(0, Second.Calls)
        Assert.Equal(4, Errors.Errors.Cast(Of SydaRa.IO.Trace.TraceTypeListener.ErrorLogItem).Count(Function(I) I.Message.StartsWith("The Rules Wizard has aborted")))
    End Sub

    <Fact>
    Public Sub AnAbortedCompareBuildsNoCommands()
        Dim E As Engine = LoadedEngine(NewProfile("Prices"))
        ' The abort is requested before Compare starts.
        E.RequestAbort()
        E.Compare(True)
        Assert.True(E.Inspector1.WasAborted)
        ' The aborted compare leaves no pending command.
        Assert.Empty(E.Inspector2.PendingSql)
    End Sub

End Class
