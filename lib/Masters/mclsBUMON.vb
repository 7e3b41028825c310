Namespace clsBUMON

    ''' <summary>Department (アイテム) master look-up by company and code.</summary>
    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintCd As Integer
        Public mstrBumon_Name As String

        ''' <summary>True and mstrBumon_Name set when found; False and an empty name when not.</summary>
        Public Function fncBumon_Check() As Boolean
            Return fnc名称取得(mcnnMate, "SELECT nm FROM ms_bumon WHERE kaisya = :kaisya AND cd = :cd", mstrBumon_Name, ":kaisya", mintKaisya, ":cd", mintCd)
        End Function
    End Class

End Namespace
