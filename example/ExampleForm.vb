' The library's example: a host form with one GSelector on it, joined as a designer's
' InitializeComponent does, on the sample table of db/setup.sh. The command line gives the user
' name and password, as a host's login would. Each event of the control prints one line.
Public Class ExampleForm
    Inherits Form
    Friend Selector As GSelector

    Public Sub New()
        Selector = New GSelector
        Selector.BeginInit()
        SuspendLayout()
        Selector.Location = New Point(12, 12)
        Selector.Size = New Size(308, 22)
        Selector.DSN = "gxselector"
        Selector.SQL = "SELECT code, descr FROM codes"
        Selector.CodeField = "code"
        Selector.LabelField = "descr"
        ClientSize = New Size(332, 46)
        Controls.Add(Selector)
        Text = "GXSelector example"
        Selector.EndInit()
        ResumeLayout(False)
        AddHandler Selector.Change, Sub(sender, e) Report("Change")
        AddHandler Selector.ButtonClick, Sub(sender, e) Report("ButtonClick")
        AddHandler Selector.Click, Sub(sender, e) Report("Click")
        AddHandler Selector.DblClick, Sub(sender, e) Report("DblClick")
    End Sub

    Private Sub Report(ByVal eventName As String)
        Console.WriteLine(eventName & ": Code=" & Selector.Code & " Label=" & Selector.Label)
    End Sub

    Public Shared Sub Main(ByVal args() As String)
        Dim global_ As New GBasic.GBGlobal
        global_.GB._UserName = args(0)
        global_.GB._Password = args(1)
        Application.Run(New ExampleForm)
    End Sub
End Class
