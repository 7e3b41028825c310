Namespace clsTENPO

    ''' <summary>Store master look-up by company and code.</summary>
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mstrTENPO_Name As String

        ''' <summary>True and mstrTENPO_Name set when found; False and an empty name when not.</summary>
        Public Function fncTENPO_Check() As Boolean
            Return fnc名称取得(mcnnMate, "SELECT nm FROM ms_tenpo WHERE kaisya = :kaisya AND cd = :cd", mstrTENPO_Name, ":kaisya", mintKAISYA, ":cd", mintCD)
        End Function
    End Class

End Namespace
