''' <summary>The name look-up the masters share.</summary>
Friend Module mod名称取得

    ''' <summary>
    ''' Runs strSQL (one nm column) with the name/value pairs as parameters. True and strName set
    ''' when a row is found; False and an empty name when not.
    ''' </summary>
    Friend Function fnc名称取得(ByVal cnn As OracleConnection, ByVal strSQL As String, ByRef strName As String, ParamArray objParam() As Object) As Boolean
        Dim cmd As New OracleCommand(strSQL, cnn)
        Dim objNm As Object
        For i As Integer = 0 To objParam.Length - 1 Step 2
            cmd.Parameters.AddWithValue(CStr(objParam(i)), objParam(i + 1))
        Next
        objNm = cmd.ExecuteScalar()
        If objNm Is Nothing OrElse IsDBNull(objNm) Then
            strName = ""
            Return False
        End If
        strName = objNm.ToString
        Return True
    End Function

End Module
