Imports System.Xml

Namespace SydaRa.Forms
    ''' <summary>
    ''' Settings of the local user, one value a key, kept in an XML file under the user's local
    ''' application data: &lt;LocalApplicationData&gt;\&lt;ProductName&gt;\&lt;class name&gt;.xml. A derived class
    ''' (such as LocalSettings) names its keys with an Enum. Each SetSetting saves the file at once.
    ''' </summary>
    Public Class Settings

        Private ReadOnly Values As New Hashtable
        Private ReadOnly FileName As String

        Public Sub New()
            Dim Folder As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Application.ProductName)
            FileName = System.IO.Path.Combine(Folder, Me.GetType().Name & ".xml")
            If Not System.IO.File.Exists(FileName) Then Exit Sub
            Try
                Dim Doc As New XmlDocument
                Doc.Load(FileName)
                For Each N As XmlElement In Doc.DocumentElement.SelectNodes("setting")
                    Values(N.GetAttribute("key")) = N.InnerText
                Next
            Catch ex As Exception
                ' An unreadable file leaves every setting at its default; the next SetSetting rewrites it.
                System.Diagnostics.Trace.WriteLine("The settings in '" & FileName & "' could not be read: " & ex.Message, "info")
            End Try
        End Sub

        Public Function GetSetting(Key As Object, DefaultValue As String) As String
            SyncLock Values
                If Values.ContainsKey(Key.ToString) Then Return CStr(Values(Key.ToString))
            End SyncLock
            Return DefaultValue
        End Function

        Public Sub SetSetting(Key As Object, Value As String)
            SyncLock Values
                Values(Key.ToString) = Value
                Dim Doc As New XmlDocument
                Doc.AppendChild(Doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
                Dim Root As XmlElement = Doc.CreateElement("settings")
                Doc.AppendChild(Root)
                For Each Entry As DictionaryEntry In Values
                    Dim N As XmlElement = Doc.CreateElement("setting")
                    N.SetAttribute("key", CStr(Entry.Key))
                    N.InnerText = CStr(Entry.Value)
                    Root.AppendChild(N)
                Next
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(FileName))
                Doc.Save(FileName)
            End SyncLock
        End Sub

    End Class
End Namespace
