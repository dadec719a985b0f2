Imports System.Data.OracleClient

''' <summary>
''' 共通DB: the terminal's initial settings, the database connection, messages, the log and the
''' file dialog of the outputs.
''' </summary>
Public Class clsCommDB

#Region "定数宣言"
    ''' <summary>
    ''' The terminal's initial settings file under mstrPATH. It is read by pfc共通開始 and written back
    ''' by psb共通終了.
    ''' </summary>
    Private Const mstr初期設定_File As String = "\INI\初期設定.xml"
#End Region

#Region "変数宣言"
    Public mstrPATH As String
    Public mcnnMate As New OracleConnection

    ''' <summary>
    ''' XmlSerializer maps each field to an element of the same name, all held as text.
    ''' </summary>
    Structure XmlData初期設定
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
        Dim Xml下代表示 As String
        Dim XmlTotalPage As String
    End Structure
    Public Xml初期設定 As New XmlData初期設定
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData初期設定))

    'システム日付
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    'メッセージ
    Public mstrMsg_1 As String
    '帳票の印字連番
    Public mintPrintSEQ_999 As Integer

    'ファイル書出しダイアログ
    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    Public mstrCSV_Write_File_Name As String
    Public mintCSV_Write_Status As Integer
#End Region

#Region "共通開始・終了"
    ''' <summary>
    ''' Reads the initial settings file into Xml初期設定. False when it is missing or unreadable.
    ''' </summary>
    Public Function pfc共通開始(ByVal objPara As Object) As Boolean
        Try
            Using sr As New System.IO.StreamReader(mstrPATH & mstr初期設定_File)
                Xml初期設定 = CType(serializer.Deserialize(sr), XmlData初期設定)
            End Using
            pfc共通開始 = True
        Catch oExcept As Exception
            pfc共通開始 = False
        End Try
    End Function

    ''' <summary>
    ''' Writes Xml初期設定 back to the initial settings file.
    ''' </summary>
    Public Sub psb共通終了()
        Using sw As New System.IO.StreamWriter(mstrPATH & mstr初期設定_File, False)
            serializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    ''' <summary>
    ''' Opens mcnnMate on the settings' connection string. False when the database can't be reached.
    ''' </summary>
    Public Function pfcDBOpen() As Boolean
        Try
            mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            pfcDBOpen = True
        Catch oExcept As Exception
            pfcDBOpen = False
        End Try
    End Function
#End Region

#Region "DB共通関数"
    ''' <summary>
    ''' Runs a query with the values bound in order to :P0, :P1 ... and returns its rows.
    ''' </summary>
    Public Shared Function fncSQL_Get(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataTable
        Dim dtb As New DataTable
        Dim cmd As New OracleCommand(strSQL, cnn)
        For i As Integer = 0 To objPara.Length - 1
            cmd.Parameters.AddWithValue("P" & i, objPara(i))
        Next
        Call New OracleDataAdapter(cmd).Fill(dtb)
        Return dtb
    End Function

    ''' <summary>
    ''' Name of code objCD in the master strTable (whose code column has the table's name) of the
    ''' company, into strNM. False when the master has no such code.
    ''' </summary>
    Public Shared Function fncNM_Get(ByVal cnn As OracleConnection, ByVal strTable As String, ByVal intKAISYA As Integer, ByVal objCD As Object, ByRef strNM As String) As Boolean
        Dim dtb As DataTable = fncSQL_Get(cnn, "SELECT NM FROM " & strTable & " WHERE KAISYA = :P0 AND " & strTable & " = :P1", intKAISYA, objCD)
        If dtb.Rows.Count = 0 Then Return False
        strNM = dtb.Rows(0)("NM").ToString
        Return True
    End Function

    ''' <summary>
    ''' Database date as yyyyMMdd into mintSYSDATE and time as HHmmss into mintSYSDATE_Time.
    ''' </summary>
    Public Sub pfcGetSysdate()
        Dim dtmNow As Date = CDate(New OracleCommand("SELECT CURRENT_TIMESTAMP FROM DUAL", mcnnMate).ExecuteScalar())
        mintSYSDATE = CInt(Format(dtmNow, "yyyyMMdd"))
        mintSYSDATE_Time = CInt(Format(dtmNow, "HHmmss"))
    End Sub

    ''' <summary>
    ''' Reads the messages numbered intFrom to intTo; the first goes into mstrMsg_1. False when none.
    ''' </summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Dim dtb As DataTable = fncSQL_Get(mcnnMate, "SELECT MSG FROM MSG WHERE MSGNO BETWEEN :P0 AND :P1 ORDER BY MSGNO", intFrom, intTo)
        If dtb.Rows.Count = 0 Then Return False
        mstrMsg_1 = dtb.Rows(0)("MSG").ToString
        Return True
    End Function

    ''' <summary>
    ''' Appends a dated line to the log file of this program under Xml初期設定.XmlLOG_PATH.
    ''' </summary>
    Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strText As String, ByVal objPara As Object)
        Dim strFile As String = System.IO.Path.Combine(Xml初期設定.XmlLOG_PATH, strPGMID & "_ERR.log")
        System.IO.File.AppendAllText(strFile, Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strText & vbCrLf)
    End Sub
#End Region

#Region "ファイル書出しダイアログ"
    ''' <summary>
    ''' Asks for the file to write. mintCSV_Write_Status: 0 chosen (mstrCSV_Write_Path becomes its
    ''' folder), 1 cancelled, 2 the name does not end with mstrCSV_Write_Filter_Chk, 9 an error.
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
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
            If mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(mstrCSV_Write_File_Name)
                mintCSV_Write_Status = 0
            Else
                mintCSV_Write_Status = 2
            End If
        Catch oExcept As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub
#End Region

End Class
