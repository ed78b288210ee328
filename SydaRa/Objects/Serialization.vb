Imports System.Xml
Imports System.Xml.Serialization

Namespace SydaRa.Objects
    ''' <summary>
    ''' Objects on disk: the XmlSerializer output of an object inside a root element (such as &lt;data&gt;).
    ''' </summary>
    Public Class Serialization

        ''' <summary>
        ''' Builds a document with an XML declaration and one root element named RootName, whose
        ''' only child is the serialized Obj. The parent folder of the full path is created first
        ''' because Save does not create folders.
        ''' </summary>
        Public Shared Sub SaveObjectToDisk(Obj As Object, Path As String, RootName As String)
            Dim Doc As New XmlDocument
            Doc.AppendChild(Doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
            Dim Root As XmlElement = Doc.CreateElement(RootName)
            Doc.AppendChild(Root)
            Root.AppendChild(Doc.ImportNode(Serialize(Obj), True))
            Dim Folder As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Path))
            If Not System.IO.Directory.Exists(Folder) Then System.IO.Directory.CreateDirectory(Folder)
            Doc.Save(Path)
        End Sub

        ''' <summary>
        ''' This reverses SaveObjectToDisk. The root name must match RootName exactly, with case, or
        ''' the method throws. Only the first element child is deserialized, so comments and
        ''' whitespace before it are skipped. A root with no element child gives Nothing.
        ''' </summary>
        Public Shared Function LoadObjectFromDisk(T As Type, Path As String, RootName As String) As Object
            Dim Xml As String = System.IO.File.ReadAllText(Path)
            ' Text whose first non-blank character is not "<" is passed through
            ' Encryption.ASCII().Decrypt before it is parsed.
            If Not Xml.TrimStart().StartsWith("<") Then Xml = New Encryption.ASCII().Decrypt(Xml)
            Dim Doc As New XmlDocument
            Doc.LoadXml(Xml)
            Dim Root As XmlElement = Doc.DocumentElement
            If Root.Name <> RootName Then Throw New Exception("'" & Path & "' has no <" & RootName & "> element")
            For Each N As XmlNode In Root.ChildNodes
                If TypeOf N Is XmlElement Then
                    Using R As New XmlNodeReader(N)
                        Return New XmlSerializer(T).Deserialize(R)
                    End Using
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The serializer writes into an empty document, so its top element becomes
        ''' DocumentElement. The Using block closes the writer before DocumentElement is read, so
        ''' the element is complete. The element belongs to this separate document, which is why
        ''' SaveObjectToDisk imports it. Obj must not be Nothing, since GetType is called on it.
        ''' </summary>
        Public Shared Function Serialize(Obj As Object) As XmlElement
            Dim Doc As New XmlDocument
            Using W As XmlWriter = Doc.CreateNavigator().AppendChild()
                Call New XmlSerializer(Obj.GetType).Serialize(W, Obj)
            End Using
            Return Doc.DocumentElement
        End Function

        ''' <summary>
        ''' An empty string stands for no image, and StringToBitmap turns it back into Nothing. Any
        ''' image is stored as PNG bytes in Base64.
        ''' </summary>
        Public Shared Function BitmapToString(Img As Drawing.Image) As String
            If Img Is Nothing Then Return ""
            Using M As New System.IO.MemoryStream
                Img.Save(M, Drawing.Imaging.ImageFormat.Png)
                Return Convert.ToBase64String(M.ToArray)
            End Using
        End Function

        Public Shared Function StringToBitmap(Value As String) As Drawing.Image
            If String.IsNullOrEmpty(Value) Then Return Nothing
            ' The stream is not disposed because a Bitmap built from a stream reads from it for
            ' the Bitmap's whole life.
            Return New Drawing.Bitmap(New System.IO.MemoryStream(Convert.FromBase64String(Value)))
        End Function
    End Class

    Public Class MemoryManagement
        ''' <summary>
        ''' Returns freed memory to the system. Only the garbage collector is used, so no Windows DLL is called.
        ''' </summary>
        Public Shared Sub FlushMemory()
            ' Collect queues finalizers, which run on their own thread. The wait ensures they have
            ' finished before the method returns.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Sub
    End Class
End Namespace
