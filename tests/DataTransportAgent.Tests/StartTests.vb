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
        Main.CurrentSkin = Nothing
        Dim Started As Boolean = True
        Dim Seen As List(Of String) = WithDialogs(Sub() Started = Main.Initialise(),
                                                  Sub(F) F.Close(),
                                                  Answer(DialogResult.OK))
        Trace.Listeners.Remove(Main.FileTrace)
        Main.FileTrace.Close()
        Assert.False(Started)
        Assert.StartsWith("Welcome (Step 1/2) - Install Skin|", Seen(0))
        Assert.Equal("Invalid Skin File|There is still no valid Skin file, and the application will now close", Seen(1))
    End Sub

End Class
