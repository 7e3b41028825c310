Namespace cls共通

    ''' <summary>Date handling object the program holds; none of its members are called.</summary>
    Public Class mCls日付管理
    End Class

End Namespace
