' Stand-in for GBasic, the maker's shared library: only what GSelector uses. Every New GBGlobal
' sees the one shared GGBasic, whose _UserName and _Password the host program sets at its login.
Namespace GBasic
    Public Class GGBasic
        Public _UserName As String = ""
        Public _Password As String = ""
    End Class

    Public Class GBGlobal
        Private Shared ReadOnly mvarGB As New GGBasic

        Public ReadOnly Property GB() As GGBasic
            Get
                Return mvarGB
            End Get
        End Property
    End Class
End Namespace
