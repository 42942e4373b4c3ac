' GSelector as a host form's designer code joins it, against the sample table of db/setup.sh.
' The inner boxes and the button are reached through the control's Controls collection; typing
' is simulated by setting the code box's text.
Public Class GSelectorTests
    Private Const SampleSql As String = "SELECT code, descr FROM codes"

    ''' <summary>
    ''' The shared constructor runs before any test here and logs in through GBGlobal, whose GGBasic
    ''' is one shared object, so every selector reads this login unless a test changes it and puts
    ''' it back.
    ''' </summary>
    Shared Sub New()
        Login("gxpass")
    End Sub

    ''' <summary>
    ''' Each New GBGlobal reaches the same shared GGBasic, so writing through this throwaway
    ''' instance changes the login for every selector created afterwards.
    ''' </summary>
    Private Shared Sub Login(ByVal password As String)
        Dim global_ As New GBasic.GBGlobal
        global_.GB._UserName = "gxuser"
        global_.GB._Password = password
    End Sub

    ' A GSelector with its properties set as a designer sets them, before EndInit.
    Private Shared Function Unfinished(Optional ByVal sql As String = SampleSql) As GSelector
        ' The selector is returned before EndInit, so tests can check that typing or setting Code
        ' does nothing (no Change, no lookup) until initialization ends.
        Dim selector As New GSelector
        selector.BeginInit()
        selector.DSN = "gxselector"
        selector.SQL = sql
        selector.CodeField = "code"
        selector.LabelField = "descr"
        Return selector
    End Function

    Private Shared Function NewSelector(Optional ByVal sql As String = SampleSql) As GSelector
        Dim selector = Unfinished(sql)
        selector.EndInit()
        Return selector
    End Function

    ''' <summary>
    ''' Controls(name) finds a child by its Name and gives Nothing when no part has that name, so a
    ''' wrong name fails at the first member access.
    ''' </summary>
    Private Shared Function Part(ByVal selector As GSelector, ByVal name As String) As Control
        Return selector.Controls(name)
    End Function

    ''' <summary>
    ''' Setting Text directly raises the box's TextChanged but no key events, so any edit mask's
    ''' KeyPress filtering is not applied here.
    ''' </summary>
    Private Shared Sub Type(ByVal selector As GSelector, ByVal text As String)
        Part(selector, "mskCode").Text = text
    End Sub

    ' Raises a part's own event (Click, DoubleClick, KeyPress) as a user's action would.
    Private Shared Sub Raise(ByVal part As Control, ByVal eventName As String, ByVal e As EventArgs)
        ' GetMethod finds the protected On<event> method declared on Control, and Invoke calls it
        ' virtually, so an override in the part's own class still runs.
        GetType(Control).GetMethod("On" & eventName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Invoke(part, New Object() {e})
    End Sub

    <Fact>
    Public Sub ReadsCodesAndDescriptionsOverOdbc()
        ' Each typed code is looked up again: B02 gives Bananas, then A01 gives Apples, and D04
        ' has no row, so the description empties while the code stays.
        Dim selector = NewSelector()
        Type(selector, "B02")
        Assert.Equal("Bananas", selector.Label)
        Type(selector, "A01")
        Assert.Equal("Apples", selector.Label)
        Type(selector, "D04")
        Assert.Equal("", selector.Label)
        Assert.Equal("D04", selector.Code)
        ' With a duplicate code the first row wins.
        Dim duplicates = NewSelector("SELECT 'X' AS code, descr FROM codes ORDER BY descr DESC NULLS LAST")
        Type(duplicates, "X")
        Assert.Equal("Cherries", duplicates.Label)
    End Sub

    <Fact>
    Public Sub FailedConnectionOrQueryKnowsNoCode()
        ' The login is shared, so Finally restores the right password even when an assertion
        ' fails; otherwise later tests would run with the wrong one.
        Try
            Login("wrong")
            Dim wrongPassword = NewSelector()
            Type(wrongPassword, "A01")
            Assert.Equal("", wrongPassword.Code)
        Finally
            Login("gxpass")
        End Try
        ' A query against a missing table fails like the connection did: no row, so Code stays
        ' empty.
        Dim badSql = NewSelector("SELECT code, descr FROM no_such_table")
        Type(badSql, "A01")
        Assert.Equal("", badSql.Code)
    End Sub

    <Fact>
    Public Sub TypingShowsDescriptionAndRaisesChange()
        ' Before EndInit, typing A01 raises no Change and fills no description.
        Dim selector = Unfinished()
        Dim changes = 0
        AddHandler selector.Change, Sub(sender, e) changes += 1
        Type(selector, "A01")
        Assert.Equal(0, changes)
        Assert.Equal("", selector.Label)
        selector.EndInit()
        Type(selector, "C03")
        Assert.Equal(1, changes)
        Assert.Equal("Cherries", selector.Label)
        Assert.Equal("C03", selector.Code)
        Type(selector, "Z99")
        Assert.Equal(2, changes)
        Assert.Equal("", selector.Label)
        Assert.Equal("", selector.Code)
    End Sub

    <Fact>
    Public Sub SettingCodeRaisesOneChangeAfterEndInit()
        Dim selector = Unfinished()
        Dim changes = 0
        AddHandler selector.Change, Sub(sender, e) changes += 1
        selector.Code = "A01"
        Assert.Equal(0, changes)
        selector.EndInit()
        selector.Code = "B02"
        Assert.Equal(1, changes)
        Assert.Equal("Bananas", selector.Label)
        Assert.Equal("B02", selector.Code)
        ' MaxLength 5 cuts ABCDEFG to ABCDE in the code box, and no row has that code, so the
        ' description empties.
        selector.MaxLength = 5
        selector.Code = "ABCDEFG"
        Assert.Equal("ABCDE", Part(selector, "mskCode").Text)
        Assert.Equal("", selector.Label)
        ' With the code box hidden only the description follows.
        selector.CodeVisible = False
        selector.Code = "C03"
        Assert.Equal("Cherries", selector.Label)
        Assert.Equal("ABCDE", Part(selector, "mskCode").Text)
        Assert.Equal(3, changes)
    End Sub

    <Fact>
    Public Sub ClosedOrIncompleteSourceLeavesDescription()
        ' Each action breaks one part of the source after A01 has been found. The next lookup must
        ' then keep the old description, Apples, and report no code.
        Dim closers As New List(Of Action(Of GSelector)) From {
            Sub(s) s.GConnectClose(), Sub(s) s.DSN = "", Sub(s) s.SQL = "",
            Sub(s) s.CodeField = "", Sub(s) s.LabelField = ""}
        For Each close In closers
            Dim selector = NewSelector()
            Type(selector, "A01")
            close(selector)
            Type(selector, "B02")
            Assert.Equal("Apples", selector.Label)
            Assert.Equal("", selector.Code)
        Next
    End Sub

    <Fact>
    Public Sub LaysOutPartsLeftToRight()
        Dim selector = NewSelector()
        Dim label = Part(selector, "txtLabel")
        Dim button = Part(selector, "Button")
        ' The control is 308 wide by default. The code box takes 73 and a 3-pixel gap separates it
        ' from the label, which is 198 wide. The button starts at 274. Hiding the code box gives
        ' its 73 to the label (0, 271); hiding the button stretches the label to 308 - 73 = 235;
        ' and at width 400 the label becomes 400 - 73 = 327.
        Assert.Equal(New Integer() {73, 198, 274}, {label.Left, label.Width, button.Left})
        selector.CodeVisible = False
        Assert.Equal(New Integer() {0, 271, 274}, {label.Left, label.Width, button.Left})
        selector.CodeVisible = True
        selector.ButtonVisible = False
        Assert.Equal(New Integer() {73, 235}, {label.Left, label.Width})
        selector.Width = 400
        Assert.Equal(327, label.Width)
        selector.Font = New Font("Courier New", 20)
        ' A larger font makes the whole control take the code box's new height.
        Assert.Equal(Part(selector, "mskCode").Height, selector.Height)
        Assert.True(selector.Height > 30)
    End Sub

    <Fact>
    Public Sub EnabledTakesButtonEnabledWithIt()
        Dim selector = NewSelector()
        Dim code = Part(selector, "mskCode")
        Dim label = Part(selector, "txtLabel")
        Dim button = Part(selector, "Button")
        selector.Enabled = False
        ' Disabling the control also clears ButtonEnabled. Setting ButtonEnabled while disabled
        ' must not enable the button; enabling the control brings it back, and the inner boxes
        ' take the control's BackColor again.
        Assert.False(code.Enabled Or label.Enabled Or button.Enabled Or selector.ButtonEnabled)
        Assert.Equal(SystemColors.Control, code.BackColor)
        Assert.Equal(SystemColors.Control, label.BackColor)
        selector.ButtonEnabled = True
        Assert.False(button.Enabled)
        selector.Enabled = True
        Assert.True(code.Enabled And label.Enabled And button.Enabled)
        Assert.Equal(selector.BackColor, code.BackColor)
        selector.ButtonEnabled = False
        Assert.False(button.Enabled)
        Assert.True(code.Enabled)
    End Sub

    <Fact>
    Public Sub PartsRaiseTheControlsEvents()
        Dim selector = NewSelector()
        Dim raised As New List(Of String)
        AddHandler selector.ButtonClick, Sub(sender, e) raised.Add("ButtonClick")
        AddHandler selector.Click, Sub(sender, e) raised.Add("Click")
        AddHandler selector.DblClick, Sub(sender, e) raised.Add("DblClick")
        ' The button raises only ButtonClick. The code box and the label each raise Click and
        ' DblClick, and they do so in the order the parts are clicked.
        Raise(Part(selector, "Button"), "Click", EventArgs.Empty)
        For Each name In {"mskCode", "txtLabel"}
            Raise(Part(selector, name), "Click", EventArgs.Empty)
            Raise(Part(selector, name), "DoubleClick", EventArgs.Empty)
        Next
        Assert.Equal({"ButtonClick", "Click", "DblClick", "Click", "DblClick"}, raised)
    End Sub

    <Fact>
    Public Sub LooksReachTheParts()
        Dim selector = NewSelector()
        Dim code = Part(selector, "mskCode")
        Dim label = Part(selector, "txtLabel")
        Dim button = CType(Part(selector, "Button"), Button)
        Dim font As New Font("Arial", 12)
        Dim picture As New Bitmap(4, 4)
        selector.ForeColor = Color.Red
        selector.BackColor = Color.Yellow
        selector.Font = font
        selector.ButtonFont = font
        selector.ButtonCaption = "Go"
        selector.ButtonPicture = picture
        ' Tabul set to True makes the description box a tab stop.
        selector.Tabul = True
        Assert.Equal({Color.Red, Color.Red}, {code.ForeColor, label.ForeColor})
        Assert.Equal({Color.Yellow, Color.Yellow}, {code.BackColor, label.BackColor})
        Assert.Equal({font, font, font}, {code.Font, label.Font, button.Font})
        Assert.Equal("Go", button.Text)
        Assert.Same(picture, button.Image)
        Assert.True(label.TabStop)
        Type(selector, "A01")
        Assert.Equal(label.Text, selector.Label)
    End Sub

    <Fact>
    Public Sub EntryRules()
        Dim selector = NewSelector()
        Dim code = CType(Part(selector, "mskCode"), TextBox)
        ' With mask 000 a letter is refused (Handled set) and a digit passes. MaxLength 0 maps the
        ' code box to 32767. Codes are upper-cased unless CodeUpperLower is True.
        selector.Mask = "000"
        Dim letter As New KeyPressEventArgs("A"c)
        Dim digit As New KeyPressEventArgs("1"c)
        Raise(code, "KeyPress", letter)
        Raise(code, "KeyPress", digit)
        Assert.True(letter.Handled)
        Assert.False(digit.Handled)
        selector.MaxLength = 0
        Assert.Equal(32767, code.MaxLength)
        Assert.Equal(CharacterCasing.Upper, code.CharacterCasing)
        selector.CodeUpperLower = True
        Assert.Equal(CharacterCasing.Normal, code.CharacterCasing)
    End Sub

    <Fact>
    Public Sub ProportionsKeepOnlyValuesInside0To100()
        Dim selector = NewSelector()
        ' 40 and 20 are accepted, but the bounds 0 and 100 are not, so the earlier values remain.
        selector.CodeProportion = 40
        selector.ButtonProportion = 20
        For Each outside In {0.0, 100.0}
            selector.CodeProportion = outside
            selector.ButtonProportion = outside
        Next
        Assert.Equal({40.0, 20.0}, {selector.CodeProportion, selector.ButtonProportion})
    End Sub
End Class
