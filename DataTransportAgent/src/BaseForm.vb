Option Strict On
Option Explicit On
Option Compare Binary
Imports SydaRa.Forms
''' <summary>
''' Common base for the agent's forms, giving them the same Tahoma font and icon.
''' </summary>
Public Class BaseForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
