Imports System.Data.OracleClient

''' <summary>
''' 売上モニター共通: the settings copies, the shared objects and tables, the screen-definition
''' arrays and the name look-ups that the main form and the report use.
''' </summary>
Module modMT0504A

#Region "定数・基本データ"
    ''' <summary>
    ''' Used as the prefix of the print form's title and as the program ID in its error log.
    ''' </summary>
    Public gstrPGMID As String = "MT0504A"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    ''' <summary>
    ''' Empty means no printer was chosen; at immediate print a blank or all-space value falls back
    ''' to gstrIniプリンター.
    ''' </summary>
    Public gstrPrinterNm As String = ""
    Public gstrSysADDR As String
    Public gstrSysNM As String
    Public gstrSysTel As String
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint処理タイプ As Integer
#End Region

#Region "初期設定（端末）"
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
#End Region

#Region "その他名の設定"
    Public gintIniCYOUAI As Integer
    Public gint数量少数桁 As Integer
    Public gintSyohnTenpoLock As Integer
    Public gintEOSCD As Integer
    Public gintTaxFree As Integer
#End Region

#Region "共通オブジェクト"
    ''' <summary>
    ''' One Oracle connection for the whole program, created here without a connection string and
    ''' not opened.
    ''' </summary>
    Public mcnnMate As New OracleConnection
    Public gobjCommDB As New clsCommDB
    ''' <summary>
    ''' These objects are created once at module start and shared by every caller. The name look-ups
    ''' below write their keys into element 0 of these objects, so each look-up overwrites the key
    ''' and name left by the previous one.
    ''' </summary>
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjKyaku As New clsKYAKU.mclsKYAKU
    Public gobjSNAME As New clsSNAME.mclsSNAME
    Public gobjEOSCD As New clsEOSCD.mclsEOSCD
    Public gobj日付管理 As New cls日付管理.mcls日付管理
    Public gFrmMs_Get As New FrmMs_Get.mFrmMs_Get
    Public gFrmモニター明細 As New Frmモニター明細.mFrmモニター明細
    ''' <summary>
    ''' The print form reads CntFP from this instance and subGetSnameNM reads gblnSNAME_Home_get
    ''' from it, so both work on this one shared form.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
#End Region

#Region "テーブル"
    Public gdtbTender As New DataTable
    Public gdtbEOSCD As New DataTable
    Public gdtbSyohn_H As New DataTable
    Public gdtbKyaku_H As New DataTable
    Public gDBTableM As New DataTable
    Public gDBTableT As New DataTable
    ' FncSNAME_Get の名称表（subGetSnameNM が読込む）
    Private mdtbSNAME As New DataTable
#End Region

#Region "画面定義"
    Structure 帳票ヘッダー項目
        Dim mstrHeaderNm0 As String
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' VB array bounds are upper indices, so (28) holds 29 items numbered 0 to 28. Likewise there
    ''' are 6 commands, 3 check boxes and 4 radio items.
    ''' </summary>
    Public gudt項目Data(28) As Frmプリント範囲.mFrmプリント範囲.項目
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    ''' <summary>
    ''' Five report header rows (0 to 4), each with up to 31 names, mstrHeaderNm0 to mstrHeaderNm30.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目
#End Region

#Region "出力"
    ''' <summary>
    ''' Background and foreground pairs for display, immediate print, PDF and CSV; every foreground
    ''' is black.
    ''' </summary>
    Public gcolB表示 As Color = Color.LightGreen
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightSkyBlue
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black
    ' 1 表示, 2 即印字, 3 ＰＤＦ
    Public gintPrintType As Integer
    ' ラジオボックス 1～3 で選ばれた項目番号（帳票の検索条件に印字）
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    ' 帳票が進捗を出すＦキーパネル
    Public gcntFP As Frmプリント範囲.cntFキー
#End Region

#Region "名称取得"
    Public Function FncTenpo_Nm_Get(ByVal intTenpo As Integer) As String
        ' Starts as empty, so a store the master lacks gives "" rather than Nothing.
        FncTenpo_Nm_Get = ""
        With gobjTenpo
            ' The company always comes from the terminal settings, so only stores of gintIni会社 are
            ' found. The key is written into the shared gobjTenpo before fnc店舗_get reads it.
            .mudtTENPO(0).mintKAISYA = gintIni会社
            .mudtTENPO(0).mintTENPO = intTenpo
            If .fnc店舗_get() Then FncTenpo_Nm_Get = .mudtTENPO(0).mstrNM
        End With
    End Function

    Public Function fncBUMON_Nm_Get(ByVal intBumon As Integer) As String
        ' Same pattern as the store look-up, on gobjBumon: the result is "" unless fnc部門_get
        ' reports a hit.
        fncBUMON_Nm_Get = ""
        With gobjBumon
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintBUMON = intBumon
            If .fnc部門_get() Then fncBUMON_Nm_Get = .mudtBUMON(0).mstrNM
        End With
    End Function

    Public Function Fnc顧客名称取得(ByVal lngKyaku As Long) As String
        Fnc顧客名称取得 = ""
        With gobjKyaku
            .mudtKYAKU(0).mintKAISYA = gintIni会社
            .mudtKYAKU(0).mlngKYAKU = lngKyaku
            If .fnc顧客_get() Then Fnc顧客名称取得 = .mudtKYAKU(0).mstrNM
        End With
    End Function

    Public Function Fnc担当者名称取得(ByVal lngTanto As Long) As String
        Fnc担当者名称取得 = ""
        With gobjTanto
            .mudtTANTO(0).mintKAISYA = gintIni会社
            ' For example, Fnc担当者名称取得(12) sets company gintIni会社 and 担当者 12, then returns the
            ' master's name, or "" when fncNM_Get finds none.
            .mudtTANTO(0).mlngTANTO = lngTanto
            If .fnc担当者_get() Then Fnc担当者名称取得 = .mudtTANTO(0).mstrNM
        End With
    End Function

    ''' <summary>
    ''' EOSCD of the store and item from gdtbEOSCD, 0 when it has none.
    ''' </summary>
    Public Function FncEOSCD_Get(ByVal intTenpo As Integer, ByVal lngJAN As Long) As Long
        ' Find with two values needs gdtbEOSCD's PrimaryKey to be the store and JAN columns, in
        ' that order. Without a primary key, .NET throws MissingPrimaryKeyException.
        Dim dRow As DataRow = gdtbEOSCD.Rows.Find(New Object() {intTenpo, lngJAN})
        If dRow Is Nothing Then Return 0
        Return CLng(dRow("EOSCD"))
    End Function

    ''' <summary>
    ''' Name of その他名 main/sub from the table subGetSnameNM loaded: 7 tenders, 20 customer layers.
    ''' </summary>
    Public Function FncSNAME_Get(ByVal intMain As Integer, ByVal lngSub As Long) As String
        ' Both keys are numbers, so they go into the filter unquoted; for example, (7, 3) gives
        ' "MAIN = 7 AND SUB = 3". If several rows match, only the first is used.
        Dim dRow() As DataRow = mdtbSNAME.Select("MAIN = " & intMain & " AND SUB = " & lngSub)
        If dRow.Length = 0 Then Return ""
        Return dRow(0)("NM").ToString
    End Function

    ''' <summary>
    ''' Loads this company's その他名 names for FncSNAME_Get when the dialog asks for them.
    ''' </summary>
    Public Sub subGetSnameNM()
        ' When the dialog does not ask for the names, the previous table stays in place, and it
        ' may still be empty.
        If gFrmプリント範囲.gblnSNAME_Home_get = False Then Exit Sub
        ' A fresh table is made each time, so rows from an earlier load are not mixed in.
        mdtbSNAME = New DataTable
        With gobjSNAME
            ' The company is set in the shared object before the fetch is handed the new table.
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .fncその他名_DataTable_Get(mdtbSNAME)
        End With
    End Sub
#End Region

End Module
