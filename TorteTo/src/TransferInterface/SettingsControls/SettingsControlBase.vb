' Base for the transport settings panels. Both methods throw, so each subclass must override
' BindData and Save.
Imports SydaRa

Namespace TransferInterface.SettingsControls
    Public Class SettingsControlBase
        Inherits UserControl

        Public Overridable Sub BindData(ByVal Synch As SynchronizeBase)
            Throw New Exception("Please override SettingsControlBase.BindData()")
        End Sub
        Public Overridable Sub Save(ByRef Synch As SynchronizeBase)
            Throw New Exception("Please override SettingsControlBase.Save()")
        End Sub
    End Class
End Namespace
