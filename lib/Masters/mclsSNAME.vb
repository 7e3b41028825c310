Namespace clsSNAME

    ''' <summary>Name master look-up by company, main key (6 size, 8 colour) and sub key.</summary>
    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintMain As Integer
        Public mlngSub As Long
        Public mstrSname_Name As String

        ''' <summary>True and mstrSname_Name set when found; False and an empty name when not.</summary>
        Public Function fncSname_Check() As Boolean
            Return fnc名称取得(mcnnMate, "SELECT nm FROM ms_sname WHERE kaisya = :kaisya AND main = :main AND sub = :sub", mstrSname_Name, ":kaisya", mintKaisya, ":main", mintMain, ":sub", mlngSub)
        End Function
    End Class

End Namespace
