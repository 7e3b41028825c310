Namespace clsMAKER

    ''' <summary>Maker (ブランド) master look-up by company and code.</summary>
    Public Class mclsMAKER
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintCd As Integer
        Public mstrMaker_Name As String

        ''' <summary>True and mstrMaker_Name set when found; False and an empty name when not.</summary>
        Public Function fncMaker_Check() As Boolean
            Return fnc名称取得(mcnnMate, "SELECT nm FROM ms_maker WHERE kaisya = :kaisya AND cd = :cd", mstrMaker_Name, ":kaisya", mintKaisya, ":cd", mintCd)
        End Function
    End Class

End Namespace
