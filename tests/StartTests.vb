''' <summary>
''' The start: settings, database, screen definition, the dialog and F1.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ShowsTheDefaultDefinition_WritesItAndReadsItBack()
        subInit()
        subRun(
            Sub()
                With gFrmプリント範囲
                    Assert.Equal("MT0504A売上モニター", .Text)
                    Assert.Same(gudt項目Data, .gudt項目Data)
                    Assert.Equal("売上モニター", .CntHP.mcntHP_NAME(0))
                    Assert.Equal("サンプル商事　本店", .CntHP.mcntHP_NAME(1))
                    Assert.Equal("00042", .CntHP.mcntHP_NAME(8))
                    For Each intKey As Integer In {1, 3, 5, 6, 7, 8, 13, 17}
                        Assert.True(.CntFP.mcntFPintF_FUNC(intKey), "F" & intKey)
                    Next
                    Assert.False(.CntFP.mcntFPintF_FUNC(12))
                    Assert.True(.txt店舗From.Visible And .txt店舗To.Visible And .txtテンダーTo.Visible)
                    Assert.False(.txt大分類From.Visible)
                    Assert.Equal(New Drawing.Point(220 + 130, 260), .txt委託From.Location)
                    Assert.Equal("99999", .txt店舗To.Text)
                    Assert.Equal(Format(Now, "yyyy/MM/dd"), .txt日付To.Text)
                    Assert.Equal("10", .txtテンダーTo.Text)
                End With
            End Sub)
        Assert.True(File.Exists(str画面定義))

        ' The next start reads the file: an edited caption shows.
        Dim enc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        subInit(, File.ReadAllText(str画面定義, enc).Replace("売上店舗*:", "販売店舗*:"))
        subRun(Sub() Assert.Equal("販売店舗*:", gudt項目Data(1).mstrName.Trim))
    End Sub

    <Fact>
    Public Sub F1_EndsTheProgram_AndTheSettingsKeepTheStaff()
        subInit()
        File.WriteAllText(str初期設定, File.ReadAllText(str初期設定).Replace("<Xml担当者>00042<", "<Xml担当者>7<"))
        subRun(Sub() Assert.Equal("00007", gFrmプリント範囲.CntHP.mcntHP_NAME(8)))
        Assert.Contains("<Xml担当者>00007</Xml担当者>", File.ReadAllText(str初期設定))
        Assert.Null(gFrmプリント範囲)
    End Sub

    <Fact>
    Public Sub Settings_AreReadAndWrittenBack_AndAMissingFileFails()
        subInit()
        Dim objCommDB As New clsCommDB With {.mstrPATH = strBin}
        Assert.True(objCommDB.pfc共通開始(Nothing))
        Assert.Equal("Data Source=MT0504A.db", objCommDB.Xml初期設定.Xmlオラクル)
        objCommDB.Xml初期設定.Xml担当Level = "3"
        objCommDB.psb共通終了()
        Dim objAgain As New clsCommDB With {.mstrPATH = strBin}
        Assert.True(objAgain.pfc共通開始(Nothing))
        Assert.Equal("3", objAgain.Xml初期設定.Xml担当Level)
        Assert.Equal("99999", objAgain.Xml初期設定.Xml処理店舗)

        Assert.False(New clsCommDB With {.mstrPATH = Path.Combine(strBin, "none")}.pfc共通開始(Nothing))
    End Sub

    <Fact>
    Public Sub Database_Opens_ReadsMessages_AndAMissingFileFails()
        subInit()
        Dim objCommDB As New clsCommDB With {.mstrPATH = strBin}
        objCommDB.pfc共通開始(Nothing)
        Assert.True(objCommDB.pfcDBOpen())
        Assert.True(objCommDB.FncGET_MSG(15, 15))
        Assert.Equal("該当するデータがありません。", objCommDB.mstrMsg_1)
        Assert.False(objCommDB.FncGET_MSG(16, 16))
        objCommDB.pfcGetSysdate()
        Assert.Equal(CInt(Format(Now.ToUniversalTime, "yyyyMMdd")), objCommDB.mintSYSDATE)

        objCommDB.Xml初期設定.Xmlオラクル = "Data Source=none.db"
        Assert.False(objCommDB.pfcDBOpen())
    End Sub

    <Fact>
    Public Sub NnsTextBox_RefusesOutOfRangeAndBadDates_AndKeepsTheMessage()
        subInit()
        subRun(
            Sub()
                With gFrmプリント範囲
                    Assert.False(fncValid(.txt委託From, "3"))
                    Assert.True(.mblnERR_On)
                    Assert.Equal("入力数値は 1or2 です。", .CntFP.mcntFPstrMsg)
                    Assert.True(fncValid(.txt委託From, "2"))
                    Assert.False(.mblnERR_On)
                    Assert.False(fncValid(.txt店舗From, ""))
                    Assert.False(fncValid(.txt日付From, "2026/13/01"))
                    Assert.True(fncValid(.txt日付From, "20261201"))
                    Assert.Equal("2026/12/01", .txt日付From.Text)
                    ' A key of the panel used with the mouse: the box just left is not checked.
                    .mblnChk_Cancel = True
                    Assert.True(fncValid(.txt委託From, "9"))
                    .mblnChk_Cancel = False
                    .txt委託From.Text = "1"
                End With
            End Sub)
    End Sub

    ''' <summary>
    ''' Whether the box lets the focus go with this text.
    ''' </summary>
    Private Function fncValid(ByVal txt As NnsTextBox.NnsTextBox, ByVal strText As String) As Boolean
        Dim e As New ComponentModel.CancelEventArgs
        txt.Text = strText
        GetType(Control).GetMethod("OnValidating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(txt, New Object() {e})
        Return Not e.Cancel
    End Function
End Class
