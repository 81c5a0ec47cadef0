' Stand-in for the common database library clsCommDB of the back office, which is not part of this project:
' the settings file, the database connection, the log, the message table and the database clock.
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

Namespace clsCommDB

    ''' <summary>The settings file INI\H9707MK_初期設定.xml; every value is kept as text.</summary>
    Public Structure udtXml初期設定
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
        Public Xml最終仕入Set As String
        Public Xml最終仕入Ref As String
        Public Xml原価GetType As String
    End Structure

    Public Class mclsCommDB

        Private Const C_設定File As String = "\INI\H9707MK_初期設定.xml"

        Public mstrPATH As String = ""
        Public gintSYS_TYPE As Integer = 0
        Public mstrSYSTEM_DIR As String = ""
        Public Xml初期設定 As udtXml初期設定
        Public mcnnMate As New OracleConnection
        Public mstrMsg_1 As String = ""
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer

        Private mserializer As New XmlSerializer(GetType(udtXml初期設定))

        ''' <summary>Reads the settings file; False when it is missing or cannot be read.</summary>
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
            Try
                Using sr As New IO.StreamReader(mstrPATH & C_設定File)
                    Xml初期設定 = CType(mserializer.Deserialize(sr), udtXml初期設定)
                End Using
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Return False
            End Try
            psbログ出力("開始")
            Return True
        End Function

        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Return False
            End Try
        End Function

        Public Sub subXML初期設定_WRITE()
            Using sw As New IO.StreamWriter(mstrPATH & C_設定File, False)
                mserializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        Public Sub psb共通終了()
            subXML初期設定_WRITE()
            psbログ出力("終了")
        End Sub

        ''' <summary>Appends "yyyy/MM/dd HH:mm:ss,msg" to the log file.</summary>
        Public Sub psbログ出力(ByVal strMsg As String)
            Dim strDir As String = Xml初期設定.XmlLOG_PATH
            If Len(Trim(strDir)) = 0 Then strDir = mstrPATH & "\LOG"
            IO.Directory.CreateDirectory(strDir)
            IO.File.AppendAllText(strDir & "\" & Xml初期設定.XmlLOG, Now.ToString("yyyy\/MM\/dd HH:mm:ss") & "," & strMsg & vbLf)
        End Sub

        ''' <summary>Reads message (GRP, NO) into mstrMsg_1; False when it is not there.</summary>
        Public Function FncGET_MSG(ByVal intGRP As Integer, ByVal intNO As Integer) As Boolean
            Dim r As DataRow = fncFind(mcnnMate, "SELECT MSG1 FROM MSG WHERE GRP = :GRP AND NO = :NO", "GRP", intGRP, "NO", intNO)
            If r Is Nothing Then Return False
            mstrMsg_1 = r("MSG1").ToString
            Return True
        End Function

        Public Sub pfcGetSysdate()
            ' The date and time come from SQLite's strftime with 'now' and 'localtime', which
            ' reads the clock of the machine the program runs on; Oracle has no strftime and gives
            ' the database server's time through SYSDATE.
            Dim dtb As DataTable = fncQuery(mcnnMate, "SELECT strftime('%Y%m%d', 'now', 'localtime') AS D, strftime('%H%M%S', 'now', 'localtime') AS T")
            mintSYSDATE = CInt(dtb.Rows(0)("D"))
            mintSYSDATE_Time = CInt(dtb.Rows(0)("T"))
        End Sub

    End Class

End Namespace
