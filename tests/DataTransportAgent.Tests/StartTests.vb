Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports DataTransportAgent

''' <summary>
''' Part 006: the start as a user sees it. Without a valid skin, Initialise shows the install-skin
''' step and, closed without a skin, says so and stops. Under dotnet test the folders beside
''' the exe (Skins, Log) are those of the SDK's test host; the test needs no skin there.
''' </summary>
<Collection("Main")>
Public Class StartTests

    <Fact>
    Public Sub WithoutASkinTheWelcomeStepOpensAndTheProgramStops()
        Assert.Empty(SkinsForm.SkinDirectory().GetFiles("*.ski"))
        ' The main log, Log/LogyyyyMMdd.htm beside the exe's folder: what the test makes there is removed.
        Dim LogFolder As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(Application.ExecutablePath)), "Log")
        Dim LogFile As String = Path.Combine(LogFolder, "Log" & Date.Now.ToString("yyyyMMdd") & ".htm")
        Dim HadLogFolder As Boolean = Directory.Exists(LogFolder)
        Dim HadLogFile As Boolean = File.Exists(LogFile)
        Main.CurrentSkin = Nothing
        Dim Started As Boolean = True
        Dim Seen As List(Of String) = WithDialogs(Sub() Started = Main.Initialise(),
                                                  Sub(F) F.Close(),
                                                  Answer(DialogResult.OK))
        Trace.Listeners.Remove(Main.FileTrace)
        Main.FileTrace.Close()
        Dim Log As String = File.ReadAllText(Main.LogFile)
        If Not HadLogFolder Then
            Directory.Delete(LogFolder, True)
        ElseIf Not HadLogFile Then
            File.Delete(LogFile)
        End If
        Assert.Equal(LogFile, Main.LogFile)
        Assert.Contains("<h3>Data Transport Agent Log, ", Log)
        Assert.False(Started)
        Assert.StartsWith("Welcome (Step 1/2) - Install Skin|", Seen(0))
        Assert.Equal("Invalid Skin File|There is still no valid Skin file, and the application will now close", Seen(1))
    End Sub

End Class
