' Stand-in for the suite's common library clsCommDB: the initial settings file, the database
' connection, the database date, the message table and the log.
Imports System.IO
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

Namespace clsCommDB

    Public Class mclsCommDB
        ''' <summary>The initial settings, one string each, as the settings file holds them.</summary>
        Public Structure XmlData
            Dim Xml会社 As String
            Dim Xml店舗 As String
            Dim Xml名称 As String
            Dim Xml端末 As String
            Dim Xml端末名称 As String
            Dim Xml担当者 As String
            Dim Xml複数起動 As String
            Dim Xmlオラクル As String
            Dim XmlCSV_READ_PATH As String
            Dim XmlCSV_READ_PATHLast As String
            Dim XmlCSV_READ_Last As String
            Dim XmlCSV_WRITE_PATH As String
            Dim XmlCSV_WRITE_PATHLast As String
            Dim XmlCSV_WRITE_Last As String
            Dim XmlEXCEL_PATH As String
            Dim XmlPDF_PATH As String
            Dim XmlLOG_PATH As String
            Dim XmlLOG As String
            Dim Xml端末Level As String
            Dim Xml担当Level As String
            Dim XmlメンテMode As String
            Dim Xml実行チェック As String
            Dim XmlSuperPassWord As String
            Dim XmlPrintNo As String
            Dim Xml検索 As String
            Dim Xml処理店舗 As String
            Dim Xmlプリンター As String
            Dim Xml週開始曜日 As String
            Dim Xml履歴実行 As String
            Dim Xml最終仕入Set As String
        End Structure

        Public mstrPATH As String
        Public Xml初期設定 As XmlData
        ''' <summary>1 for a store system, whose files may stand in mstrSYSTEM_DIR.</summary>
        Public gintSYS_TYPE As Integer
        Public mstrSYSTEM_DIR As String
        Public mcnnMate As New OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String
        Public mbln起動終了No_Log As Boolean

        Private ReadOnly serializer As New XmlSerializer(GetType(XmlData))
        Private ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        Private ReadOnly Property 初期設定_File As String
            Get
                Return Path.Combine(mstrPATH, "INI", "初期設定.xml")
            End Get
        End Property

        ''' <summary>Reads the initial settings file; False when it is missing or cannot be read.</summary>
        Public Function pfc共通開始(ByVal intAUTOFLAG As Integer) As Boolean
            Try
                Using objStreamReader As New StreamReader(初期設定_File, Shift_JIS)
                    Xml初期設定 = DirectCast(serializer.Deserialize(objStreamReader), XmlData)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub pfcGetSysdate()
            Dim row As DataRow = mcnnMate.Query("SELECT to_char(now(), 'YYYYMMDD') AS D, to_char(now(), 'HH24MISS') AS T").Rows(0)
            mintSYSDATE = CInt(row("D"))
            mintSYSDATE_Time = CInt(row("T"))
        End Sub

        ''' <summary>Puts the text of the first message numbered from intNo_F to intNo_T into mstrMsg_1.</summary>
        Public Function FncGET_MSG(ByVal intNo_F As Integer, ByVal intNo_T As Integer) As Boolean
            Dim dtb As DataTable = mcnnMate.Query("SELECT MSG FROM MSG WHERE MSGNO BETWEEN @p0 AND @p1 ORDER BY MSGNO", intNo_F, intNo_T)
            If dtb.Rows.Count = 0 Then Return False
            mstrMsg_1 = CStr(dtb.Rows(0)("MSG"))
            Return True
        End Function

        ''' <summary>Appends a dated line to the log file XmlLOG in the folder XmlLOG_PATH.</summary>
        Public Sub psbログ出力(ByVal strMsg As String)
            Dim strDir As String = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH)
            Directory.CreateDirectory(strDir)
            File.AppendAllText(Path.Combine(strDir, Xml初期設定.XmlLOG),
                               Format(Now, "yyyy/MM/dd HH:mm:ss") + "," + strMsg + vbCrLf, Shift_JIS)
        End Sub

        ''' <summary>Writes the initial settings back to their file.</summary>
        Public Sub psb共通終了()
            Using objStreamWriter As New StreamWriter(初期設定_File, False, Shift_JIS)
                serializer.Serialize(objStreamWriter, Xml初期設定)
            End Using
        End Sub
    End Class

End Namespace
