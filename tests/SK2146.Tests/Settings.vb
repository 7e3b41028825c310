''' <summary>
''' Test-side edits of the program's files in the test folder: a settings field or a definition
''' line changed for one test and put back afterwards.
''' </summary>
Friend Module Settings

    Private ReadOnly Shift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    Friend Function Read(ByVal strFile As String) As String
        Return IO.File.ReadAllText(strFile, Shift_JIS)
    End Function

    ''' <summary>Value of one element of a settings or definition file.</summary>
    Friend Function Field(ByVal strFile As String, ByVal strName As String) As String
        Dim m = Text.RegularExpressions.Regex.Match(Read(strFile), "<" & strName & ">([^<]*)</" & strName & ">")
        Return If(m.Success, m.Groups(1).Value, "")
    End Function

    ''' <summary>Runs the action with one element changed, then writes the file back as it was.</summary>
    Friend Sub WithField(ByVal strFile As String, ByVal strName As String, ByVal strValue As String, ByVal act As Action)
        Dim strOld = Read(strFile)
        Dim strNew = Text.RegularExpressions.Regex.Replace(strOld, "<" & strName & "(>[^<]*</" & strName & ">| />)", "<" & strName & ">" & strValue & "</" & strName & ">")
        IO.File.WriteAllText(strFile, strNew, Shift_JIS)
        Try
            act()
        Finally
            IO.File.WriteAllText(strFile, strOld, Shift_JIS)
        End Try
    End Sub

    ''' <summary>The text of a message as the program reads it.</summary>
    Friend Function Msg(ByVal intNo As Integer) As String
        Using cnn = TestData.Connect(), cmd As New System.Data.OracleClient.OracleCommand("SELECT msg1 FROM ms_msg WHERE no = :no", cnn)
            cmd.Parameters.AddWithValue(":no", intNo)
            Return CStr(cmd.ExecuteScalar())
        End Using
    End Function

End Module
