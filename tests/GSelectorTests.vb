' GSelector as a host form's designer code joins it, against the sample table of db/setup.sh.
Public Class GSelectorTests
    Private Const SampleSql As String = "SELECT code, descr FROM codes"

    Shared Sub New()
        Login("gxpass")
    End Sub

    Private Shared Sub Login(ByVal password As String)
        Dim global_ As New GBasic.GBGlobal
        global_.GB._UserName = "gxuser"
        global_.GB._Password = password
    End Sub

    Private Shared Function NewSelector(Optional ByVal sql As String = SampleSql) As GSelector
        Dim selector As New GSelector
        selector.BeginInit()
        selector.DSN = "gxselector"
        selector.SQL = sql
        selector.CodeField = "code"
        selector.LabelField = "descr"
        selector.EndInit()
        Return selector
    End Function

    Private Shared Function CodeBox(ByVal selector As GSelector) As TextBox
        Return CType(selector.Controls("mskCode"), TextBox)
    End Function

    <Fact>
    Public Sub Job1_ReadsCodesAndDescriptionsOverOdbc()
        Dim selector = NewSelector()
        CodeBox(selector).Text = "B02"
        Assert.Equal("Bananas", selector.Label)
        CodeBox(selector).Text = "A01"
        Assert.Equal("Apples", selector.Label)
    End Sub
End Class
