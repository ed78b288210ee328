' Reads and writes Windows shell file associations under HKEY_CLASSES_ROOT. An extension key's
' default value names a file type key, and that key holds the description, the Shell subkey with
' one subkey per verb and its Command, the default verb and DefaultIcon. An instance is built
' around a FileType name, then SetExtension links an extension to it and the other methods fill in
' the type key. GetFileTypeByExtension reads the link back from an extension.
Imports Microsoft.Win32
Imports SydaRa

Namespace Win32
Public Class FileAssociation

  Public FileType As String = ""
  Public Extension As String = ""

  ''' <summary>
  ''' Leaves FileType empty; used when filling an instance from the registry.
  ''' </summary>
  Public Sub New()
  End Sub

  Public Sub New(ByVal FileType As String)
    If FileType = "" Then Throw New Exception("No file type specified")
    Me.FileType = FileType
  End Sub

  ''' <summary>
  ''' A bare "txt" is looked up as ".txt"; Nothing means no key exists for that extension.
  ''' </summary>
  Public Shared Function GetFileTypeByExtension(ByVal Extension As String) As FileAssociation
    If Not Extension.StartsWith(".") Then
      Extension = "." & Extension
    End If
    Dim key As RegistryKey
    key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(Extension)
    If Not key Is Nothing Then
      Dim fa As New FileAssociation()
      fa.FileType = SydaRa.Conversion.ToText(key.GetValue(""))
      fa.Extension = Extension
      Return fa
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Opens the subkey writable or creates it, so chained calls build paths such as
  ''' FileType\Shell\Verb\Command one level at a time.
  ''' </summary>
  Private Function GetSubKey(ByVal Parent As RegistryKey, ByVal SubKeyName As String) As RegistryKey
    Dim key As RegistryKey = Parent.OpenSubKey(SubKeyName, True)
    If key Is Nothing Then
      key = Parent.CreateSubKey(SubKeyName)
    End If
    Return key
  End Function

  Public Sub SetExtension(ByVal Extension As String)
    If Not Extension.StartsWith(".") Then
      Extension = "." & Extension
    End If
    Me.Extension = Extension
    ' Any existing extension key causes the exception, even one that already points at this
    ' FileType.
    If GetFileTypeByExtension(Extension) Is Nothing Then
      Dim key As RegistryKey
      key = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(Extension)
      key.SetValue("", FileType)
    Else
      Throw New Exception("An extension has already been set for this file type")
    End If
  End Sub

  Public Sub SetDescription(ByVal Description As String)
    Dim key As RegistryKey
    ' CreateSubKey opens the key if it already exists, so this replaces an earlier description.
    key = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(FileType)
    key.SetValue("", Description)
  End Sub

  Public Sub AddAction(ByVal Verb As String, ByVal ActionDescription As String)
    Dim key As RegistryKey
    key = GetSubKey(Microsoft.Win32.Registry.ClassesRoot, FileType)
    key = GetSubKey(key, "Shell")
    key = GetSubKey(key, Verb)
    key.SetValue("", ActionDescription)
  End Sub

  ''' <summary>
  ''' Name, when given, becomes the verb's display text; the command line is the default value of
  ''' its Command subkey.
  ''' </summary>
  Public Sub SetExtensionCommandLine(ByVal Verb As String, ByVal CommandLine As String, Optional ByVal Name As String = "")
    Dim key As RegistryKey
    key = GetSubKey(Microsoft.Win32.Registry.ClassesRoot, FileType)
    key = GetSubKey(key, "Shell")
    key = GetSubKey(key, Verb)
    If Name <> "" Then key.SetValue("", Name)
    key = GetSubKey(key, "Command")
    key.SetValue("", CommandLine)
  End Sub

  ''' <summary>
  ''' The Shell key's default value names the verb the shell uses by default.
  ''' </summary>
  Public Sub SetDefaultAction(ByVal Verb As String)
    Dim key As RegistryKey
    key = GetSubKey(Microsoft.Win32.Registry.ClassesRoot, FileType)
    key = GetSubKey(key, "Shell")
    key.SetValue("", Verb)
  End Sub

  Public Sub SetDefaultIcon(ByVal Icon As String)
    Dim key As RegistryKey
    ' The file type key must already exist, for example from SetDescription, or this key is
    ' Nothing and the next line fails.
    key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(FileType, True)
    ' The shell reads the icon from the default value of the DefaultIcon subkey.
    key = GetSubKey(key, "DefaultIcon")
    key.SetValue("", Icon)
  End Sub

End Class
End Namespace
