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
            Dim cmd As New OracleCommand("SELECT nm FROM ms_sname WHERE kaisya = :kaisya AND main = :main AND sub = :sub", mcnnMate)
            Dim objNm As Object
            cmd.Parameters.AddWithValue(":kaisya", mintKaisya)
            cmd.Parameters.AddWithValue(":main", mintMain)
            cmd.Parameters.AddWithValue(":sub", mlngSub)
            objNm = cmd.ExecuteScalar()
            If objNm Is Nothing OrElse IsDBNull(objNm) Then
                mstrSname_Name = ""
                Return False
            End If
            mstrSname_Name = objNm.ToString
            Return True
        End Function
    End Class

End Namespace
