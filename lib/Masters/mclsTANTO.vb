Namespace clsTANTO

    ''' <summary>Operator master look-up by company and code.</summary>
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mlngCd As Long
        Public mstrTanto_Name As String

        ''' <summary>True and mstrTanto_Name set when found; False and an empty name when not.</summary>
        Public Function fncTanto_Check() As Boolean
            Return fnc名称取得(mcnnMate, "SELECT nm FROM ms_tanto WHERE kaisya = :kaisya AND cd = :cd", mstrTanto_Name, ":kaisya", mintKaisya, ":cd", mlngCd)
        End Function
    End Class

End Namespace
