' Runs a sales-monitor output program. It opens the shared database objects, loads a
' screen-definition XML into the global item tables, then shows the range-entry form modally as
' the working screen. That form raises events back into this class. A function-key event checks
' the entry, copies the ranges into the detail form's parameters and shows that form. It then
' takes the detail (M) and tender (T) tables and previews, prints, writes a PDF or writes a CSV.
' Tender rows are summed per slip into gdtbTender, which filters M by tender number and supplies
' the seller for each CSV line.
Option Strict Off
Option Explicit On

Imports System.Data.OracleClient
Imports DataDynamics.ActiveReports

''' <summary>
''' Main form of the program, though it is never used as a visible screen of its own. Load prepares
''' global state, Shown hands control to gFrmプリント範囲 through ShowDialog, and FormClosed tears
''' everything down. Most state lives in module-level globals (gobjCommDB, gudt項目Data, gDBTableM and
''' others) rather than in this class.
''' </summary>
Public Class mFrmMT0504A
#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' Process entry point; STAThread is needed because Windows Forms dialogs, including the modal
    ''' range and report forms opened later, require a single-threaded apartment.
    ''' </summary>
    <System.STAThread()> _
    Public Shared Sub Main()

        System.Windows.Forms.Application.Run(New mFrmMT0504A)

    End Sub

    ''' <summary>
    ''' Designer constructor; InitializeComponent must run before Load, because Load and Shown touch
    ''' Me.ProductVersion and Me.Enabled.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#End Region

#Region "定数宣言"
    ''' <summary>
    ''' Path relative to the application folder; subXml_画面定義_Read prefixes gstrAPL_PATH, so the file
    ''' is looked for under the program's own INI subfolder. The same relative value is handed to
    ''' the range form in Shown.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT0504A_売上モニター.xml"
#End Region

#Region "変数宣言"
    ''' <summary>
    ''' True only when Load opened the connection itself; FormClosed uses it so that a connection
    ''' that was already open before this form is left open.
    ''' </summary>
    Private mblnDBOpen As Boolean

    '画面定義ＸＭＬ用
    Dim mstrXml画面定義_File As String
    ''' <summary>
    ''' Encoding used both to read and to write the screen-definition XML, so a file created by
    ''' subXML_NoFile reads back with the same byte encoding.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Each member holds one comma-separated definition row, not a single value. Field 0 of every
    ''' row is a placeholder that the parsers skip. subXml_to_項目Data splits each row and routes it
    ''' by position into the item, checkbox, radio or report-header tables.
    ''' </summary>
    Structure XmlData
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xml年月日５ As String
        Dim Xml店舗１ As String
        Dim Xmlテンダー As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String
    End Structure
    ''' <summary>
    ''' Filled either by deserializing the XML file or by the defaults in subXML_NoFile; Shown reads
    ''' its printer member for the header panel.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    ''' <summary>
    ''' Built once for the XmlData structure and reused for both Deserialize and Serialize, so the
    ''' member names above are also the XML element names in the file.
    ''' </summary>
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    '売上モニター用
    Private mdecRec_Cnt As Decimal = 0
    ''' <summary>
    ''' Row count of gDBTableM after filtering and sorting; zero makes Fncデータ取得実行 report no data and
    ''' return False.
    ''' </summary>
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    ''' <summary>
    ''' Raw command-line text captured in Load; subXml_to_項目Data splits it on commas into
    ''' gudtCommandData.
    ''' </summary>
    Private mstrCommand As String
    ''' <summary>
    ''' Last item number passed to gFrmプリント範囲_Got, so a repeated focus event for the same item is
    ''' ignored.
    ''' </summary>
    Private mintBakGot_e As Integer

    ' 共通マスタ画面起動用
    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False
#End Region
#Region "フォームロードイベント"
    ''' <summary>
    ''' Runs after the range form has closed and this form is closing. It writes the operator code,
    ''' level and last CSV folder back into the shared settings before psb共通終了 is called, then
    ''' releases every shared object.
    ''' </summary>
    Private Sub mFrmMT0504A_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Zero-pads the operator to five digits, so 42 is stored as "00042"; the operator may have
        ' been changed in the range form (see case 1 in gFrmプリント範囲_Out).
        gobjCommDB.Xml初期設定.Xml担当者 = Format$(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format$(gintIni担当Level, "0")
        ' gstrIniCSV_WRITE_PATHLast is updated by a successful CSV write, so the folder last
        ' written to is what gets saved here.
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()
        ' The connection is closed only when Load opened it; one that was already open when Load
        ' ran is left open.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        ' Clearing the globals after the connection is closed means no later event can reach a
        ' shared object through these references.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSyohn = Nothing
        gobjKyaku = Nothing
        gobjSNAME = Nothing
        gobjEOSCD = Nothing

        gFrmMs_Get = Nothing
        gFrmモニター明細 = Nothing
        gFrmプリント範囲 = Nothing


    End Sub
    ''' <summary>
    ''' Prepares everything Shown relies on. The order is: common start, connection, connection
    ''' sharing, settings, screen definition, system master, lookup values, date settings. Any
    ''' failure in the common start or the database open ends the process at once with End.
    ''' </summary>
    Private Sub mFrmMT0504A_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Version text shown later in header slot 2 of the range form.
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath()
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' pfc共通開始 must succeed before any database work; on failure the message is shown and End
        ' stops the whole process without running FormClosed.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。" & "強制終了いたします。")
            End
        End If

        ' If the shared connection is closed, gobjCommDB opens it and this form owns it. Otherwise
        ' the existing connection is pushed into gobjCommDB and mblnDBOpen stays False, so
        ' FormClosed will not close it.
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。" & "強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If
        ' Every master-access object and sub-form receives the same connection and the same
        ' gobjCommDB, so all queries in the run share one session.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKyaku.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        gobjEOSCD.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrmモニター明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKyaku.mobjcommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB
        gobjEOSCD.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '基本データ設定
        gobjCommDB.pfcGetSysdate()                                  'システム日付取得
        ' The start date and time from the database clock are replaced near the end of Load by the
        ' local clock values.
        gintSTART_Date = gobjCommDB.mintSYSDATE                     '開始時日付
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time                '開始時時刻
        '基本データ設定
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        ' Settings arrive as strings; CInt, CLng and CBool throw on non-numeric text, so a
        ' malformed setting stops Load with an exception rather than a default.
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)

        ' Captured before subXml_画面定義_Read, because subXml_to_項目Data splits this text into
        ' gudtCommandData at the end of its run.
        mstrCommand = Command()

        'XML画面定義Read
        subXml_画面定義_Read()

        'システムマスタ設定
        gobjSystm.subシステム_Clear_All()
        ' The system master is read for the configured company only. Its fiscal-start and cutoff
        ' values go into gint期首 and gint締日 for the date-management object.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        With gobjSystm
            ' The address is the two trimmed address parts joined with no separator.
            gstrSysADDR = .mudtSYSTM(0).mstrADDR1.Trim & .mudtSYSTM(0).mstrADDR2.Trim
            gstrSysNM = .mudtSYSTM(0).mstrNM
            gstrSysTel = .mudtSYSTM(0).mstrTEL
        End With

        '帳票用
        gintIniCYOUAI = 0
        ' Each lookup below has the same shape: set company, main 999 and a sub code, call
        ' fncその他名_get, and on success copy VALUE1 into a global. A failed lookup leaves the global
        ' at the value it had before, which for the later groups is the 0 set just above them.
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 28
            If .fncその他名_get() = True Then
                gintIniCYOUAI = .mudtSNAME(0).mdecVALUE1
            End If

            '数量少数
            .mudtSNAME(0).mlngSUB = 34
            ' The company and main code from the previous lookup are still in element 0, so only
            ' the sub code is changed here.
            If .fncその他名_get() = True Then
                gint数量少数桁 = .mudtSNAME(0).mdecVALUE1
            End If

        End With
        gintSyohnTenpoLock = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get() = True Then
                gintSyohnTenpoLock = .mudtSNAME(0).mdecVALUE1
            End If
        End With
        ' The value is copied into the product object as well as the global, so product lookups
        ' during the CSV write see it.
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock

        ' gintEOSCD = 1 later makes Shown build the EOSCD table and makes the CSV write add an
        ' EOSCD column.
        gintEOSCD = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 73
            If .fncその他名_get() = True Then
                gintEOSCD = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        ' gintTaxFree = 1 adds the tax-free columns to the CSV, asks the detail form for the extra
        ' tax-free fields, and enables the destination-store filter in subモニター明細_共通項目作成.
        gintTaxFree = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 319
            If .fncその他名_get() = True Then
                gintTaxFree = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        '日付管理
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日
        ' These overwrite the database-clock values set earlier in Load with the local clock,
        ' formatted as yyyyMMdd and HHmmss digits.
        gintSTART_Date = Format$(Now, "yyyyMMdd")                     '開始時日付
        gintSTART_Time = Format$(Now, "HHmmss")                       '開始時時刻
        ' Cached product and customer history tables are emptied so that nothing from earlier use
        ' of the globals carries over into this run.
        gdtbSyohn_H.Clear()
        gdtbKyaku_H.Clear()

    End Sub
