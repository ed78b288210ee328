Imports System
Imports System.IO
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' Stores a single regular expression, that when executed against a filename
''' can match the classification, payorcompany, sheet, month, year, extra.
''' Can also format a new string that can standardize the file name.
''' </summary>
<Serializable()> Public Class RegexLibraryItem

    ''' <summary>
    ''' Different types of regular expresions are used for different external systems.
    ''' </summary>
    Public Enum RegexTypes As Integer
        FileNameRecognition = 0
        TextParsingAndReplacement = 1
    End Enum

#Region " Declarations "

    Private _Expression As String = ""
    Private _Replacement As String = ""
    Private _Description As String = ""
    Private _RegexType As RegexTypes = RegexTypes.FileNameRecognition
    Private OriginalFileName As String = ""

#End Region

#Region " Properties "

    ''' <summary>
    ''' Contains the regular expression used to match and parse a filename  - like thie. A look behind expression matches to therest of hte name.
    ''' Each parameter in section brackets correlates to classification, payorcompany, sheet, month, year, extra
    ''' </summary>
    Public Property Expression() As String
        Get
            Return _Expression
        End Get
        Set(ByVal Value As String)
            _Expression = Value
        End Set
    End Property

    ''' <summary>
    ''' contains the replacement phrase  - such as $1_$2_$3_$4_$5 - which is applied against the Matching expression.
    ''' </summary>
    Public Property Replacement() As String
        Get
            Return _Replacement
        End Get
        Set(ByVal Value As String)
            _Replacement = Value
        End Set
    End Property

    ''' <summary>
    ''' Contains a human readable description of the regular expression item
    ''' </summary>
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    ''' <summary>
    ''' Identifies the different types of regular expression tokens that can be used in the system.
    ''' </summary>
    Public Property RegexType() As RegexTypes
        Get
            Return _RegexType
        End Get
        Set(ByVal Value As RegexTypes)
            _RegexType = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the filename that should be used to store this regex object
    ''' </summary>
    Public ReadOnly Property FileName() As String
        Get
            If Description = "" Then Return ""
            ' Trailing dots are trimmed before the extension is added, so "Monthly." becomes
            ' "Monthly.rex".
            Dim Name As String = Description.TrimEnd("."c)
            For Each InvalidChar As Char In IO.Path.GetInvalidFileNameChars()
                Name = Name.Replace(InvalidChar, "_"c)
            Next
            Return Name & ".rex"
        End Get
    End Property

    ''' <summary>
    ''' Returns the directory used to store instances of this object
    ''' </summary>
    Private Shared ReadOnly Property StoragePathOnDisk() As IO.DirectoryInfo
        Get
            Dim MyDirectory As New IO.DirectoryInfo(IO.Path.GetDirectoryName(Application.ExecutablePath))
            ' The library folder sits beside the executable's folder, not inside it. An
            ' executable in X\bin stores its items in X\Regex.
            MyDirectory = MyDirectory.Parent

            MyDirectory = New IO.DirectoryInfo(IO.Path.Combine(MyDirectory.FullName, "Regex"))
            ' Reading this property creates the folder if it is missing, so every caller may
            ' create it as a side effect.
            If Not MyDirectory.Exists Then MyDirectory.Create()
            Return MyDirectory
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Deletes this instance from the disk
    ''' </summary>
    Public Sub DeleteFromDisk()
        ' An item that was never saved or loaded has no file, so there is nothing to delete.
        If OriginalFileName = "" Then Exit Sub

        Dim Path As String = IO.Path.Combine(StoragePathOnDisk.FullName, OriginalFileName)
        IO.File.Delete(Path)
    End Sub

    ''' <summary>
    ''' Saves this regular expression item to disk
    ''' </summary>
    Public Sub SaveToDisk()
        ' A changed Description means a new file name, so the file under the old name is
        ' deleted first. This must run before OriginalFileName is updated below, or the old
        ' file would be left behind as a second copy.
        If OriginalFileName <> FileName Then DeleteFromDisk()

        Dim Path As String = IO.Path.Combine(StoragePathOnDisk.FullName, FileName)
        SydaRa.Objects.Serialization.SaveObjectToDisk(Me, Path, "data")
        ' The next save or delete acts on the file just written.
        OriginalFileName = FileName
    End Sub

    Public Class RegexLibraryItemComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' Sorts by Description with a culture-sensitive comparison. Any element that is
            ' not a RegexLibraryItem makes the cast throw.
            Return String.Compare(CType(x, RegexLibraryItem).Description, CType(y, RegexLibraryItem).Description)
        End Function
    End Class

    ''' <summary>
    ''' Loads up the regular expression library from disk
    ''' </summary>
    Public Shared Function LoadRegExLibraryFromDisk(ByVal RestrictTo As RegexTypes) As ArrayList
        Dim Result As New ArrayList
        ' Every file in the folder is tried, not only .rex files. A file that fails to load is
        ' written to Trace and skipped, so one bad file does not stop the rest.
        For Each MyFile As IO.FileInfo In StoragePathOnDisk.GetFiles
            Try
                Dim RegExItem As RegexLibraryItem = CType(SydaRa.Objects.Serialization.LoadObjectFromDisk(GetType(RegexLibraryItem), MyFile.FullName, "data"), RegexLibraryItem)
                ' Items of other types are left out of the result but stay on disk.
                If RegExItem.RegexType = RestrictTo Then
                    ' Records the current file name so that a later save or delete targets
                    ' this item's file.
                    RegExItem.OriginalFileName = MyFile.Name
                    Result.Add(RegExItem)
                End If
            Catch ex As Exception
                Trace.WriteLine("The regular expression item at " & MyFile.Name & " could not be loaded (" & ex.Message & ")", "error")
            End Try
        Next

        Dim Comparer As New RegexLibraryItemComparer()
        Result.Sort(Comparer)

        Return Result
    End Function

#End Region

End Class
