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
        Public mintPrintSEQ_999 As Integer

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        Public Function pfc共通開始() As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub psb共通終了()
            Throw New NotImplementedException()
        End Sub

        Public Function pfcDBOpen() As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function pfcGetSysdate() As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub pfcCSV_Write_Main()
            Throw New NotImplementedException()
        End Sub

        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
