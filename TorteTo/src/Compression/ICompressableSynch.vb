' Settings contract for synchronisations that compress their output into an archive, optionally
' with a timestamped file name.
Namespace Compression
Public Interface ICompressableSynch


    Property CompressedFileName(Optional ByVal IncludeTimeStamp As Boolean = False) As String


    Property CompressionLevel() As Integer

    Property Compress() As Boolean

    Property AddTimeStampSuffix() As String

    Property CopyAllFilesIntoArchive() As Boolean
End Interface
End Namespace
