Partial Public Class SettingsControlBase
    Inherits System.Windows.Forms.UserControl

    Private _SynchToEdit As SynchronizeBase

    'SynchToEdit
    'This is the synchronization object that will be edited
    Public Property SynchToEdit() As SynchronizeBase
        Get
            Return _SynchToEdit
        End Get
        Set(ByVal Value As SynchronizeBase)
            _SynchToEdit = Value
        End Set
    End Property

    'Save
    'This function will save changes to the control,
    'if any are made
    Public Overridable Sub Save()
        ' Subclasses must override Save. Calling the base version always throws.
        Throw New Exception("Please override the Save function of your Settings control")
    End Sub
End Class
