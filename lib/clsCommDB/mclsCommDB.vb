Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace clsCommDB

    ''' <summary>
    ''' The common object: settings file, database connection, messages, system date and the
    ''' CSV/PDF file members every program shares.
    ''' </summary>
    Public Class mclsCommDB

        ''' <summary>The settings held in INI\NNS_MATE.xml; every field is text, as written there.</summary>
        Public Structure XmlIni
            Public Xml会社 As String
            Public Xml店舗 As String
            Public Xml名称 As String
            Public Xml端末 As String
            Public Xml端末名称 As String
            Public Xml担当者 As String
            Public Xml複数起動 As String
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As String
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As String
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As String
            Public Xml担当Level As String
            Public XmlメンテMode As String
            Public Xml実行チェック As String
            Public XmlSuperPassWord As String
            Public XmlPrintNo As String
            Public Xml検索 As String
            Public Xml処理店舗 As String
            Public Xmlプリンター As String
            Public Xml週開始曜日 As String
            Public Xml下代表示 As String
        End Structure

        Public mstrPATH As String
        Public Xml初期設定 As XmlIni
        Public mcnnMate As New OracleConnection

        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String
        ''' <summary>Print sequence number shown on reports; nothing counts it up (stays 0).</summary>
        Public mintPrintSEQ_999 As Integer

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        Private Shared ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("shift_jis")
        Private Shared ReadOnly mobjSerializer As New XmlSerializer(GetType(XmlIni))

        ''' <summary>Settings file (Shift_JIS) under mstrPATH.</summary>
        Private ReadOnly Property mstrIniFile() As String
            Get
                Return mstrPATH & "\INI\NNS_MATE.xml"
            End Get
        End Property

        ''' <summary>Reads the settings file into Xml初期設定; False when it is missing or unreadable.</summary>
        Public Function pfc共通開始() As Boolean
            Try
                Using rdr As New StreamReader(mstrIniFile, Shift_JIS)
                    Xml初期設定 = CType(mobjSerializer.Deserialize(rdr), XmlIni)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes Xml初期設定 back to the settings file.</summary>
        Public Sub psb共通終了()
            Using wtr As New StreamWriter(mstrIniFile, False, Shift_JIS)
                mobjSerializer.Serialize(wtr, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Opens mcnnMate with the settings' connection string; False on failure.</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Server date and time into mintSYSDATE (yyyymmdd) and mintSYSDATE_Time (hhmmss).</summary>
        Public Function pfcGetSysdate() As Boolean
            Dim cmd As New OracleCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
            Try
                Using rdr = cmd.ExecuteReader()
                    rdr.Read()
                    mintSYSDATE = CInt(rdr.GetString(0))
                    mintSYSDATE_Time = CInt(rdr.GetString(1))
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads messages intFrom to intTo; mstrMsg_1 = text of intFrom. False when missing or on a DB error.</summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Dim cmd As New OracleCommand("SELECT no, msg1 FROM ms_msg WHERE no BETWEEN :nofrom AND :noto ORDER BY no", mcnnMate)
            Dim blnFound As Boolean = False
            cmd.Parameters.AddWithValue(":nofrom", intFrom)
            cmd.Parameters.AddWithValue(":noto", intTo)
            Try
                Using rdr = cmd.ExecuteReader()
                    While rdr.Read()
                        If rdr.GetInt32(0) = intFrom Then
                            mstrMsg_1 = rdr.GetString(1)
                            blnFound = True
                        End If
                    End While
                End Using
            Catch ex As Exception
                blnFound = False
            End Try
            Return blnFound
        End Function

        ''' <summary>
        ''' Save dialog from the Title/Path/Name/Filter members. Status 0 chosen (mstrCSV_Write_File_Name,
        ''' mstrCSV_Write_Path = its folder), 1 cancelled, 2 error (also a name not ending in Filter_Chk).
        ''' </summary>
        Public Sub pfcCSV_Write_Main()
            mstrCSV_Write_File_Name = ""
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Exit Sub
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                If Len(mstrCSV_Write_Filter_Chk) > 0 AndAlso
                   UCase(Path.GetExtension(mstrCSV_Write_File_Name)) <> UCase(mstrCSV_Write_Filter_Chk) Then
                    mintCSV_Write_Status = 2
                    Exit Sub
                End If
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                mintCSV_Write_Status = 0
            Catch ex As Exception
                mintCSV_Write_Status = 2
            End Try
        End Sub

        ''' <summary>
        ''' Writes strText as one line (Shift_JIS, CR LF) to mstrCSV_Write_File_Name: a new file when
        ''' blnAppend is False, else added at the end. A line ending already on strText is not doubled.
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                Using wtr As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    wtr.Write(strText.TrimEnd(ControlChars.Cr, ControlChars.Lf) & ControlChars.CrLf)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
