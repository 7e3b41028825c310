Namespace clsSYSTM

    ''' <summary>System record of a company (期首, 締日), read into slot 0 of mudtSYSTM.</summary>
    Public Class mclsSYSTM
        Public Structure SYSTM項目
            Public mintKAISYA As Integer   '会社
            Public mintHAJIME As Integer   '期首
            Public mintSIME As Integer     '締日
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As SYSTM項目

        ''' <summary>Starts a fresh array with one empty slot 0.</summary>
        Public Sub subシステム_Clear_All()
            mudtSYSTM = New SYSTM項目(0) {}
        End Sub

        ''' <summary>Looks up the company in slot 0; True and 期首/締日 filled when found.</summary>
        Public Function fncシステム_get() As Boolean
            Dim cmd As New OracleCommand("SELECT hajime, sime FROM ms_system WHERE kaisya = :kaisya", mcnnMate)
            cmd.Parameters.AddWithValue(":kaisya", mudtSYSTM(0).mintKAISYA)
            Using rdr = cmd.ExecuteReader()
                If Not rdr.Read() Then
                    Return False
                End If
                mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
            End Using
            Return True
        End Function
    End Class

End Namespace
