' User control that shows one DBMapping as a row with its table name, Edit and Delete buttons and
' a grey gradient background. It never changes the mapping itself. Each button click raises
' EditMapping or DeleteMapping carrying the mapping given to the constructor, leaving the work to
' whoever handles the events.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace synchronizeDatabase
    Public Class DBMappingControl

        Public Event EditMapping(ByVal Mapping As DBMapping)
        Public Event DeleteMapping(ByVal Mapping As DBMapping)

        ''' <summary>
        ''' Mapping given at construction; it is both the binding source for the label and the event
        ''' payload.
        ''' </summary>
        Private Mapping As DBMapping

        Public Sub New(ByVal Mapping As DBMapping)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.Mapping = Mapping

            ' Binds the label's Text to the mapping's table name property.
            LblTable.DataBindings.Add(New Binding("Text", Mapping, "Tablename"))
        End Sub

        Private Sub BtnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                            Handles BtnEdit.Click
            RaiseEvent EditMapping(Mapping)
        End Sub

        Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                            Handles BtnDelete.Click
            RaiseEvent DeleteMapping(Mapping)
        End Sub

        Private Sub DBMappingControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

            Dim lgb As LinearGradientBrush

            Try
                ' The brush spans the whole client area, fading vertically from WhiteSmoke to
                ' Gainsboro.
                lgb = New LinearGradientBrush(ClientRectangle, Color.WhiteSmoke, Color.Gainsboro, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(lgb, ClientRectangle)
            Catch ex As Exception
            Finally
                ' Disposes the brush whenever it was created, even if filling failed.
                If lgb Is Nothing = False Then lgb.Dispose()
            End Try

        End Sub

    End Class


End Namespace
