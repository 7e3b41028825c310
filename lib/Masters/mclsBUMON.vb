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
            Dim cmd As New OracleCommand("SELECT nm FROM ms_bumon WHERE kaisya = :kaisya AND cd = :cd", mcnnMate)
            Dim objNm As Object
            cmd.Parameters.AddWithValue(":kaisya", mintKaisya)
            cmd.Parameters.AddWithValue(":cd", mintCd)
            objNm = cmd.ExecuteScalar()
            If objNm Is Nothing OrElse IsDBNull(objNm) Then
                mstrBumon_Name = ""
                Return False
            End If
            mstrBumon_Name = objNm.ToString
            Return True
        End Function
    End Class

End Namespace
