' The library's example: a host form with one GSelector on it, joined as a designer's
' InitializeComponent does, on the sample table of db/setup.sh. The command line gives the user
' name and password, as a host's login would. Each event of the control prints one line.
Public Class ExampleForm
    Inherits Form
    Friend WithEvents Selector As GSelector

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
    End Sub

    Private Sub Report(ByVal eventName As String)
        Console.WriteLine(eventName & ": Code=" & Selector.Code & " Label=" & Selector.Label)
    End Sub

    Private Sub Selector_Change(ByVal sender As Object, ByVal e As EventArgs) Handles Selector.Change
        Report("Change")
    End Sub

    Private Sub Selector_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Selector.ButtonClick
        Report("ButtonClick")
    End Sub

    Private Sub Selector_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Selector.Click
        Report("Click")
    End Sub

    Private Sub Selector_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles Selector.DblClick
        Report("DblClick")
    End Sub

    Public Shared Sub Main(ByVal args() As String)
        Dim global_ As New GBasic.GBGlobal
        global_.GB._UserName = args(0)
        global_.GB._Password = args(1)
        Application.Run(New ExampleForm)
    End Sub
End Class