#End Region
    ''' <summary>
    ''' Configures the range form and shows it modally; everything the user does happens inside that
    ''' ShowDialog through the events wired here. When it returns, this form re-enables itself and
    ''' closes, which ends the application.
    ''' </summary>
    Private Sub FrmMT0504A_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        '売上確定選択画面
        With gFrmプリント範囲
            '印字用
            AddHandler .Frmプリント範囲_ShownGo, AddressOf Me.gFrmプリント範囲_ShownGo       '起動後最初に行う処理
            ' Each AddHandler routes one range-form event to a public or private method of this
            ' class; the range form identifies the item or key by the integer it passes.
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf Me.gFrmプリント範囲_Disp_New_Go   '非表示⇒表示処理
            AddHandler .Frmプリント範囲_Out, AddressOf Me.gFrmプリント範囲_Out               '連絡Local関数
            AddHandler .Frmプリント範囲_TxtIn, AddressOf Me.gFrmプリント範囲_TxtIn           'TextChange関数
            AddHandler .Frmプリント範囲_Lost, AddressOf Me.gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf Me.gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf Me.gFrmプリント範囲_TxtChg                 '商品項目のみ
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf Me.gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf Me.gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf Me.gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf Me.gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf Me.gFrmプリント範囲_Chk2Chg
            '共通マスタ検索画面起動用
            '該当するPGのファイル、名称を入れます
            .mstr画面定義_File = mstr画面定義_File
            .gudtCommandData = New Frmプリント範囲.mFrmプリント範囲.Command項目(gudtCommandData.Length) {}
            ' Arrays are reference types, so after these assignments the range form and this class
            ' share the same item arrays. A change made on either side, such as the default check
            ' set below, is seen by both.
            .gudtCommandData = gudtCommandData

            .gudtチェックボックス項目Data = New Frmプリント範囲.mFrmプリント範囲.チェックボックス項目(gudtチェックボックス項目Data.Length) {}
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            .gudtラジオボックス項目Data = New Frmプリント範囲.mFrmプリント範囲.チェックボックス項目(gudtラジオボックス項目Data.Length) {}
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            .gudt項目Data = New Frmプリント範囲.mFrmプリント範囲.項目(gudt項目Data.Length) {}
            .gudt項目Data = gudt項目Data

            ' The title comes from the Memo1 field of definition row 0 (the Xmlタイトル row), trimmed
            ' at the end.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            ' The window caption is the program ID followed by the title with both full-width and
            ' half-width spaces removed; a title "売上 モニター" gives "売上モニター".
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
            With .CntHP
                .mcntHP_Init()
                .mcntHP_NAME(0) = gHeaderTitle
                .mcntHP_NAME(1) = gstrIni名称
                .mcntHP_NAME(2) = gstrVER

                .mcntHP_NAME(3) = "店舗番号:"
                .mcntHP_NAME(4) = Format(gintIni店舗, "####0")
                .mcntHP_NAME(5) = "端末番号:"
                .mcntHP_NAME(6) = Format(gintIni端末, "####0")
                .mcntHP_NAME(7) = "担当者:"
                .mcntHP_NAME(8) = Format(glngIni担当者, "####0")

                ' The printer name goes into header slot 11 only when the definition names one;
                ' otherwise the slot keeps whatever mcntHP_Init left there.
                If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                    .mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
                End If

                '再表示
                .mcntHP_Disp()
            End With
            'Ｆキー設定
            With .CntFP
                ' The function-key panel is reset and then filled slot by slot; a slot's enabled
                ' flag, key label, caption and colours are set together.
                .mcntFP_Init()
                ' Slot 0 is enabled although it has no label.
                .mcntFPintF_FUNC(0) = True
                'F1 終了
                .mcntFPintF_FUNC(1) = True
                .mcntFPstrL_NAME(1) = "F1"
                .mcntFPstrB_NAME(1) = "終了"
                .mcntFPcolBColor(1) = Color.LightCoral
                .mcntFPcolFColor(1) = Color.Black

                .mcntFPintF_FUNC(3) = False
                .mcntFPstrL_NAME(3) = "F3"
                .mcntFPstrB_NAME(3) = "中止"
                .mcntFPcolBColor(3) = Color.LightPink
                .mcntFPcolFColor(3) = Color.Red

                ''画面用
                .mcntFPintF_FUNC(5) = True
                .mcntFPstrL_NAME(5) = "F5"
                .mcntFPstrB_NAME(5) = "表示"
                .mcntFPcolBColor(5) = gcolB表示
                .mcntFPcolFColor(5) = gcolF表示

                ''即印字
                .mcntFPintF_FUNC(6) = True
                .mcntFPstrL_NAME(6) = "F6"
                .mcntFPstrB_NAME(6) = "即印字"
                .mcntFPcolBColor(6) = gcolB即印字
                .mcntFPcolFColor(6) = gcolF即印字

                ''PDF
                .mcntFPintF_FUNC(7) = True
                .mcntFPstrL_NAME(7) = "F7"
                .mcntFPstrB_NAME(7) = "ＰＤＦ"
                .mcntFPcolBColor(7) = gcolBＰＤＦ
                .mcntFPcolFColor(7) = gcolFＰＤＦ

                ''CSV
                .mcntFPintF_FUNC(8) = True
                .mcntFPstrL_NAME(8) = "F8"
                .mcntFPstrB_NAME(8) = "ＣＳＶ"
                .mcntFPcolBColor(8) = gcolBＣＳＶ
                .mcntFPcolFColor(8) = gcolFＣＳＶ
                ''再分析
                .mcntFPintF_FUNC(9) = False
                .mcntFPstrL_NAME(9) = "F9"
                .mcntFPstrB_NAME(9) = "再分析"
                .mcntFPcolBColor(9) = gcolBＣＳＶ
                .mcntFPcolFColor(9) = gcolFＣＳＶ
                ''実行
                .mcntFPintF_FUNC(12) = False
                .mcntFPstrL_NAME(12) = "F12"
                .mcntFPstrB_NAME(12) = "実行"
                .mcntFPcolBColor(12) = System.Drawing.Color.White
                .mcntFPcolFColor(12) = System.Drawing.Color.Black
                ''担当者
                .mcntFPintF_FUNC(13) = False
                .mcntFPstrL_NAME(13) = "F1 "
                .mcntFPstrB_NAME(13) = "担当者"
                .mcntFPcolBColor(13) = System.Drawing.Color.LightGray
                .mcntFPcolFColor(13) = System.Drawing.Color.Black
                ''設定
                .mcntFPintF_FUNC(17) = False
                .mcntFPstrL_NAME(17) = "F5 "
                .mcntFPstrB_NAME(17) = "設定"
                .mcntFPcolBColor(17) = System.Drawing.Color.LightGray
                .mcntFPcolFColor(17) = System.Drawing.Color.Black
            End With

            Dim i As Integer
            ' Copies the panel's enabled flags for keys 1 to 24 into the range form's Fkey array.
            ' The explicit assignments below then override some of them: F3, F13 and F17 end up
            ' enabled and F12 disabled.
            For i = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next i
            '再表示
            .CntFP.cntsubFP_Disp(1)

            ' Cleared so the first focus-loss event runs its normal path; gFrmプリント範囲_Lost also
            ' clears this after every call.
            .mblnChk_Cancel = False
            .glngIni担当者 = glngIni担当者
            ' Shows the operator zero-padded to five digits here, while the earlier header setup
            ' used the "####0" format without leading zeros.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(12) = False
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()

            'コマンドライン処理
            subCommand_処理()

            ' Pre-checks the first box of checkbox group 1; because the array is shared, this also
            ' changes the global array.
            .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True

            .gblnSNAME_Home_get = True
            subGetSnameNM()

            ' The EOSCD table is built only when the lookup at Load returned 1; otherwise
            ' gdtbEOSCD is left untouched.
            If gintEOSCD = 1 Then
                SubEOSCD_初期処理()
            End If

            ' Creates the schema of gdtbTender. It must run once, before any data fetch, because
            ' SubgDBTableT_To_gdtbTender and the tender filter use its six-column primary key.
            ' Adding the same column names a second time would throw.
            SubgdtbTender_Set()

            ' Blocks until the range form closes; every print, PDF and CSV action runs inside this
            ' call.
            .ShowDialog()
            ' A disabled form ignores Close under Mono, and the designer makes this one disabled.
            Me.Enabled = True
            Me.Close()
        End With


    End Sub
    ''' <summary>
    ''' Sets the processing type from the first command-line field. An empty field gives 0, and Val
    ''' reads the leading digits, so "3" gives 3 and a non-numeric field gives 0.
    ''' </summary>
    Private Sub subCommand_処理()
        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = Val(gudtCommandData(1).mstrCommand)
        End If

    End Sub
#Region "EOSCDテーブル作成"

    ''' <summary>
    ''' Defines the EOSCD table and then fills it; the table must exist before the fill because
    ''' Rows.Find needs its primary key.
    ''' </summary>
    Private Sub SubEOSCD_初期処理()
        SubEOSCD_Table_Set()       '固定自動採番用テーブル
        SubEOSCD_Table_Get()       '固定自動採番用検索
    End Sub
    Private Sub SubEOSCD_Table_Set()
        ' The primary key is (TENPO, SYOHN), so each store and product pair can hold only one
        ' EOSCD row.
        Dim cols(1) As DataColumn
        '主キー設定
        cols(0) = gdtbEOSCD.Columns.Add("TENPO", GetType(Integer))
        cols(1) = gdtbEOSCD.Columns.Add("SYOHN", GetType(Long))
        gdtbEOSCD.Columns("TENPO").DefaultValue = 0
        gdtbEOSCD.Columns("SYOHN").DefaultValue = 0
        gdtbEOSCD.PrimaryKey = cols
        '以降データ項目
        gdtbEOSCD.Columns.Add("SIIRE", GetType(Integer))
        gdtbEOSCD.Columns("SIIRE").DefaultValue = 0
        gdtbEOSCD.Columns.Add("EOSCD", GetType(Long))
        gdtbEOSCD.Columns("EOSCD").DefaultValue = 0
    End Sub

    '********************************************************************************
    '*  機能：EOSCD_Table_Get
    '********************************************************************************
    Private Sub SubEOSCD_Table_Get()
        ' Reads the company's EOSCD rows into a temporary table and copies them into gdtbEOSCD
        ' keyed by store and product. Rows arrive with the product in column JAN and are stored
        ' under SYOHN. If the read fails, gdtbEOSCD stays empty.
        Dim dtb As New DataTable
        Dim intLoop1 As Integer
        Dim intSIIRE As Integer
        Dim intTENPO As Integer
        Dim lngEOSCD As Long
        Dim lngSYOHN As Long
        Dim objects(1) As Object
        Dim dtnewRow As DataRow
        Dim dtFindRow As DataRow
        With gobjEOSCD
            .mintKaisya = gintIni会社
            If .fncSQL_DataTable_Index_Get(dtb) = True Then
                For intLoop1 = 0 To dtb.Rows.Count - 1
                    dtnewRow = dtb.Rows(intLoop1)
                    intTENPO = dtnewRow.Item("TENPO")                  '店舗
                    lngSYOHN = dtnewRow.Item("JAN")                    '商品
                    intSIIRE = dtnewRow.Item("SIIRE")                  '仕入先
                    lngEOSCD = dtnewRow.Item("EOSCD")                  'EOSCD
                    '検索test
                    objects(0) = intTENPO
                    objects(1) = lngSYOHN
                    ' The key values must be in primary-key order: store first, then product.
                    dtFindRow = gdtbEOSCD.Rows.Find(objects)
                    ' Only the first row for a key is kept; a later row with the same store and
                    ' product is skipped. If the source holds (3, 4901234567890) twice with
                    ' different EOSCD values, only the first EOSCD is stored.
                    If dtFindRow Is Nothing Then
                        'データがない場合
                        dtFindRow = gdtbEOSCD.NewRow
                        dtFindRow.Item("TENPO") = intTENPO
                        dtFindRow.Item("SYOHN") = lngSYOHN
                        dtFindRow.Item("SIIRE") = intSIIRE
                        dtFindRow.Item("EOSCD") = lngEOSCD
                        gdtbEOSCD.Rows.Add(dtFindRow)
                    End If
                Next intLoop1
            End If
        End With
    End Sub
#End Region
    ''' <summary>
    ''' Loads the screen definition and turns it into the global item tables. If the file is
    ''' missing, a default definition is written to disk and used. If the file exists but cannot be
    ''' read, a message is shown and the form is closed.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        '20080418 最悪の場合にはXMLファイルを作成する処理を追加
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        ' The full path is the application folder plus the relative path in mstr画面定義_File.
        If System.IO.File.Exists(mstrXml画面定義_File) Then

            ' Read with Shift_JIS to match how subXML_NoFile writes the file.
            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' Deserializing replaces the whole structure, so any element absent from the file
                ' leaves that member Nothing; subXml_to_項目Data skips some such rows by testing for
                ' Nothing.
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                sr.Close()

                ' Parsing happens inside the Try, so a row with too few fields or a non-numeric
                ' field is reported through the same error message as a bad XML file.
                subXml_to_項目Data()

            Catch oExcept As Exception
                ' On any failure the reader is closed and Close() is called. The message comes
                ' from gobjCommDB and is shown only if message lookup 90 succeeds.
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr.Close()
                Close()
            End Try
        Else
            ' The defaults are written to disk first and then parsed, so the next start reads the
            ' file instead of rebuilding it.
            Call subXML_NoFile()
            subXml_to_項目Data()
        End If

    End Sub

    ''' <summary>
    ''' Fills every definition row with built-in text and writes it to the definition file,
    ''' overwriting nothing because this runs only when the file is absent. The first row is a
    ''' column legend only; subXml_to_項目Data never parses Xml名称.
    ''' </summary>
    Private Sub subXML_NoFile()
        ' Legend for the item rows below: after the placeholder come name, flag, key, X, Y, index,
        ' tab stop, home, order, note flag, note text, to-box flag, initial from, initial to, max
        ' bytes, copy flag and two memos. That gives 19 fields, read as indexes 1 to 18 by
        ' sub各項目定義変換処理.
        Me.mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       " _
                           & ",NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' The title row: its Memo1 field (index 17) becomes gHeaderTitle in Shown.
        Me.mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,売上モニター                                        ,                  ,"
        Me.mXml画面定義.Xml店舗 = "Dummy,売上店舗*:     ,0001,003,0220,0110,0001,0001,0003,00000,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,売上店舗を設定してください。　０－９９９９９                   ,                  ,"
        Me.mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        Me.mXml画面定義.Xml日付 = "Dummy,処理日*:       ,0001,001,0220,0160,0002,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000088888888,0000000010,00000001,範囲日付を設定してください。                                   ,                  ,"
        Me.mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        Me.mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0200,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        Me.mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0000,006,0220,0250,0000,0000,0005,00000,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        Me.mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0210,0000,0000,0008,00000,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        Me.mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0350,0000,0000,0009,00000,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        Me.mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00000,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"

        Me.mXml画面定義.Xml得意先 = "Dummy,顧客*:       ,0001,012,0220,0210,0003,0001,0022,00000,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        Me.mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0001,011,0220,0460,0008,0001,0014,00000,0000,担当者　　            ,000000001,0000000000000,9999999999999,0000000013,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"

        Me.mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00000,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        Me.mXml画面定義.Xml委託 = "Dummy,取引区分 :     ,0001,019,0220,0260,0004,0001,0999,00000,0001,1:売上 2:返品　　　　 ,000000001,0000000000001,0000000000002,0000000001,00000000,売上区分を設定してください　１or２　             　　　,                  ,"
        Me.mXml画面定義.Xmlレポート = "Dummy,伝票番号 : ,0001,015,0220,0360,0006,0001,0999,00000,0000,伝票番号              ,000000001,000000000000 ,0000009999999,0000000008,00000000,対象伝票番号を設定してください。　０－９９９９９９９９  　　       ,                  ,"
        Me.mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0001,020,0220,0310,0005,0001,0999,00000,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        Me.mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00000,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        Me.mXml画面定義.Xmlカラー = "Dummy,会社*:   　　,0000,021,0220,0220,0000,0000,1391,00000,0000,会社　　　            ,000000001,0000000000000,0000000009999,0000000003,00000001,会社番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        Me.mXml画面定義.Xmlサイズ = "Dummy,船名*:   　　,0000,021,0220,0270,0000,0000,1392,00000,0000,船名　                ,000000001,0000000000000,0000000009999,0000000003,00000001,船名番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        Me.mXml画面定義.Xml季節 = "Dummy,部署*:     　　,0000,021,0220,0320,0000,0000,1393,00000,0000,部署　　              ,000000001,0000000000000,0000000009999,0000000001,00000001,部署番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        Me.mXml画面定義.Xml年月日 = "Dummy,  伝票日付*: ,0000,001,0220,0410,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000000,伝票日付を設定してください。                                 ,                  ,"
        Me.mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        Me.mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        Me.mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        Me.mXml画面定義.Xml年月日５ = "Dummy,年月日５*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        Me.mXml画面定義.Xml店舗１ = "Dummy,移動先店舗*: ,0000,003,0220,0210,0000,0000,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,移動先店舗を設定してください。　０－９９９９９                   ,                  ,"

        Me.mXml画面定義.Xmlテンダー = "Dummy,テンダー*: ,0001,003,0220,0410,0007,0001,1307,00001,0000,テンダー              ,000000001,0000000000001,0000000000010,0000000003,00000000,テンダーを設定してください。　０－９９９                   ,                  ,"
        ' Checkbox rows hold a placeholder, flag, group caption, group X, Y, width and height,
        ' then eight groups of (enabled, X, Y, label) at indexes 7, 11, 15 and so on up to 35.
        Me.mXml画面定義.Xmlチェック1 = "Dummy,0,区分選択  　,220,500,590,062,1,100,024,取置中　,1,250,024,引渡済み,1,400,024,取消済み,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        Me.mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        ' Radio rows use the same layout as checkbox rows; the leading full-width space lands in
        ' field 0, which is never read.
        Me.mXml画面定義.Xmlラジオ1 = "　Dummy,0,縦軸項目　　,820,100,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        Me.mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,010,100,200,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        Me.mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

        ' Report header rows hold a label in field 0 and up to 30 column captions. Row B (index 2)
        ' supplies the CSV heading captions in fncCSV_Write_All.
        Me.mXml画面定義.Xml帳票ヘッダーA = "帳表 ,伝票日付,時刻,Reg,伝票番号,区分,得意先,販売者,行,商品コード,仕入先,部門,名　称,数量,原単価,売単価,値引,売上合計,税抜売上,原価合計,担当者,客層,免税区分,免税金額,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーB = "CSV  ,伝票日付,時刻,Reg,伝票番号,区分,得意先,販売者,行,商品コード,仕入先,部門,名　称,数量,原単価,売単価,値引,売上合計,税抜売上,原価合計,担当者,客層コード,客層,免税区分,免税金額,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーC = "Dummy,合計数量,合計金額,入金１,金額１,入金２,金額２,入金３,金額３,入金４,金額４,入金５,金額５,,,,,,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xmlプリンター = ""


        '20080418 ファイル書き込み
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        ' The stream is closed right after serializing, so the file is complete before anything
        ' else reads it.
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()

    End Sub
    ''' <summary>
    ''' Splits each definition row on commas and stores it by fixed index into gudt項目Data (0 to 24,
    ''' 27, 28), the checkbox groups (1 and 2), the radio groups (1 to 3) and the report headers (1
    ''' to 4). It then reads the printer name and splits the command line into gudtCommandData.
    ''' Indexes 25 and 26 of gudt項目Data are not set here.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        '##入力ヘッダー名称
        gudt項目Data(0).mintHome = 14

        Dim splitText() As String

        '##タイトル
        splitText = Split((mXml画面定義.Xmlタイトル), ",")
        ' Row 0 is the title; its Home field, parsed here, replaces the 14 set just above.
        sub各項目定義変換処理(splitText, 0)

        '##店舗
        splitText = Split((mXml画面定義.Xml店舗), ",")
        sub各項目定義変換処理(splitText, 1)

        '##年月
        splitText = Split((mXml画面定義.Xml年月), ",")
        sub各項目定義変換処理(splitText, 2)

        '##日付
        splitText = Split((mXml画面定義.Xml日付), ",")
        sub各項目定義変換処理(splitText, 3)

        '##大分類
        splitText = Split((mXml画面定義.Xml大分類), ",")
        sub各項目定義変換処理(splitText, 4)

        '##分類
        splitText = Split((mXml画面定義.Xml分類), ",")
        sub各項目定義変換処理(splitText, 5)

        '##部門
        splitText = Split((mXml画面定義.Xml部門), ",")
        sub各項目定義変換処理(splitText, 6)

        '##仕入先
        splitText = Split((mXml画面定義.Xml仕入先), ",")
        sub各項目定義変換処理(splitText, 7)

        '##メーカー
        splitText = Split((mXml画面定義.Xmlメーカー), ",")
        sub各項目定義変換処理(splitText, 8)

        '##商品
        splitText = Split((mXml画面定義.Xml商品), ",")
        sub各項目定義変換処理(splitText, 9)

        '##得意先
        splitText = Split((mXml画面定義.Xml得意先), ",")
        sub各項目定義変換処理(splitText, 10)

        '##担当者
        splitText = Split((mXml画面定義.Xml担当者), ",")
        sub各項目定義変換処理(splitText, 11)

        '##クラス
        splitText = Split((mXml画面定義.Xmlクラス), ",")
        sub各項目定義変換処理(splitText, 12)

        '##取引区分
        splitText = Split((mXml画面定義.Xml委託), ",")
        sub各項目定義変換処理(splitText, 13)

        '##伝票番号
        splitText = Split((mXml画面定義.Xmlレポート), ",")
        sub各項目定義変換処理(splitText, 14)

        '##レジ
        splitText = Split((mXml画面定義.Xmlレジ), ",")
        sub各項目定義変換処理(splitText, 15)

        '##品番
        splitText = Split((mXml画面定義.Xml品番), ",")
        sub各項目定義変換処理(splitText, 16)

        '##カラー
        splitText = Split((mXml画面定義.Xmlカラー), ",")
        sub各項目定義変換処理(splitText, 17)

        '##サイズ
        splitText = Split((mXml画面定義.Xmlサイズ), ",")
        sub各項目定義変換処理(splitText, 18)

        '##季節
        splitText = Split((mXml画面定義.Xml季節), ",")
        sub各項目定義変換処理(splitText, 19)

        '##年月日
        splitText = Split((mXml画面定義.Xml年月日), ",")
        sub各項目定義変換処理(splitText, 20)
        splitText = Split((mXml画面定義.Xml年月日２), ",")
        sub各項目定義変換処理(splitText, 21)
        splitText = Split((mXml画面定義.Xml年月日３), ",")
        sub各項目定義変換処理(splitText, 22)

        splitText = Split((mXml画面定義.Xml年月日４), ",")
        sub各項目定義変換処理(splitText, 23)

        ' For a String, "= Nothing" is also true for an empty string, so a missing or empty row
        ' leaves item 24 as it was instead of failing on the split.
        If mXml画面定義.Xml年月日５ = Nothing Then
        Else
            splitText = Split((mXml画面定義.Xml年月日５), ",")
            sub各項目定義変換処理(splitText, 24)
        End If

        '##１店舗コード
        If mXml画面定義.Xml店舗１ = Nothing Then
        Else
            ' The destination-store row goes into index 27, which subモニター明細_共通項目作成 reads only when
            ' gintTaxFree is 1.
            splitText = Split((mXml画面定義.Xml店舗１), ",")
            sub各項目定義変換処理(splitText, 27)
        End If

        ' The tender row goes into index 28; its initial range comes from fields 13 and 14 like
        ' every other numeric item.
        If mXml画面定義.Xmlテンダー = Nothing Then
        Else
            splitText = Split((mXml画面定義.Xmlテンダー), ",")
            sub各項目定義変換処理(splitText, 28)
        End If
        'サークルチェックボックス
        splitText = Split((mXml画面定義.Xmlチェック1), ",")
        ' Checkbox and radio rows use their own parsers because their layout differs from the item
        ' rows.
        subチェックボックス定義変換処理(splitText, 1)
        splitText = Split((mXml画面定義.Xmlチェック2), ",")
        subチェックボックス定義変換処理(splitText, 2)

        'ラジオボックス
        splitText = Split((mXml画面定義.Xmlラジオ1), ",")
        subラジオボックス定義変換処理(splitText, 1)
        splitText = Split((mXml画面定義.Xmlラジオ2), ",")
        subラジオボックス定義変換処理(splitText, 2)
        splitText = Split((mXml画面定義.Xmlラジオ3), ",")
        subラジオボックス定義変換処理(splitText, 3)
        '帳票用
        '帳票項目
        splitText = Split((mXml画面定義.Xml帳票ヘッダーA), ",")
        ' Headers are stored at 1 to 4; the CSV heading reads index 2, which comes from
        ' Xml帳票ヘッダーB.
        sub帳票ヘッダー項目定義変換処理(splitText, 1)
        splitText = Split((mXml画面定義.Xml帳票ヘッダーB), ",")
        sub帳票ヘッダー項目定義変換処理(splitText, 2)
        splitText = Split((mXml画面定義.Xml帳票ヘッダーC), ",")
        sub帳票ヘッダー項目定義変換処理(splitText, 3)
        splitText = Split((mXml画面定義.Xml帳票ヘッダーD), ",")
        sub帳票ヘッダー項目定義変換処理(splitText, 4)
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        '##コマンド
        splitText = Split((mstrCommand), ",")
        ' Empty command text still yields one empty field, because VB Split returns a single empty
        ' element for an empty string; that sets gudtCommandData(1) to "" and subCommand_処理 then
        ' gives 0.
        subＣｏｍｍａｎｄ項目定義変換処理(splitText)

    End Sub

#Region "ラジオ、チェックボックスデータ定義書込み処理"

    '********************************************************************************
    '*  機能：Xml_to_項目Data処理（full数字）
    '********************************************************************************
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal i As Integer)
        ' Requires at least 39 fields (indexes 0 to 38); a shorter row throws IndexOutOfRange,
        ' which subXml_画面定義_Read reports as a definition error.
        gudtチェックボックス項目Data(i).mintFlag = CInt(strData(1))
        gudtチェックボックス項目Data(i).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(i).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(i).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(i).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(i).mintSizeHeight = CInt(strData(6))
        ' Enable flags go through CBool, so "1" becomes True and "0" becomes False. For the first
        ' group's default, "1,100,024,取置中" gives enabled, X 100, Y 24 and the trimmed label 取置中.
        gudtチェックボックス項目Data(i).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(i).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(i).mintchkNm1_Y = CInt(strData(9))
        gudtチェックボックス項目Data(i).mstrchkNm1 = strData(10).Trim
        gudtチェックボックス項目Data(i).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(i).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(i).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(i).mstrchkNm2 = strData(14).Trim
        gudtチェックボックス項目Data(i).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(i).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(i).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(i).mstrchkNm3 = strData(18).Trim
        gudtチェックボックス項目Data(i).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(i).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(i).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(i).mstrchkNm4 = strData(22).Trim
        gudtチェックボックス項目Data(i).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(i).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(i).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(i).mstrchkNm5 = strData(26).Trim
        gudtチェックボックス項目Data(i).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(i).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(i).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(i).mstrchkNm6 = strData(30).Trim
        gudtチェックボックス項目Data(i).mblnchkNm7Flag = CBool(strData(31))
        gudtチェックボックス項目Data(i).mintchkNm7_X = CInt(strData(32))
        gudtチェックボックス項目Data(i).mintchkNm7_Y = CInt(strData(33))
        gudtチェックボックス項目Data(i).mstrchkNm7 = strData(34).Trim
        gudtチェックボックス項目Data(i).mblnchkNm8Flag = CBool(strData(35))
        gudtチェックボックス項目Data(i).mintchkNm8_X = CInt(strData(36))
        gudtチェックボックス項目Data(i).mintchkNm8_Y = CInt(strData(37))
        gudtチェックボックス項目Data(i).mstrchkNm8 = strData(38).Trim
    End Sub
    ''' <summary>
    ''' Same field layout and length rule as the checkbox parser, stored into the radio table
    ''' instead. For Xmlラジオ2's first option, "1,040,040,日 次" gives enabled, X 40, Y 40 and label "日
    ''' 次".
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal i As Integer)
        gudtラジオボックス項目Data(i).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(i).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(i).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(i).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(i).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(i).mintSizeHeight = CInt(strData(6))
        gudtラジオボックス項目Data(i).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(i).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(i).mintchkNm1_Y = CInt(strData(9))
        gudtラジオボックス項目Data(i).mstrchkNm1 = strData(10).Trim
        gudtラジオボックス項目Data(i).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(i).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(i).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(i).mstrchkNm2 = strData(14).Trim
        gudtラジオボックス項目Data(i).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(i).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(i).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(i).mstrchkNm3 = strData(18).Trim
        gudtラジオボックス項目Data(i).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(i).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(i).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(i).mstrchkNm4 = strData(22).Trim
        gudtラジオボックス項目Data(i).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(i).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(i).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(i).mstrchkNm5 = strData(26).Trim
        gudtラジオボックス項目Data(i).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(i).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(i).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(i).mstrchkNm6 = strData(30).Trim
        gudtラジオボックス項目Data(i).mblnchkNm7Flag = CBool(strData(31))
        gudtラジオボックス項目Data(i).mintchkNm7_X = CInt(strData(32))
        gudtラジオボックス項目Data(i).mintchkNm7_Y = CInt(strData(33))
        gudtラジオボックス項目Data(i).mstrchkNm7 = strData(34).Trim
        gudtラジオボックス項目Data(i).mblnchkNm8Flag = CBool(strData(35))
        gudtラジオボックス項目Data(i).mintchkNm8_X = CInt(strData(36))
        gudtラジオボックス項目Data(i).mintchkNm8_Y = CInt(strData(37))
        gudtラジオボックス項目Data(i).mstrchkNm8 = strData(38).Trim

    End Sub

#End Region
#Region "各関数定義!"
    '********************************************************************************
    '*  機能：Xml_to_項目Data処理（full数字）
    '********************************************************************************
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal i As Integer)
        ' Field 0 (the placeholder) is skipped, and fields 1 to 18 must all be present. Numeric
        ' fields go through CInt or CLng, so padded text such as "0220" becomes 220.
        gudt項目Data(i).mstrName = strData(1)
        gudt項目Data(i).mintFlag = CInt(strData(2))
        gudt項目Data(i).mintKey = CInt(strData(3))
        gudt項目Data(i).mintPosX = CInt(strData(4))
        gudt項目Data(i).mintPosY = CInt(strData(5))
        gudt項目Data(i).mintIndex = CInt(strData(6))
        gudt項目Data(i).mintTabStop = CInt(strData(7))
        gudt項目Data(i).mintHome = CInt(strData(8))
        gudt項目Data(i).mintOrder = CInt(strData(9))
        gudt項目Data(i).mintNoteFlag = CInt(strData(10))
        gudt項目Data(i).mstrNoteContents = strData(11)
        ' The to-box flag is honoured only for flag 1. For the default 店舗 row, flag "0001" keeps
        ' to-box flag 1, while the 年月 row's flag "0000" forces it to 0.
        If gudt項目Data(i).mintFlag = 1 Then
            gudt項目Data(i).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(i).mintToTxtFlag = 0
        End If
        '品番は文字列のまま
        If i = 16 Then
            ' Item 16 keeps its initial range as text; its default upper bound "zzzzzzzzzzzzzzz"
            ' is not numeric, and CLng would throw on it.
            gudt項目Data(i).mstrInitFrom = strData(13)
            gudt項目Data(i).mstrInitTo = strData(14).Trim
        Else
            ' All other items parse their range as Long; the 商品 default "9999999999999" needs Long
            ' because it exceeds the Integer range.
            gudt項目Data(i).mlngInitFrom = CLng(strData(13))
            gudt項目Data(i).mlngInitTo = CLng(strData(14))
        End If
        gudt項目Data(i).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(i).mintCopyFlag = CInt(strData(16))
        gudt項目Data(i).mstrMemo1 = strData(17)
        gudt項目Data(i).mstrMemo2 = strData(18)

    End Sub
    ''' <summary>
    ''' Copies the first five comma-separated command-line fields into gudtCommandData slots 1 to 5.
    ''' Fields beyond the fifth are ignored, and slots for missing fields keep their earlier values.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim i As Integer

        For i = 0 To strData.GetUpperBound(0)
            Select Case i

                Case 0
                    gudtCommandData(1).mstrCommand = strData(i)

                Case 1
                    gudtCommandData(2).mstrCommand = strData(i)

                Case 2
                    gudtCommandData(3).mstrCommand = strData(i)

                Case 3
                    gudtCommandData(4).mstrCommand = strData(i)

                Case 4
                    gudtCommandData(5).mstrCommand = strData(i)

            End Select
        Next


    End Sub
    ''' <summary>
    ''' Field 0 is trimmed, so "CSV  " becomes "CSV"; fields 1 to 30 are stored untrimmed, so a row
    ''' needs at least 31 fields.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal i As Integer)

        gudt帳票ヘッダー項目Data(i).mstrHeaderNm0 = strData(0).Trim
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm30 = strData(30)

    End Sub
#End Region
#Region "CSV出力用　public関数"
    ''' <summary>
    ''' Defines gdtbTender as one row per slip and tender type, keyed by store, calendar date,
    ''' register, kind, slip number and DKUBN. Each new column defaults to 0 (MEMO1 to ""), so
    ''' SubDate_Set can add to KOSU, KINGAKU, MEN_TAI and MEN_KIN on a fresh row without null
    ''' checks.
    ''' </summary>
    Private Sub SubgdtbTender_Set()
        Dim cols(5) As DataColumn
        '主キー設定
        cols(0) = gdtbTender.Columns.Add("TENPO", GetType(Integer))
        cols(1) = gdtbTender.Columns.Add("S_DATE", GetType(Integer))
        cols(2) = gdtbTender.Columns.Add("REGNO", GetType(Long))
        cols(3) = gdtbTender.Columns.Add("KUBN", GetType(Integer))
        cols(4) = gdtbTender.Columns.Add("DENP", GetType(Integer))
        cols(5) = gdtbTender.Columns.Add("DKUBN", GetType(Integer))
        gdtbTender.Columns("TENPO").DefaultValue = 0
        gdtbTender.Columns("S_DATE").DefaultValue = 0
        gdtbTender.Columns("REGNO").DefaultValue = 0
        gdtbTender.Columns("KUBN").DefaultValue = 0
        gdtbTender.Columns("DENP").DefaultValue = 0
        gdtbTender.Columns("DKUBN").DefaultValue = 0
        ' Rows.Find on this table needs all six key values in this exact order.
        gdtbTender.PrimaryKey = cols
        '以降データ項目
        gdtbTender.Columns.Add("KOSU", GetType(Decimal))
        gdtbTender.Columns("KOSU").DefaultValue = 0
        gdtbTender.Columns.Add("KINGAKU", GetType(Decimal))
        gdtbTender.Columns("KINGAKU").DefaultValue = 0
        gdtbTender.Columns.Add("MEMO1", GetType(String))
        gdtbTender.Columns("MEMO1").DefaultValue = ""
        gdtbTender.Columns.Add("HANBAI", GetType(Long))
        gdtbTender.Columns("HANBAI").DefaultValue = 0
        gdtbTender.Columns.Add("MEN_TAI", GetType(Decimal))
        gdtbTender.Columns("MEN_TAI").DefaultValue = 0
        gdtbTender.Columns.Add("MEN_KIN", GetType(Decimal))
        gdtbTender.Columns("MEN_KIN").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' Rebuilds gdtbTender from gDBTableT on every data fetch. Only rows with DKUBN up to 10 or
    ''' exactly 82 are kept, and rows sharing the six key values are folded into one row by
    ''' SubDate_Set.
    ''' </summary>
    Private Sub SubgDBTableT_To_gdtbTender()
        Dim dRow_new As DataRow
        Dim Find_Row As DataRow
        Dim intLoop1 As Integer
        Dim Row_Count As Integer = gDBTableT.Rows.Count - 1
        Dim findObj(5) As Object
        ' Emptied first, so totals from a previous fetch are not added to this one.
        gdtbTender.Clear()
        Dim dRow As DataRow
        For intLoop1 = 0 To Row_Count
            ' A row with DKUBN 0 to 10 or 82 passes; 11 to 81 and anything above 82 are dropped.
            dRow = gDBTableT.Rows(intLoop1)
            '画面で指定した集計項目を設定
            'データの整理
            If CInt(dRow("DKUBN")) <= 10 Or CInt(dRow("DKUBN")) = 82 Then
                '検索test
                findObj(0) = CInt(dRow("TENPO"))
                findObj(1) = CInt(dRow("S_DATE"))
                findObj(2) = CInt(dRow("REGNO"))
                findObj(3) = CInt(dRow("KUBN"))
                findObj(4) = CInt(dRow("DENP"))
                findObj(5) = CInt(dRow("DKUBN"))
                ' The key values go through CInt. A REGNO beyond the Integer range would throw
                ' here even though the column is Long.
                Find_Row = gdtbTender.Rows.Find(findObj)
                If Find_Row Is Nothing Then
                    'データがない場合
                    dRow_new = gdtbTender.NewRow
                    dRow_new.Item("TENPO") = CInt(dRow.Item("TENPO"))
                    dRow_new.Item("S_DATE") = CInt(dRow.Item("S_DATE"))
                    dRow_new.Item("REGNO") = CInt(dRow.Item("REGNO"))
                    dRow_new.Item("KUBN") = CInt(dRow.Item("KUBN"))
                    dRow_new.Item("DENP") = CInt(dRow.Item("DENP"))
                    dRow_new.Item("DKUBN") = CInt(dRow.Item("DKUBN"))
                    ' The new row is filled before it is added, so its default zeros are the
                    ' starting totals.
                    SubDate_Set(dRow_new, dRow)
                    gdtbTender.Rows.Add(dRow_new)
                Else
                    '取得レコードあり
                    SubDate_Set(Find_Row, dRow)
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Adds one gDBTableT row into its gdtbTender row. DKUBN 0 rows supply quantity, amount, memo
    ''' and seller; any other DKUBN adds DATA1 to the amount; DKUBN 82 also adds to the two tax-free
    ''' totals. FindRow is changed in place.
    ''' </summary>
    Private Sub SubDate_Set(ByRef FindRow As DataRow, ByVal Row As DataRow)
        If CInt(Row.Item("DKUBN")) = 0 Then
            ' Two DKUBN 0 rows for the same slip with DATA2 of 1 and 2 and DATA3 of 100 and 250
            ' leave KOSU 3 and KINGAKU 350.
            FindRow.Item("KOSU") = CDec(FindRow.Item("KOSU")) + CDec(Row.Item("DATA2"))
            FindRow.Item("KINGAKU") = CDec(FindRow.Item("KINGAKU")) + CDec(Row.Item("DATA3"))

            ' A blank or NULL MEMO1 does not overwrite one already stored from an earlier row of
            ' the same slip.
            If String.IsNullOrEmpty(Row.Item("MEMO1").ToString.Trim) Then
            Else
                FindRow.Item("MEMO1") = CStr(Row.Item("MEMO1"))
            End If
            ' The seller is overwritten, not summed, so the last DKUBN 0 row read for the slip
            ' wins; the CSV reads it through a DKUBN 0 lookup.
            FindRow.Item("HANBAI") = CLng(Row.Item("DATA12"))
        Else
            ' For a non-zero DKUBN only KINGAKU grows, so a slip with one tender row of DATA1 500
            ' under DKUBN 3 gets a DKUBN 3 row with KINGAKU 500.
            FindRow.Item("KINGAKU") = CDec(FindRow.Item("KINGAKU")) + CDec(Row.Item("DATA1"))
            If CInt(Row.Item("DKUBN")) = 82 Then
                FindRow.Item("MEN_TAI") = CDec(FindRow.Item("MEN_TAI")) + CDec(Row.Item("DATA9"))
                FindRow.Item("MEN_KIN") = CDec(FindRow.Item("MEN_KIN")) + CDec(Row.Item("DATA3"))
            End If
        End If
    End Sub
#End Region
#Region "各イベント発生処理ルーチン!"

#Region "プリント範囲画面! gFrmプリント範囲"
#Region "売上確定修正画面"
    '↓↓↓↓↓↓↓↓フォームのイベントは、個別にバックグラウンドで処理を行う↓↓↓↓↓↓↓↓↓
    '処理をすると共に、フォーム側にこの内容を戻します
#Region "プリント範囲画面  gFrmプリント範囲"
    ''' <summary>
    ''' Handler for the range form's text-input event; only the case 99 branch exists, and it does
    ''' nothing.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Select Case e
            Case 99
        End Select
    End Sub
    ''' <summary>
    ''' Runs once after the range form first shows. It sets the input limits for the trade-kind and
    ''' tender boxes, hides the destination-store controls when gintTaxFree is 1, puts today into
    ''' both date boxes as yyyy/MM/dd, refreshes the header and focuses the store box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲

            ' The trade-kind boxes accept 1 to 2, matching the 1:売上 2:返品 note in the default
            ' definition.
            .txt委託From.NnsMinValue = 1
            .txt委託From.NnsMaxValue = 2
            .txt委託From.NnsMsg = "入力数値は 1or2 です。"
            .txt委託To.NnsMinValue = 1
            .txt委託To.NnsMaxValue = 2
            .txt委託To.NnsMsg = "入力数値は 1or2 です。"
            ' Tender boxes accept 1 to 10. Fncテンダーチェック later loops over this From–To range,
            ' matching the DKUBN values kept in gdtbTender.
            .txtテンダーFrom.NnsMinValue = 1
            .txtテンダーFrom.NnsMaxValue = 10
            .txtテンダーFrom.NnsMsg = "入力数値は 1or10 です。"
            .txtテンダーTo.NnsMinValue = 1
            .txtテンダーTo.NnsMaxValue = 10
            .txtテンダーTo.NnsMsg = "入力数値は 1or10 です。"

            If gintTaxFree = 1 Then
                .cbo店舗１from.Visible = False
                .cbo店舗１To.Visible = False
                .lbl店舗１NmFrom.Visible = False
                .lbl店舗１NmTo.Visible = False
            End If

            '初期表示
            .txt日付From.Text = Format$(Now, "yyyy/MM/dd")
            ' Both ends start at today, so a fetch without edits covers one day.
            .txt日付To.Text = Format$(Now, "yyyy/MM/dd")
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()
            .txt店舗From.Focus()

        End With

    End Sub

    ''' <summary>
    ''' Sets focus when the range form is shown again. With processing store 99999 and the store
    ''' item enabled (flag 1), focus goes to the store box; otherwise it goes to the start date.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()
        With gFrmプリント範囲

            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                    .txt店舗From.SelectAll()
                Else
                    .txt日付From.Focus()
                    .txt日付From.SelectAll()
                End If
            Else
                .txt日付From.Focus()
                .txt日付From.SelectAll()
            End If

        End With

    End Sub
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

        With gFrmプリント範囲
            Select Case e

                Case Else
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Handler for focus loss. It returns at once if the range form has already been released, and
    ''' it always clears the cancel flag afterwards, so a cancel suppresses at most one focus-loss
    ''' event.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲
            If .mblnChk_Cancel = True Then
            Else
                Select Case e
                    Case Else
                End Select

            End If
            .mblnChk_Cancel = False

        End With

    End Sub
    ''' <summary>
    ''' Stores the selected option number of radio group 1 in gintRbn1_Type; the Select branches do
    ''' nothing.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        gintRbn1_Type = e
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub
    ''' <summary>
    ''' Stores radio group 2's selection in gintRbn2_Type; no other work is done.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        gintRbn2_Type = e
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub
    ''' <summary>
    ''' Stores radio group 3's selection in gintRbn3_Type; no other work is done.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        gintRbn3_Type = e
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub
    ''' <summary>
    ''' Checkbox-change handlers for groups 1 and 2 run an empty Select and change no state.
    ''' </summary>
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub
    ''' <summary>
    ''' Focus handler: the same item number twice in a row returns at once. A new number is
    ''' remembered, and its Select does nothing.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        If mintBakGot_e = e Then
            Exit Sub
        End If
        mintBakGot_e = e
        With gFrmプリント範囲
            Select Case e
                Case Else
            End Select
        End With

    End Sub
    ''' <summary>
    ''' Asks the user for a CSV destination through gobjCommDB and, on status 0, writes the file.
    ''' Status 1, 2 and any other value only show their message in the key panel. After a successful
    ''' write, the chosen folder is remembered as the last CSV folder, which FormClosed saves.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intStatus As Integer
        '開始表示
        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ' Title and default file name drop full-width and half-width spaces from the title; a
        ' title "売上 モニター" suggests "売上モニター_" plus the program ID and ".csv".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' With the last-folder setting at 1, the dialog starts in the folder used last time;
        ' otherwise it starts in the configured CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status
        Dim blnBookWrite As Boolean
        Select Case intStatus
            Case 0
                '開始表示
                With gobjCommDB
                    If .FncGET_MSG(26, 26) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                blnBookWrite = fncCSV_Write_All()
                If blnBookWrite Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    ' Only a successful write updates the remembered folder, so a cancelled or
                    ' failed run keeps the earlier folder.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select

    End Sub
    ''' <summary>
    ''' Writes one CSV line per gDBTableM row, after a title line and a heading line whose columns
    ''' must match the data columns one for one. That includes the optional EOSCD column when
    ''' gintEOSCD is 1 and the two tax-free columns when gintTaxFree is 1. Returns False and logs if
    ''' any exception occurs.
    ''' </summary>
    Private Function fncCSV_Write_All() As Boolean
        Dim blnColumnFind As Boolean
        fncCSV_Write_All = True

        Dim WriteCount As Integer = 0
        Dim dRow As DataRow
        Dim strData As String
        Dim strDKey As String = Nothing
        Dim strtDKey As String = Nothing
        Dim objFind(5) As Object
        Dim strHANBAI As String = Nothing
        Dim strKUBUN As String
        Dim dRowKyaku As DataRow
        Dim dRowT As DataRow

        Try
            ' The file is written with the system default code page, not the Shift_JIS used for
            ' the definition XML; the Using block releases the file even when a row throws.
            Using objWriter As New System.IO.StreamWriter(gobjCommDB.mstrCSV_Write_File_Name, False, System.Text.Encoding.Default)

                '見出し名称
                objWriter.WriteLine(Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf)
                '見出しタイトル
                strData = ""
                Dim ii2 As Integer
                ii2 = 2
                ' Heading captions come from report header row 2, Xml帳票ヘッダーB. Store code and store
                ' name are fixed text added ahead of them.
                strData = "店舗コード,店舗名称,"
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm1 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm2 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm3 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm4 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm5 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm6 & ","
                ' The seller caption uses Nm7 only when Nm20 is set; otherwise the fixed text 販売者
                ' is written in that position.
                If gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm20 <> Nothing Then
                    strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm7 & ","
                Else
                    strData = strData & "販売者,"
                End If
                strData = strData & "エラー,"
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm8 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm9 & ","
                ' Adds the EOSCD heading in the same position where the data line inserts the
                ' EOSCD value, between product code and supplier.
                If gintEOSCD = 1 Then
                    strData = strData & "EOSCD " & ","
                End If
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm10 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm11 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm12 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm13 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm14 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm15 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm16 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm17 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm18 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm19 & ","
                If gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm20 <> Nothing Then
                    strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm20 & ","
                Else
                    strData = strData & "担当者,"
                End If
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm21 & ","
                strData = strData & gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm22 & ","
                ' The tax-free headings fall back to fixed text when the definition leaves Nm23 or
                ' Nm24 blank.
                If gintTaxFree = 1 Then
                    If Trim(gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm23) = Nothing Then
                        strData = strData & "免税区分" & ","
                    Else
                        strData = strData & Trim(gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm23) & ","
                    End If
                    If Trim(gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm24) = Nothing Then
                        strData = strData & "免税金額" & ","
                    Else
                        strData = strData & Trim(gudt帳票ヘッダー項目Data(ii2).mstrHeaderNm24) & ","
                    End If

                End If

                objWriter.WriteLine(strData)

                ' Progress maximum is the row count of gDBTableM, and each row advances the
                ' counter by one.
                gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gDBTableM.Rows.Count
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = WriteCount
                fncCSV_Write_All = True

                For Each dRow In gDBTableM.Rows

                    WriteCount = WriteCount + 1
                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = WriteCount
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                    'サーバー上のデータを出力する
                    strData = ""
                    ' The data columns are store, store name, slip date, time, register, slip,
                    ' kind, customer, seller, error mark, line, product, optional EOSCD, supplier,
                    ' department, name, quantity, cost price, sale price, discount, sales total,
                    ' sales without tax, cost total, operator, customer-type code and name, then
                    ' the optional tax-free pair.
                    strData = strData & dRow("TENPO").ToString & ","                                 '店舗
                    strData = strData & FncTenpo_Nm_Get(dRow("TENPO")) & ","                        '店舗名称
                    strData = strData & dRow("DDATE").ToString & ","                              '伝票日付
                    strData = strData & Format(CInt(dRow("UTIME")), "0") & ","                    '時刻
                    strData = strData & dRow("REGNO").ToString & ","                                 'レジ
                    strData = strData & dRow("DENP").ToString & ","                                  '伝票番号
                    ' Kind 1 is written as 売上, kind 2 as 返品, and any other value as an empty
                    ' field.
                    Select Case CInt(dRow("KUBN"))
                        Case 1
                            strKUBUN = "売上"
                        Case 2
                            strKUBUN = "返品"
                        Case Else
                            strKUBUN = ""
                    End Select
                    strData = strData & strKUBUN & ","                                                 '区分
                    strData = strData & dRow("KYAKU").ToString & ","                                  '得意先
                    '####キーの設定
                    strDKey = Format(dRow("S_DATE"), "00000000") & Format(dRow("TENPO"), "00000") & Format(dRow("REGNO"), "0000") & Format(dRow("KUBN"), "00") & Format(dRow("KYAKU"), "0000000000000") & Format(dRow("DDATE"), "00000000") & Format(dRow("DENP"), "00000000")
                    ' The slip key is fixed-width, for example S_DATE 8, TENPO 5, REGNO 4, KUBN 2,
                    ' KYAKU 13, DDATE 8 and DENP 8 digits, 48 characters in all. The seller lookup
                    ' runs only when the key differs from the previous row's. Rows are sorted by
                    ' store, date, register, kind, slip and line, so the lines of one slip reuse
                    ' one lookup.
                    If strtDKey <> strDKey Then
                        objFind(0) = dRow("TENPO")
                        objFind(1) = dRow("S_DATE")
                        objFind(2) = dRow("REGNO")
                        objFind(3) = dRow("KUBN")
                        objFind(4) = dRow("DENP")
                        objFind(5) = 0
                        ' '検索test
                        dRowT = gdtbTender.Rows.Find(objFind)
                        ' Looks up the DKUBN 0 tender row of the slip; a slip with no such row
                        ' gets seller "0".
                        If dRowT Is Nothing Then
                            strHANBAI = "0"
                        Else
                            strHANBAI = dRowT("HANBAI").ToString
                        End If
                        strtDKey = strDKey
                    End If
                    strData = strData & strHANBAI & ","

                    ' A DELDATE of 99999999 marks the line with エラー; any other value leaves the
                    ' field empty.
                    If CInt(dRow("DELDATE")) = 99999999 Then
                        strData = strData & "エラー" & ","
                    Else
                        strData = strData & "" & ","
                    End If
                    strData = strData & dRow("GYO").ToString & ","                                  '行数１
                    strData = strData & dRow("JAN").ToString & ","                                   '商品
                    If gintEOSCD = 1 Then
                        strData = strData & Format(FncEOSCD_Get(dRow("TENPO"), dRow("JAN")), "#0") & ","        'EOSCD
                    End If
                    strData = strData & dRow("SIIRE").ToString & ","                                 '仕入
                    strData = strData & dRow("BUMON").ToString & ","                                 '部門

                    ' A product code of 0 takes the department name for the name column; any other
                    ' code reads the product master for that store and code.
                    If CLng(dRow("JAN")) = 0 Then
                        strData = strData & fncBUMON_Nm_Get(CInt(dRow("BUMON"))) & ","                        '部門名称
                    Else
                        '商品マスタから商品名取得処理()
                        gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
                        ' The product object's data array is replaced for every line, so element 0
                        ' holds only this lookup. A failed lookup writes message 87 if that
                        ' message exists; otherwise no name field is written for that line.
                        With gobjSyohn
                            .mudtSYOHN(0).mintKAISYA = gintIni会社
                            .mudtSYOHN(0).mintTENPO = dRow("TENPO")
                            .mudtSYOHN(0).mlngCD = dRow("JAN")
                            blnColumnFind = gobjSyohn.fnc商品_get()
                            If blnColumnFind Then
                                strData = strData & .mudtSYOHN(0).mstrNM & ","
                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(87, 87) Then
                                        strData = strData & .mstrMsg_1 & ","
                                    End If
                                End With
                            End If
                        End With
                    End If
                    strData = strData & dRow("KOSU").ToString & ","                                  '数量
                    ' With the cost-display setting at 0, cost price and cost total are written as
                    ' empty fields, keeping the column count unchanged.
                    If gintIni下代表示 = 0 Then
                        strData = strData & "" & ","
                    Else
                        strData = strData & dRow("DKINS").ToString & ","                                  '原単価
                    End If
                    strData = strData & dRow("URKINS").ToString & ","                                  '売単価
                    strData = strData & dRow("NEBKS").ToString & ","                                  '値引
                    strData = strData & dRow("URKEIS").ToString & ","                                  '売上合計
                    strData = strData & dRow("URKEI").ToString & ","                                  '税抜売上
                    If gintIni下代表示 = 0 Then
                        strData = strData & "" & ","
                    Else
                        strData = strData & dRow("DKEI").ToString & ","                                  '原価合計
                    End If
                    strData = strData & dRow("TANTO").ToString & ","                                   '担当者
                    '客層を取得
                    Dim objKyaku(9) As Object
                    ' The customer-type row is found in gDBTableT with a ten-value key (company,
                    ' date, store, register, kind, customer, slip date, slip, 1, 0). Rows.Find
                    ' requires gDBTableT's primary key to have exactly these ten columns in this
                    ' order.
                    objKyaku(0) = gintIni会社
                    objKyaku(1) = dRow("S_DATE")                          'ｶﾚﾝﾀﾞｰ日
                    objKyaku(2) = dRow("TENPO")                          '店舗
                    objKyaku(3) = dRow("REGNO")                               'レジ
                    objKyaku(4) = dRow("KUBN")                          '区分
                    objKyaku(5) = dRow("KYAKU")                        '得意先
                    objKyaku(6) = dRow("DDATE")                          '伝票日付
                    objKyaku(7) = dRow("DENP")                          '伝票
                    objKyaku(8) = 1
                    objKyaku(9) = 0
                    dRowKyaku = gDBTableT.Rows.Find(objKyaku)
                    If dRowKyaku Is Nothing Then
                        strData = strData & ","
                        strData = strData & ","
                    Else
                        ' When no row is found, two empty fields keep the columns aligned;
                        ' otherwise the code and its name from the name table (main code 20) are
                        ' written.
                        strData = strData & CStr(CLng(dRowKyaku("KYKSO"))) & ","
                        strData = strData & FncSNAME_Get(20, CLng(dRowKyaku("KYKSO"))) & ","
                    End If
                    ' MENKUBN and MEN_KIN are formatted with "0", so fractional amounts are
                    ' rounded to whole numbers in the CSV.
                    If gintTaxFree = 1 Then
                        strData = strData & Format$(dRow("MENKUBN"), "0") & ","                                   '免税区分
                        strData = strData & Format$(dRow("MEN_KIN"), "0") & ","                                   '免税金額
                    End If
                    objWriter.WriteLine(strData)

                Next dRow

                objWriter.Close()

            End Using

            fncCSV_Write_All = True

        Catch oExcept As Exception
            ' The log entry names the target file; the user sees message 20 when it exists, and
            ' the function returns False so the caller leaves the remembered folder unchanged.
            gobjCommDB.psbログ出力ERR(gstrPGMID, "書出しエラー" & gobjCommDB.mstrCSV_Write_File_Name, Nothing)
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_All = False
        End Try
    End Function
    ''' <summary>
    ''' Dispatches the range form's function keys: 17 opens the settings form, 1 stores the operator
    ''' and closes both forms, and 5, 6, 7 and 8 check the entry, fetch the data and then preview,
    ''' print, write a PDF or write a CSV. A new report form is created on each call and shown at
    ''' most once.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim clsPrint As New mFrmRptPrint
        Dim intStatus As Integer
        Dim objFrm As FrmMT0504A_設定

        With gFrmプリント範囲
            '開始表示
            .CntFP.mcntFPintPbar(0) = 20
            ' The progress bar and message are reset before any key is handled; the maximum of 20
            ' is only a starting value, which the CSV write later replaces.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e
                Case 17 '設定
                    ' The settings form is modal; after it closes, the key panel is redrawn.
                    objFrm = New FrmMT0504A_設定
                    objFrm.ShowDialog()
                    objFrm = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case 1 '終了
                    '担当者cd設定
                    glngIni担当者 = .glngIni担当者
                    ' The operator code entered in the range form is copied back first, so
                    ' FormClosed saves the latest value.
                    .Close()
                    Me.Close()
                Case 5 '表示
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then
                            ' gintPrintType is set just before the report form opens: 1 for the
                            ' display key, 2 for immediate print, 3 for PDF.
                            gintPrintType = 1
                            clsPrint.ShowDialog()
                            clsPrint = Nothing
                        End If
                    End If
                ' Messages 24 and 25 bracket the print dialog, and Refresh makes the start message
                ' visible before the modal report form opens.
                Case 6 '確定印字
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then
                            gintPrintType = 2
                            With gobjCommDB
                                If .FncGET_MSG(24, 24) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()
                            clsPrint.ShowDialog()
                            clsPrint = Nothing
                            With gobjCommDB
                                If .FncGET_MSG(25, 25) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                Case 7 'ＰＤＦ書出し
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' The report form opens for the PDF only when the file dialog returned
                            ' status 0; any other status leaves only the message set by
                            ' subPDFFile_Out.
                            intStatus = subPDFFile_Out()
                            If intStatus = 0 Then
                                gintPrintType = 3
                                clsPrint.ShowDialog()
                                clsPrint = Nothing
                            End If
                        Else
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                ' The CSV is written only after the same check and fetch as the other output keys,
                ' so it always reflects the current range.
                Case 8 'ＣＳＶ書出し
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then
                            subＣＳＶ書出処理()
                        End If
                    End If
            End Select
        End With
        e = 0

    End Sub

    Private Function fnc実行条件チェック() As Boolean
        ' Returns False and shows message 17 when the range form has flagged an input error;
        ' otherwise it returns True.
        fnc実行条件チェック = True
        With gFrmプリント範囲
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
        End With
    End Function


#End Region
#Region "モニター明細照会画面 gFrmモニター明細"
    ''' <summary>
    ''' Copies the range form's entries into the detail form's gPara基本 filters. For most items, flag
    ''' 0 means no filter, and flags 10 or 11 use the multi-select list. Otherwise a full range
    ''' (From 0 and To at or above the item's maximum) adds no filter. Any other range sets the
    ''' where flag and the bounds, with the From value used for both ends when the item has no
    ''' to-box.
    ''' </summary>
    Private Sub subモニター明細_共通項目作成()
        Dim lngDDATEFROM As Long
        Dim lngDDATETO As Long
        With gFrmモニター明細
            ' Store handling: flag 0 adds no filter. A processing store of 99999 lets the user
            ' choose stores. Any other processing store fixes the filter to that single store,
            ' whatever was typed.
            If gudt項目Data(1).mintFlag = 0 Then

            ElseIf gintIni処理店舗 = 99999 Then

                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                    sub店舗_範囲_To_集計()
                Else
                    ' Store From 0 and To 99999 or more turns the filter off; From 10 and To 20
                    ' filters stores 10 to 20. CLng throws on an empty box.
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                    End If

                End If
            Else
                .gPara基本(3).blnWhereFlag = True
                .gPara基本(3).lngFrom = gintIni処理店舗
                .gPara基本(3).lngTo = gintIni処理店舗
            End If


            ' Removing the slashes turns yyyy/MM/dd text into a yyyyMMdd number through the
            ' implicit conversion allowed by Option Strict Off.
            lngDDATEFROM = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            ' The end date is read only when the date item has a to-box; otherwise it stays 0 and
            ' the single date is used as both bounds below.
            If gudt項目Data(3).mintToTxtFlag = 1 Then
                lngDDATETO = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")
            End If


            ' The date filter applies only when the date item's flag is 1.
            If gudt項目Data(3).mintFlag = 1 Then
                If lngDDATEFROM = 0 And lngDDATETO >= 99999999 Then
                Else
                    .gPara基本(1).blnWhereFlag = True
                    If gudt項目Data(3).mintToTxtFlag = 1 Then
                        .gPara基本(1).lngFrom = lngDDATEFROM
                        .gPara基本(1).lngTo = lngDDATETO
                    Else
                        .gPara基本(1).lngFrom = lngDDATEFROM
                        .gPara基本(1).lngTo = lngDDATEFROM
                    End If
                End If
            End If

            ' Each block below maps a definition item to a parameter slot: 大分類 4→4, 分類 5→5, 部門
            ' 6→6, 仕入先 7→7, メーカー 8→8, クラス 12→9, 商品 9→10, 担当者 11→11, 得意先 10→12, 取引区分 13→18, 伝票
            ' 14→20, レジ 15→15, 季節 19→30, 移動先店舗 27→43.
            If gudt項目Data(4).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    If gudt項目Data(4).mintToTxtFlag = 1 Then
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                    Else
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類From.Text)
                    End If
                End If
            End If

            If gudt項目Data(5).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    If gudt項目Data(5).mintToTxtFlag = 1 Then
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                    Else
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類From.Text)
                    End If
                End If
            End If

            ' For 部門, From 10 with no to-box gives the filter 10 to 10, and From 0 To 9999 gives
            ' no filter.
            If gudt項目Data(6).mintFlag = 0 Then
            ElseIf gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                sub部門_範囲_To_集計()
            Else
                If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                Else
                    .gPara基本(6).blnWhereFlag = True
                    If gudt項目Data(6).mintToTxtFlag = 1 Then
                        .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                    Else
                        .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                    End If
                End If

            End If

            If gudt項目Data(7).mintFlag = 0 Then
            ElseIf gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then
                sub仕入先_範囲_To_集計()
            Else
                If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                Else
                    .gPara基本(7).blnWhereFlag = True
                    If gudt項目Data(7).mintToTxtFlag = 1 Then
                        .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                    Else
                        .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
                    End If
                End If
            End If

            If gudt項目Data(8).mintFlag = 0 Then
            ElseIf gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                subメーカー_範囲_To_集計()
            Else
                If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                Else
                    .gPara基本(8).blnWhereFlag = True
                    If gudt項目Data(8).mintToTxtFlag = 1 Then
                        .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                    Else
                        .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(12).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(12).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                    Else
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    End If
                End If
            End If

            ' The product filter applies for any non-zero flag, unlike most items, which need flag
            ' 1.
            If gudt項目Data(9).mintFlag = 0 Then
            Else
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(9).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                    Else
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
                    End If
                End If
            End If

            If gudt項目Data(11).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(11).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                    Else
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
                    End If
                End If
            End If

            If gudt項目Data(10).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(10).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                    Else
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                    End If
                End If
            End If
            If gudt項目Data(13).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then
                Else
                    .gPara基本(18).blnWhereFlag = True
                    If gudt項目Data(13).mintToTxtFlag = 1 Then
                        .gPara基本(18).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(18).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
                    Else
                        .gPara基本(18).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(18).lngTo = CLng(gFrmプリント範囲.txt委託From.Text)
                    End If
                End If
            End If
            If gudt項目Data(14).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    If gudt項目Data(14).mintToTxtFlag = 1 Then
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレポートTo.Text)
                    Else
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                    End If
                End If
            End If
            If gudt項目Data(15).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(15).blnWhereFlag = True
                    If gudt項目Data(15).mintToTxtFlag = 1 Then
                        .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                    Else
                        .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(19).mintFlag = 0 Then
            ElseIf gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                sub季節_範囲_To_集計()
            Else
                If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 9999 Then
                Else
                    .gPara基本(30).blnWhereFlag = True
                    If gudt項目Data(19).mintToTxtFlag = 1 Then
                        .gPara基本(30).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        .gPara基本(30).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                    Else
                        .gPara基本(30).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        .gPara基本(30).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                    End If
                End If
            End If
            ' The destination-store filter is considered only when the tax-free setting is 1.
            If gintTaxFree = 1 Then
                If gudt項目Data(27).mintFlag = 1 Then          '追加　1310
                    If CLng(gFrmプリント範囲.txt店舗１From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗１To.Text) >= 99999 Then
                    Else
                        .gPara基本(43).blnWhereFlag = True
                        If gudt項目Data(27).mintToTxtFlag = 1 Then
                            .gPara基本(43).lngFrom = CLng(gFrmプリント範囲.txt店舗１From.Text)
                            .gPara基本(43).lngTo = CLng(gFrmプリント範囲.txt店舗１To.Text)
                        Else
                            .gPara基本(43).lngFrom = CLng(gFrmプリント範囲.txt店舗１From.Text)
                            .gPara基本(43).lngTo = CLng(gFrmプリント範囲.txt店舗１From.Text)
                        End If
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the detail form's store list from the store-selection form: each selected entry's
    ''' code is appended in order, and the count is kept in mintTENPO_Free_MAX. With four entries
    ''' where only positions 0 and 2 are selected, the list holds those two codes and the count is
    ''' 2.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()

        Dim intLoop1 As Integer
        Dim WKintCnt As Integer
        Dim WKintMAXcnt As Integer
        WKintMAXcnt = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrmモニター明細
            WKintCnt = -1
            .gPara基本(3).blnWhereFlag = True
            ' ReDim to -1 leaves an empty array. If nothing is selected, the list stays empty with
            ' count 0 while the where flag is still set.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            For intLoop1 = 0 To WKintMAXcnt - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intLoop1).blnTSEL = True Then
                    WKintCnt = WKintCnt + 1
                    .mintTENPO_Free_MAX = WKintCnt + 1
                    ReDim Preserve .mudtTENPO_SET(WKintCnt)
                    .mudtTENPO_SET(WKintCnt) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intLoop1).intCd
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same rebuild as the store list, for departments, into mudtBUMON_SET and mintBUMON_Free_MAX
    ''' with filter slot 6.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()

        Dim intLoop1 As Integer
        Dim WKintCnt As Integer
        Dim WKintMAXcnt As Integer
        WKintMAXcnt = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrmモニター明細
            WKintCnt = -1
            .gPara基本(6).blnWhereFlag = True
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            For intLoop1 = 0 To WKintMAXcnt - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intLoop1).blnBSEL = True Then
                    WKintCnt = WKintCnt + 1
                    .mintBUMON_Free_MAX = WKintCnt + 1
                    ReDim Preserve .mudtBUMON_SET(WKintCnt)
                    .mudtBUMON_SET(WKintCnt) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intLoop1).intCd
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Same rebuild for suppliers into mudtSIIRE_SET with filter slot 7.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()

        Dim intLoop1 As Integer
        Dim WKintCnt As Integer
        Dim WKintMAXcnt As Integer
        WKintMAXcnt = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrmモニター明細
            WKintCnt = -1
            .gPara基本(7).blnWhereFlag = True
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True
            For intLoop1 = 0 To WKintMAXcnt - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intLoop1).blnSEL = True Then
                    WKintCnt = WKintCnt + 1
                    .mintSIIRE_Free_MAX = WKintCnt + 1
                    ReDim Preserve .mudtSIIRE_SET(WKintCnt)
                    .mudtSIIRE_SET(WKintCnt) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intLoop1).intCd
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same rebuild for makers into mudtMAKER_SET with filter slot 8.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()

        Dim intLoop1 As Integer
        Dim WKintCnt As Integer
        Dim WKintMAXcnt As Integer
        WKintMAXcnt = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrmモニター明細
            WKintCnt = -1
            .gPara基本(8).blnWhereFlag = True
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True
            For intLoop1 = 0 To WKintMAXcnt - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLoop1).blnSEL = True Then
                    WKintCnt = WKintCnt + 1
                    .mintMAKER_Free_MAX = WKintCnt + 1
                    ReDim Preserve .mudtMAKER_SET(WKintCnt)
                    .mudtMAKER_SET(WKintCnt) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLoop1).intCd
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same rebuild for seasons into mudtKISETU_SET, setting the where flag of slot 29, while the
    ''' range form of this item writes slot 30 in subモニター明細_共通項目作成.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()

        Dim intLoop1 As Integer
        Dim WKintCnt As Integer
        Dim WKintMAXcnt As Integer
        WKintMAXcnt = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrmモニター明細
            WKintCnt = -1
            .gPara基本(29).blnWhereFlag = True
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True
            For intLoop1 = 0 To WKintMAXcnt - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intLoop1).blnSEL = True Then
                    WKintCnt = WKintCnt + 1
                    .mintKISETU_Free_MAX = WKintCnt + 1
                    ReDim Preserve .mudtKISETU_SET(WKintCnt)
                    .mudtKISETU_SET(WKintCnt) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intLoop1).intCd
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Asks for the PDF destination through the same gobjCommDB file dialog used for CSV, shows the
    ''' message for the returned status and passes that status back; only 0 lets the caller continue
    ''' to the report form.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim intStatus As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        ' The PDF dialog always starts in the configured PDF folder; unlike the CSV, no last
        ' folder is remembered.
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()
        intStatus = gobjCommDB.mintCSV_Write_Status
        Select Case intStatus
            Case 0
                With gobjCommDB
                    If .FncGET_MSG(29, 29) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select
        subPDFFile_Out = intStatus
    End Function

    ''' <summary>
    ''' Fetches and prepares the output data. It resets and fills the detail form's parameters,
    ''' shows that form and takes its M and T tables. It then builds gdtbTender, drops M rows
    ''' without a matching tender and sorts M. Returns False with a no-data message when nothing is
    ''' left.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean

        Fncデータ取得実行 = True
        With gFrmモニター明細
            ' subPara_new runs first, so the filters set by subモニター明細_共通項目作成 start from the detail
            ' form's reset state.
            .subPara_new()
            .gintBaraType = 0
            .gintTABLE = 34
            .gblnGeT明細 = True
            .gblnGet合計 = True
            .gblnFrmDisp = True
            .gblnURIAG_ERR = True              '移動した商品も含める
            .gblnSort = False               'REGNO対応
            ' Sort priority passed to the detail form: store, then the slot 1 and slot 2 items,
            ' register, then slip.
            .gPara基本(3).intOrderBy = 1
            .gPara基本(1).intOrderBy = 2
            .gPara基本(2).intOrderBy = 3
            .gPara基本(15).intOrderBy = 4
            .gPara基本(20).intOrderBy = 5
            subモニター明細_共通項目作成()


            'M名称
            .gPara取得M(2).blnGetFlag = True
            .gPara取得M(3).blnGetFlag = True
            .gPara取得M(4).blnGetFlag = True
            .gPara取得M(5).blnGetFlag = True
            .gPara取得M(6).blnGetFlag = True
            .gPara取得M(7).blnGetFlag = True
            .gPara取得M(9).blnGetFlag = True
            .gPara取得M(10).blnGetFlag = True
            .gPara取得M(11).blnGetFlag = True
            .gPara取得M(12).blnGetFlag = True
            .gPara取得M(13).blnGetFlag = True
            .gPara取得M(14).blnGetFlag = True
            .gPara取得M(16).blnGetFlag = True
            .gPara取得M(18).blnGetFlag = True
            .gPara取得M(23).blnGetFlag = True
            .gPara取得M(25).blnGetFlag = True
            .gPara取得M(27).blnGetFlag = True
            .gPara取得M(29).blnGetFlag = True
            .gPara取得M(30).blnGetFlag = True
            .gPara取得M(34).blnGetFlag = True
            .gPara取得M(35).blnGetFlag = True
            .gPara取得M(38).blnGetFlag = True
            .gPara取得M(44).blnGetFlag = True
            .gPara取得M(48).blnGetFlag = True
            ' The two extra M fields are requested only with the tax-free setting, matching the
            ' tax-free CSV columns.
            If gintTaxFree = 1 Then
                .gPara取得M(70).blnGetFlag = True
                .gPara取得M(71).blnGetFlag = True
            End If
            'T名称
            .gPara取得T(2).blnGetFlag = True
            .gPara取得T(3).blnGetFlag = True
            .gPara取得T(4).blnGetFlag = True
            .gPara取得T(5).blnGetFlag = True
            .gPara取得T(9).blnGetFlag = True
            .gPara取得T(10).blnGetFlag = True
            .gPara取得T(14).blnGetFlag = True
            .gPara取得T(15).blnGetFlag = True
            .gPara取得T(16).blnGetFlag = True
            .gPara取得T(17).blnGetFlag = True
            .gPara取得T(26).blnGetFlag = True
            .gPara取得T(28).blnGetFlag = True

            .gPara取得T(12).blnGetFlag = True

            If gintTaxFree = 1 Then
                .gPara取得T(17).blnGetFlag = True
                .gPara取得T(23).blnGetFlag = True
            End If

            ' The detail form is modal; its output tables are read only after it closes.
            .ShowDialog()

            ' gdtbTender must be rebuilt before sub出力ﾃﾞｰﾀ編集処理, because the tender filter looks up
            ' the new totals.
            gDBTableM = .gdtbOutTableM
            gDBTableT = .gdtbOutTableT
            SubgDBTableT_To_gdtbTender()
        End With
        Call sub出力ﾃﾞｰﾀ編集処理()


        Dim strSql As String
        Dim dv As DataView
        Dim dRow As DataRowView
        Dim dt As DataTable
        ' The sort matches the order the CSV's seller caching relies on: all lines of one slip are
        ' next to each other, in line order.
        strSql = "TENPO , S_DATE , REGNO , KUBN , DENP , GYO "
        dv = gDBTableM.DefaultView
        dt = gDBTableM.Clone
        dv.Sort = strSql
        ' Importing through the sorted view into an empty clone makes the sorted order the
        ' physical row order of the new table, which For Each over Rows in the CSV write follows.
        For Each dRow In dv

            dt.ImportRow(dRow.Row)

        Next
        gDBTableM.Clear()
        gDBTableM = dt
        Me.Refresh()
        mdecRec_Cnt_M = gDBTableM.Rows.Count
        ' An empty result after filtering shows the no-data message and returns False, so no
        ' output step runs.
        If mdecRec_Cnt_M <= 0 Then
            SubNo_Data()
            Fncデータ取得実行 = False
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Removes every M row whose slip has no tender row in the entered tender range.
    ''' </summary>
    Public Sub sub出力ﾃﾞｰﾀ編集処理()
        Dim dRow As DataRow
        Dim intLoop1 As Integer
        ' The loop runs backwards so that removing a row does not shift the rows still to be
        ' checked.
        For intLoop1 = gDBTableM.Rows.Count - 1 To 0 Step -1
            dRow = gDBTableM.Rows(intLoop1)
            If Fncテンダーチェック(dRow) = True Then

            Else
                'ﾃｰﾌﾞﾙから対象ﾃﾞｰﾀを削除
                gDBTableM.Rows.Remove(dRow)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True when gdtbTender has a row for this slip with any DKUBN from the tender From
    ''' value to the To value. With From 3 and To 3, a slip holding DKUBN 0 and 3 passes, while a
    ''' slip holding only DKUBN 0 and 1 does not.
    ''' </summary>
    Private Function Fncテンダーチェック(ByVal dRow As DataRow) As Boolean
        Dim WK_DROW As DataRow
        Dim intLoop As Integer
        Fncテンダーチェック = False
        ' The bounds are read from the range form on every call; CInt throws on an empty box. If
        ' From is above To, the loop does not run and the row is removed.
        Dim StartCnt As Integer = CInt(gFrmプリント範囲.txtテンダーFrom.Text)
        Dim EndCnt As Integer = CInt(gFrmプリント範囲.txtテンダーTo.Text)
        Dim findObj(5) As Object
        For intLoop = StartCnt To EndCnt
            '検索
            findObj(0) = dRow("TENPO")
            findObj(1) = dRow("S_DATE")
            findObj(2) = dRow("REGNO")
            findObj(3) = dRow("KUBN")
            findObj(4) = dRow("DENP")
            ' The tender number takes the DKUBN position of the six-value key, so each loop step
            ' is one exact key lookup.
            findObj(5) = intLoop
            WK_DROW = gdtbTender.Rows.Find(findObj)
            If WK_DROW Is Nothing Then
            Else
                Fncテンダーチェック = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Shows message 15 if it exists, moves focus to the store box or, when that is disabled, to
    ''' the start date, and resets the progress bar.
    ''' </summary>
    Private Sub SubNo_Data()
        With gobjCommDB
            If .FncGET_MSG(15, 15) = True Then
                MsgBox(.mstrMsg_1)
                If gFrmプリント範囲.txt店舗From.Enabled Then
                    gFrmプリント範囲.txt店舗From.Focus()
                Else
                    gFrmプリント範囲.txt日付From.Focus()
                End If
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            End If
        End With
    End Sub
#End Region
#End Region

#End Region
#End Region



End Class
