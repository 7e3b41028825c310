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
            Dim cmd As New OracleCommand("SELECT nm FROM ms_tenpo WHERE kaisya = :kaisya AND cd = :cd", mcnnMate)
            Dim objNm As Object
            cmd.Parameters.AddWithValue(":kaisya", mintKAISYA)
            cmd.Parameters.AddWithValue(":cd", mintCD)
            objNm = cmd.ExecuteScalar()
            If objNm Is Nothing OrElse IsDBNull(objNm) Then
                mstrTENPO_Name = ""
                Return False
            End If
            mstrTENPO_Name = objNm.ToString
            Return True
        End Function
    End Class

End Namespace
