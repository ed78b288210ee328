Imports SydaRa.Objects
Imports System.Xml
Imports System.Drawing

''' <summary>
''' Marked serializable. The Image properties are excluded from XML, so the logos are carried as
''' their string forms, LogoStr and AboutLogoStr, and each setter keeps its pair in step.
''' </summary>
<Serializable()>
Public Class Skin

    Private _Logo As Image
    <Xml.Serialization.XmlIgnore()>
    Public Property Logo As Image
        Get
            Return _Logo
        End Get
        Set(value As Image)
            ' Clearing the cached string makes the next LogoStr read re-encode the new image
            ' instead of returning text for the old one.
            _Logo = value
            _LogoStr = ""
        End Set
    End Property
    Private _LogoStr As String
    Public Property LogoStr As String
        Get
            ' The image is encoded lazily and the result is cached until Logo is set again. In VB
            ' a Nothing string compares equal to "", so a field that was never assigned also
            ' triggers encoding.
            If _LogoStr = "" Then
                _LogoStr = SydaRa.Objects.Serialization.BitmapToString(Logo)
            End If
            Return _LogoStr
        End Get
        Set(value As String)
            ' The Logo setter on the next line blanks _LogoStr again, so this assignment is not
            ' kept; the next read re-encodes the decoded image.
            _LogoStr = value
            Logo = SydaRa.Objects.Serialization.StringToBitmap(value)
        End Set
    End Property

    Private _AboutLogo As Image
    <Xml.Serialization.XmlIgnore()>
    Public Property AboutLogo As Image
        Get
            Return _AboutLogo
        End Get
        Set(value As Image)
            ' Same caching pair as Logo/LogoStr: setting the image clears the cached string, and
            ' reading AboutLogoStr encodes it when it is empty.
            _AboutLogo = value
            _AboutLogoStr = ""
        End Set
    End Property
    Private _AboutLogoStr As String
    Public Property AboutLogoStr As String
        Get
            If _AboutLogoStr = "" Then
                _AboutLogoStr = SydaRa.Objects.Serialization.BitmapToString(AboutLogo)
            End If
            Return _AboutLogoStr
        End Get
        Set(value As String)
            _AboutLogoStr = value
            AboutLogo = SydaRa.Objects.Serialization.StringToBitmap(value)
        End Set
    End Property
    ''' <summary>
    ''' Keeps the base name, turns the extension's dot into an underscore and appends .dtaimg, so
    ''' "C:\pics\logo.png" becomes "logo_png.dtaimg". A name with no extension gives "logo.dtaimg".
    ''' </summary>
    Public Shared Function FormatLogoFileNameForSydaRaWebsite(FileName As String) As String
        Dim Result As String = IO.Path.GetFileNameWithoutExtension(FileName) & IO.Path.GetExtension(FileName).Replace(".", "_") & ".dtaimg"
        Return Result
    End Function

    Public Title As String
    Public ShortName As String
    Public Contact As String
    ''' <summary>
    ''' The unlimited flag only takes effect while the date part of UnlimitedLicensesExpire is after
    ''' today; each licence check below tests both fields.
    ''' </summary>
    Public HasUnlimitedLicense As Boolean
    Public UnlimitedLicensesExpire As Date
    <Serializable()>
    Public Class SynchLicence
        Public AssemblyName As String = ""
        ''' <summary>
        ''' Nothing for a Date is Date.MinValue, which IsAllowedSynch treats as never expiring.
        ''' </summary>
        Public WhenExpires As Date = Nothing
        Public MaximumSynchs As Integer = 0
        Public CanCreateNewSynchs As Boolean = True

        ''' <summary>
        ''' A parameterless constructor lets serializers create instances.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(AssemblyName As String, WhenExpires As Date, MaximumSynchs As Integer, CanCreateNewSynchs As Boolean)
            Me.AssemblyName = AssemblyName
            Me.WhenExpires = WhenExpires
            Me.MaximumSynchs = MaximumSynchs
            Me.CanCreateNewSynchs = CanCreateNewSynchs
        End Sub
    End Class
    ''' <summary>
    ''' Excluded from XML. It is filled by LoadFromDisk from AllowedSynchs and extended by
    ''' MergeIntoMaster, and it holds SynchLicence items.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public SynchLicences As New ArrayList
    Public ExpiryDate As Date
    Public LicensedTo As String
    Public LicensedFrom As String
    ''' <summary>
    ''' Type full names; LoadFromDisk turns each one into a SynchLicence that shares this skin's
    ''' ExpiryDate, MaximumSynchs and CanCreateNewSynchs.
    ''' </summary>
    Public AllowedSynchs() As String
    Public MaximumSynchs As Integer
    Public ReadOnly Property SimpleMode() As Boolean
        Get
            Return MaximumSynchs = 1
        End Get
    End Property
    Public AboutHTML As String
    Public CanCreateNewSynchs As Boolean
    Public LogoFileNameOnSydaRaWebsite As String
    Public AboutLogoFileNameOnSydaRaWebsite As String

    ''' <summary>
    ''' An active unlimited licence allows everything. Otherwise the first entry whose name matches
    ''' the type's FullName decides: allowed if WhenExpires is unset or later than now, refused if
    ''' past. No match gives False.
    ''' </summary>
    Public Function IsAllowedSynch(SynchType As Type) As Boolean
        If HasUnlimitedLicense AndAlso UnlimitedLicensesExpire.Date > Today.Date Then Return True
        For Each SL As SynchLicence In SynchLicences
            If SL.AssemblyName.ToLower = SynchType.FullName.ToLower Then
                If SL.WhenExpires = Nothing OrElse SL.WhenExpires > Date.Now Then
                    Return True
                Else
                    Return False
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' After the unlimited check, the first matching entry's CanCreateNewSynchs is returned without
    ''' looking at its expiry; no match gives False.
    ''' </summary>
    Public Function CanCreateSynch(SynchType As Type) As Boolean
        If HasUnlimitedLicense AndAlso UnlimitedLicensesExpire.Date > Today.Date Then Return True
        For Each SL As SynchLicence In SynchLicences
            If SL.AssemblyName.ToLower = SynchType.FullName.ToLower Then
                Return SL.CanCreateNewSynchs
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Folds the licences of every other .ski file in SkinDirectory into MasterSkin. Problems are
    ''' appended to ErrMsg as lines rather than thrown, so one bad file does not stop the rest.
    ''' </summary>
    Public Shared Sub MergeIntoMaster(ByRef MasterSkin As Skin, SkinDirectory As String, ByRef ErrMsg As String)
        If MasterSkin Is Nothing Then Return
        If MasterSkin.SynchLicences.Count = 0 Then
            'Give the master unlimited licenses if it's not there
            'otherwise, the first licence file found will hold an unlimited license to everything!
            MasterSkin.HasUnlimitedLicense = True
            MasterSkin.UnlimitedLicensesExpire = MasterSkin.ExpiryDate
        End If
        Dim DI As New System.IO.DirectoryInfo(SkinDirectory)
        ' With no directory, the master keeps any unlimited grant made just above.
        If Not DI.Exists Then Exit Sub
        For Each skiFile As IO.FileInfo In DI.GetFiles("*.ski")
            Dim ThisSkin As Skin = Nothing
            Dim SkinName As String = IO.Path.GetFileNameWithoutExtension(skiFile.Name)
            Try
                ' A load failure is only traced; ThisSkin stays Nothing and the file is skipped by
                ' the next check.
                ThisSkin = LoadFromDisk(skiFile.FullName)
            Catch ex As Exception
                Diagnostics.Trace.WriteLine("Skin '" & SkinName & "' could not be loaded (" & ex.Message & ")", "error")
            End Try
            Try
                ' Files whose ShortName equals the master's are skipped. A skin with an empty
                ' LicensedTo is accepted for any user.
                If Not ThisSkin Is Nothing AndAlso ThisSkin.ShortName <> MasterSkin.ShortName Then
                    If ThisSkin.LicensedTo <> "" AndAlso ThisSkin.LicensedTo <> MasterSkin.LicensedTo Then
                        ErrMsg &= "Skin '" & ThisSkin.ShortName & "' can not be merged as it is licensed to a different user '" & ThisSkin.LicensedTo & "'" & vbCrLf
                    Else
                        ' Only dates are compared, so a skin expiring today still merges.
                        If ThisSkin.ExpiryDate.Date < Today.Date Then
                            ErrMsg &= "Skin '" & ThisSkin.ShortName & "' can not be merged as it expired on " & ThisSkin.ExpiryDate.ToString("d MMMM yyyy") & vbCrLf
                        Else

                            '//Make sure the master skin has the licence for every skin in this skin, also make sure the latest dates have been picked
                            For Each skilic As Skin.SynchLicence In ThisSkin.SynchLicences
                                Dim Found As Boolean = False
                                ' For a matching type, the later expiry is kept, the counts are
                                ' added and CanCreateNewSynchs is ORed. For example, a master
                                ' entry of 5 synchs and an incoming entry of 3 give 8.
                                For Each skl As Skin.SynchLicence In MasterSkin.SynchLicences
                                    If skilic.AssemblyName.ToLower = skl.AssemblyName.ToLower Then
                                        If skilic.WhenExpires > skl.WhenExpires Then skl.WhenExpires = skilic.WhenExpires
                                        skl.MaximumSynchs += skilic.MaximumSynchs
                                        skl.CanCreateNewSynchs = skilic.CanCreateNewSynchs Or skl.CanCreateNewSynchs
                                        Found = True
                                        Exit For
                                    End If
                                Next
                                ' A new entry takes the incoming skin's ExpiryDate, MaximumSynchs
                                ' and CanCreateNewSynchs, not the values on the entry itself.
                                If Not Found Then MasterSkin.SynchLicences.Add(New Skin.SynchLicence(skilic.AssemblyName, ThisSkin.ExpiryDate, ThisSkin.MaximumSynchs, ThisSkin.CanCreateNewSynchs))
                            Next
                            If ThisSkin.SynchLicences.Count = 0 Then 'If the licence file containes **no** licences then it has an unlimited licence
                                MasterSkin.HasUnlimitedLicense = True
                                ' The unlimited expiry only moves when the incoming ExpiryDate is
                                ' later than the master's ExpiryDate.
                                If ThisSkin.ExpiryDate > MasterSkin.ExpiryDate Then MasterSkin.UnlimitedLicensesExpire = ThisSkin.ExpiryDate
                            End If
                            ' Branding that differs is reset to neutral values. Comparing LogoStr
                            ' and AboutLogoStr forces both images to be encoded.
                            If MasterSkin.AboutLogoStr <> ThisSkin.AboutLogoStr Then MasterSkin.AboutLogo = Nothing
                            If MasterSkin.LogoStr <> ThisSkin.LogoStr Then MasterSkin.Logo = Nothing
                            If MasterSkin.AboutHTML <> ThisSkin.AboutHTML Then MasterSkin.AboutHTML = ""
                            If MasterSkin.Contact <> ThisSkin.Contact Then MasterSkin.Contact = "www.vendor.example"
                            If MasterSkin.LicensedFrom <> ThisSkin.LicensedFrom Then MasterSkin.LicensedFrom = ""
                            ' Later files in the loop are compared at the ShortName check against
                            ' this new name.
                            If MasterSkin.ShortName <> ThisSkin.ShortName Then MasterSkin.ShortName = "Data Transport Agent"
                            ' Set on every successful merge, matching the 10000 that
                            ' GetMaximumSynchsForType returns for unlimited licences.
                            MasterSkin.MaximumSynchs = 10000
                            If MasterSkin.Title <> ThisSkin.Title Then MasterSkin.Title = "Data Transport Agent"
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrMsg = ErrMsg & "There was a problem merging '" & ThisSkin.ShortName & "': " & ex.Message & vbCrLf
            End Try
        Next
    End Sub
    ''' <summary>
    ''' An active unlimited licence returns 10000. Otherwise the first entry matching T.ToString
    ''' gives its MaximumSynchs, ignoring expiry; no match gives 0.
    ''' </summary>
    Public Function GetMaximumSynchsForType(T As Type) As Integer
        If HasUnlimitedLicense AndAlso UnlimitedLicensesExpire.Date > Today.Date Then Return 10000
        Dim S As String = T.ToString.ToLower
        For Each L As Skin.SynchLicence In SynchLicences
            If L.AssemblyName.ToLower = S Then
                Return L.MaximumSynchs
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Any entry expiring after today, or an active unlimited licence, makes the result False. An
    ''' empty list with no active unlimited licence gives True. Unlike IsAllowedSynch, an unset
    ''' WhenExpires counts as expired here.
    ''' </summary>
    Public Function AllSkinsHaveExpired() As Boolean
        If HasUnlimitedLicense AndAlso UnlimitedLicensesExpire.Date > Today.Date Then Return False
        For Each L As Skin.SynchLicence In SynchLicences
            If L.WhenExpires.Date > Today.Date Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Creates the directory if needed and appends .ski unless the name already ends with it, in
    ''' any case. The named file is tried first; with LoadDefaultOnError, a missing or unreadable
    ''' file falls back to the first .ski that GetFiles returns, and otherwise to Nothing.
    ''' </summary>
    Public Shared Function Load(SkinName As String, SkinDirectory As String, Optional LoadDefaultOnError As Boolean = True) As Skin
        Dim DI As New System.IO.DirectoryInfo(SkinDirectory)
        If Not DI.Exists Then DI.Create()
        Dim FilePath As String = System.IO.Path.Combine(DI.FullName, IIf(SkinName.ToLower.EndsWith(".ski"), SkinName, SkinName & ".ski"))
        Dim FI As System.IO.FileInfo = Nothing
        Try


            FI = New System.IO.FileInfo(FilePath)
        Catch ex As Exception
            ' FileInfo throws for a malformed path. When falling back, FI stays Nothing and the
            ' named-file step is passed over.
            If Not LoadDefaultOnError Then Throw New Exception("'" & FilePath & "' is not a valid filename format")
        End Try
        If FI IsNot Nothing AndAlso FI.Exists Then
            Try
                Dim SK As Skin = LoadFromDisk(FI.FullName)
                Return SK
            Catch ex As Exception
                Dim s As String = "Skin '" & SkinName & "' could not be loaded (" & ex.Message & ")"
                If LoadDefaultOnError Then
                    Diagnostics.Trace.WriteLine(s, "error")
                Else
                    Throw New Exception(s)
                End If
            End Try
        Else
            If Not LoadDefaultOnError Then Throw New Exception("There is no skin file at " & FI.FullName)
        End If


        'make sure the skin directory contains a default skin
        If DI.GetFiles("*.ski").Length > 0 Then
            Try
                Return LoadFromDisk(DI.GetFiles("*.ski")(0).FullName)
            Catch ex As Exception

            End Try
        End If
        Trace.WriteLine("You have no default skin. Please contact us for a free update", "error")
        Return Nothing
    End Function
    ''' <summary>
    ''' SynchLicences is excluded from XML, so after deserializing, each non-null AllowedSynchs name
    ''' is turned into a licence entry here. Every path that loads from disk goes through this step.
    ''' </summary>
    Private Shared Function LoadFromDisk(FileName As String) As Skin
        Dim skin As Skin = SydaRa.Objects.Serialization.LoadObjectFromDisk(GetType(Skin), FileName, "data")
        If Not skin Is Nothing Then
            If Not skin.AllowedSynchs Is Nothing AndAlso skin.AllowedSynchs.Length > 0 Then
                For Each S As String In skin.AllowedSynchs
                    If Not S Is Nothing Then
                        Dim SL As New SynchLicence(S, skin.ExpiryDate, skin.MaximumSynchs, skin.CanCreateNewSynchs)
                        skin.SynchLicences.Add(SL)
                    End If
                Next
            End If
        End If

        Return skin

    End Function
    ''' <summary>
    ''' Draws a 200x70 gradient logo with a border and the product name, then saves it as
    ''' Default.ski with the same "data" argument that LoadFromDisk reads with. A failed save is
    ''' traced and the skin is still returned.
    ''' </summary>
    Private Shared Function CreateDefaultSkin(SkinDirectory As String) As Skin
        Dim DI As New System.IO.DirectoryInfo(SkinDirectory)
        Dim PicRect As Rectangle
        Dim Bmp As Bitmap
        Dim G As Graphics
        Dim LinGradBrush As Drawing2D.LinearGradientBrush
        Dim Pen As Pen
        Dim TextBrush As SolidBrush

        Bmp = New Bitmap(200, 70)
        PicRect = New Rectangle(0, 0, Bmp.Width, Bmp.Height)
        G = Graphics.FromImage(Bmp)

        TextBrush = New SolidBrush(Color.Black)
        Pen = New Pen(Color.Gainsboro, 3)
        LinGradBrush = New Drawing2D.LinearGradientBrush(PicRect, Color.White, Color.Gainsboro, Drawing2D.LinearGradientMode.ForwardDiagonal)

        Try
            G.FillRectangle(LinGradBrush, PicRect)
            G.DrawRectangle(Pen, PicRect)


            G.DrawString("Data Transport Agent", New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Pixel), TextBrush, 15, 15)
        Finally
            Pen.Dispose()
            LinGradBrush.Dispose()
            TextBrush.Dispose()
            G.Dispose()
        End Try

        Dim Result As New Skin
        Result.Logo = Bmp
        Result.Title = "Data Transport Agent"
        Try
            SydaRa.Objects.Serialization.SaveObjectToDisk(Result, System.IO.Path.Combine(DI.FullName, "Default.ski"), "data")
        Catch ex As Exception
            Diagnostics.Trace.WriteLine("The default skin could not be saved (" & ex.ToString & ")", "error")
        End Try
        Return Result
    End Function

End Class
