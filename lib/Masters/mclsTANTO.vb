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
            Dim cmd As New OracleCommand("SELECT nm FROM ms_tanto WHERE kaisya = :kaisya AND cd = :cd", mcnnMate)
            Dim objNm As Object
            cmd.Parameters.AddWithValue(":kaisya", mintKaisya)
            cmd.Parameters.AddWithValue(":cd", mlngCd)
            objNm = cmd.ExecuteScalar()
            If objNm Is Nothing OrElse IsDBNull(objNm) Then
                mstrTanto_Name = ""
                Return False
            End If
            mstrTanto_Name = objNm.ToString
            Return True
        End Function
    End Class

End Namespace
