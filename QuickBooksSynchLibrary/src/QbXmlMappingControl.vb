''' <summary>
''' Shows one mapping as a row with its name and Edit and Delete buttons. It does no editing itself;
''' instead it raises EditMapping or DeleteMapping with its mapping so the hosting form can act.
''' </summary>
Public Class QbXmlMappingControl

   Public Sub New(ByVal Mapping As QbXmlMapping)
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call
      Me.Mapping = Mapping
      ' Data binding keeps the label following the mapping's Name property instead of copying it
      ' once.
      LblTable.DataBindings.Add(New System.Windows.Forms.Binding("Text", Mapping, "Name"))
   End Sub

   Private Mapping As QbXmlMapping

   Public Event EditMapping(ByVal Mapping As QbXmlMapping)
   Public Event DeleteMapping(ByVal Mapping As QbXmlMapping)

   Private Sub BtnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEdit.Click
      RaiseEvent EditMapping(Mapping)
   End Sub

   Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
      RaiseEvent DeleteMapping(Mapping)
   End Sub

   Private Sub QbXmlMappingControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
      Try
         ' Fills the client area with a vertical WhiteSmoke-to-Gainsboro gradient, and Using
         ' disposes the brush after each paint.
         Using gb As System.Drawing.Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Gainsboro, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(gb, Me.ClientRectangle)
         End Using
      Catch Ex As Exception
         'can get called when the form is closing
      End Try
   End Sub
End Class
