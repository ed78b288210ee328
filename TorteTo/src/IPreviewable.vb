''' <summary>
''' Implemented by objects that can display a preview of themselves.
''' </summary>
Public Interface IPreviewable
    Sub ShowPreview()
End Interface
