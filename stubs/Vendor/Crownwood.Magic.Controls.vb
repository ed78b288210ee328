' Stand-in for the Crownwood "Magic" tab controls (namespace Crownwood.Magic.Controls), which no
' package registry serves. Thin subclasses of the Windows Forms TabControl and TabPage with the
' members that the settings designers and SettingsForm set.
Namespace Crownwood.Magic.Controls

    Public Class TabControl
        Inherits System.Windows.Forms.TabControl

        ''' <summary>When the row of tabs is shown. The Windows Forms tabs always show.</summary>
        Public Enum HideTabsModes
            ShowAlways
        End Enum

        Public Property HideTabsMode As HideTabsModes = HideTabsModes.ShowAlways

        ''' <summary>True puts the tabs above the pages, False below them.</summary>
        Public Property PositionTop() As Boolean
            Get
                Return Alignment = System.Windows.Forms.TabAlignment.Top
            End Get
            Set(ByVal Value As Boolean)
                Alignment = If(Value, System.Windows.Forms.TabAlignment.Top, System.Windows.Forms.TabAlignment.Bottom)
            End Set
        End Property

        ''' <summary>Entering a tab control that has no pages yet does nothing (there is no page to select).</summary>
        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            If TabCount > 0 Then MyBase.OnEnter(e)
        End Sub
    End Class

    Public Class TabPage
        Inherits System.Windows.Forms.TabPage

        ''' <summary>The text on the page's tab.</summary>
        Public Property Title() As String
            Get
                Return Text
            End Get
            Set(ByVal Value As String)
                Text = Value
            End Set
        End Property

        ''' <summary>Whether this is the page shown by its tab control; setting True shows it.</summary>
        Public Property Selected() As Boolean
            Get
                Dim Owner As System.Windows.Forms.TabControl = TryCast(Parent, System.Windows.Forms.TabControl)
                Return Owner IsNot Nothing AndAlso Owner.SelectedTab Is Me
            End Get
            Set(ByVal Value As Boolean)
                Dim Owner As System.Windows.Forms.TabControl = TryCast(Parent, System.Windows.Forms.TabControl)
                If Value AndAlso Owner IsNot Nothing Then Owner.SelectedTab = Me
            End Set
        End Property
    End Class

End Namespace
