' Stand-in for ComponentOne's C1.Win.C1Input.C1TextBox, which no package registry here serves:
' a TextBox with only the members that GSelector and its designer file use. EditMask does real
' work through MaskedTextProvider; the display-only settings are plain properties.
Namespace C1.Win.C1Input
    ' Display-only: the designer sets it by number and nothing here reads it.
    Public Enum ShowLiteralsEnum
        None = 0
    End Enum

    Public Class MaskInfo
        Public Property ShowLiterals As ShowLiteralsEnum
        Public Property PromptChar As Char
    End Class

    Public Class C1TextBox
        Inherits TextBox
        Implements ISupportInitialize

        Public Property AcceptsEscape As Boolean
        Public Property TextDetached As Boolean
        Public Property EditMask As String = ""
        Public ReadOnly Property MaskInfo As New MaskInfo

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' A typed character that the edit mask refuses at its position is refused.
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If EditMask <> "" AndAlso Not Char.IsControl(e.KeyChar) Then
                Dim hint As MaskedTextResultHint
                e.Handled = Not New MaskedTextProvider(EditMask).VerifyChar(e.KeyChar, SelectionStart, hint)
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class
End Namespace
