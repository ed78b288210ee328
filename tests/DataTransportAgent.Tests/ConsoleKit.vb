Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Helpers for the tests of part 006 that drive its forms: pumping messages while waiting,
''' reaching the designer's Friend controls, and answering the modal dialogs (message boxes,
''' input boxes, the program's own dialogs) that a click opens.
''' </summary>
Friend Module ConsoleKit

    ''' <summary>Pumps messages until Done is true; False when the time ran out.</summary>
    Public Function WaitFor(ByVal Done As Func(Of Boolean), Optional ByVal Seconds As Integer = 30) As Boolean
        Dim Until As Date = Date.Now.AddSeconds(Seconds)
        Do Until Done()
            If Date.Now > Until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>A Friend or Private member (a WithEvents control or a field) of a form.</summary>
    Public Function Member(Of T)(ByVal Owner As Object, ByVal Name As String) As T
        Dim Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim Tp As Type = Owner.GetType
        Do While Tp IsNot Nothing
            Dim P As PropertyInfo = Tp.GetProperty(Name, Flags Or BindingFlags.DeclaredOnly)
            If P IsNot Nothing Then Return DirectCast(P.GetValue(Owner, Nothing), T)
            Dim F As FieldInfo = Tp.GetField(Name, Flags Or BindingFlags.DeclaredOnly)
            If F IsNot Nothing Then Return DirectCast(F.GetValue(Owner), T)
            Tp = Tp.BaseType
        Loop
        Throw New ArgumentException("No member " & Name)
    End Function

    ''' <summary>Clicks a menu item or a button (a button also when hidden, as the program calls it).</summary>
    Public Sub Click(ByVal Owner As Object, ByVal Name As String)
        Dim M As Object = Member(Of Object)(Owner, Name)
        If TypeOf M Is MenuItem Then
            DirectCast(M, MenuItem).PerformClick()
        Else
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(M, {EventArgs.Empty})
        End If
    End Sub

    ''' <summary>
    ''' Runs Act while a timer hands each modal dialog it opens, in order, to the next handler
    ''' (a dialog left over is closed, and after a minute every dialog still open is closed).
    ''' Returns "caption|text" of each dialog seen.
    ''' </summary>
    Public Function WithDialogs(ByVal Act As Action, ByVal ParamArray Handlers As Action(Of Form)()) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Handled As New List(Of Form)
        Dim Index As Integer = 0
        Dim Tmr As New Timer With {.Interval = 100}
        Dim GiveUp As Date = Date.Now.AddMinutes(1)
        AddHandler Tmr.Tick, Sub()
                                 If Date.Now > GiveUp Then
                                     For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(X) X.Modal).ToList()
                                         F.Close()
                                     Next
                                 End If
                                 For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If F.Modal AndAlso F.Visible AndAlso Not Handled.Contains(F) Then
                                         Handled.Add(F)
                                         Seen.Add(F.Text & "|" & BoxText(F))
                                         Index += 1
                                         ' Posted, so that the tick ends first: Mono fires no tick while one runs,
                                         ' and a handler may open a dialog of its own.
                                         Dim Handler As Action(Of Form) = If(Index <= Handlers.Length, Handlers(Index - 1), Sub(D) D.Close())
                                         F.BeginInvoke(New Action(Sub() Handler(F)))
                                         Exit For
                                     End If
                                 Next
                             End Sub
        Tmr.Start()
        Try
            Act()
            WaitFor(Function() Index >= Handlers.Length, 10)
        Finally
            Tmr.Dispose()
        End Try
        Return Seen
    End Function

    ''' <summary>The message of a message box (Mono's MessageBoxForm keeps it in a field).</summary>
    Private Function BoxText(ByVal F As Form) As String
        Dim Fld As FieldInfo = F.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If Fld Is Nothing Then Return ""
        Return CStr(Fld.GetValue(F))
    End Function

    Public Function Answer(ByVal Result As DialogResult) As Action(Of Form)
        Return Sub(F) F.DialogResult = Result
    End Function

    ''' <summary>Types Text into an input box and presses OK.</summary>
    Public Function TypeIn(ByVal Text As String) As Action(Of Form)
        Return Sub(F)
                   F.Controls.OfType(Of TextBox).First.Text = Text
                   F.DialogResult = DialogResult.OK
               End Sub
    End Function

    ''' <summary>Collects what is traced while a test runs.</summary>
    Public Class TraceLines
        Inherits Diagnostics.TraceListener
        Public ReadOnly Lines As New List(Of String)
        Public Overrides Sub Write(ByVal message As String)
            SyncLock Lines
                Lines.Add(message)
            End SyncLock
        End Sub
        Public Overrides Sub WriteLine(ByVal message As String)
            Write(message)
        End Sub
        Public Function Has(ByVal Text As String) As Boolean
            SyncLock Lines
                Return Lines.Any(Function(L) L IsNot Nothing AndAlso L.Contains(Text))
            End SyncLock
        End Function
    End Class

End Module
