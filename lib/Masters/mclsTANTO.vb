Namespace clsTANTO

    ''' <summary>Operator master look-up by company and code.</summary>
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mlngCd As Long
        Public mstrTanto_Name As String

        Public Function fncTanto_Check() As Boolean
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
