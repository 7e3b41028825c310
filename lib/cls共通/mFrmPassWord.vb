Namespace cls共通

    ''' <summary>
    ''' Small dialog that asks for a code. ShowDialog returns OK with the code in mstrCode, or
    ''' Cancel.
    ''' </summary>
    Public Class mFrmPassWord
        Inherits Form

        Public mstrTitle As String = ""
        Public mstrCode As String = ""
    End Class

End Namespace
