''' <summary>
''' The start: settings, database, screen definition, the dialog, its check of the conditions and F1.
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
                    ' Each listed function key must be enabled by default, while key 12 must stay
                    ' disabled.
                    For Each intKey As Integer In {1, 3, 5, 6, 7, 8, 13, 17}
                        Assert.True(.CntFP.mcntFPintF_FUNC(intKey), "F" & intKey)
                    Next
                    Assert.False(.CntFP.mcntFPintF_FUNC(12))
                    Assert.True(.txt店舗From.Visible And .txt店舗To.Visible And .txtテンダーTo.Visible)
                    Assert.False(.txt大分類From.Visible)
                    Assert.Equal("99999", .txt店舗To.Text)
                    ' The date To box defaults to today's date.
                    Assert.Equal(Format(Now, "yyyy/MM/dd"), .txt日付To.Text)
                    Assert.Equal("10", .txtテンダーTo.Text)
                End With
            End Sub)
        ' The first start writes the default definition out when no file is given.
        Assert.True(File.Exists(str画面定義))

        ' The next start reads the file: an edited caption shows.
        Dim enc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        ' The edited caption must come back as item 1's name, which proves the second start read
        ' the file.
        subInit(, File.ReadAllText(str画面定義, enc).Replace("売上店舗*:", "販売店舗*:"))
        subRun(Sub() Assert.Equal("販売店舗*:", gudt項目Data(1).mstrName.Trim))
    End Sub

    <Fact>
    Public Sub F1_EndsTheProgram_AndTheSettingsKeepTheStaff()
        subInit()
        ' The staff "7" in the settings is shown padded as "00007", and the padded form is what
        ' gets saved at exit.
        File.WriteAllText(str初期設定, File.ReadAllText(str初期設定).Replace("<Xml担当者>00042<", "<Xml担当者>7<"))
        subRun(Sub() Assert.Equal("00007", gFrmプリント範囲.CntHP.mcntHP_NAME(8)))
        Assert.Contains("<Xml担当者>00007</Xml担当者>", File.ReadAllText(str初期設定))
        ' After F1 ends the program, the form global is Nothing.
        Assert.Null(gFrmプリント範囲)
    End Sub

    <Fact>
    Public Sub MissingSettingsOrDatabase_FailTheStart()
        subInit()
        ' A folder with no settings file fails the start, while strBin, which has one, succeeds.
        Assert.False(New clsCommDB With {.mstrPATH = Path.Combine(strBin, "none")}.pfc共通開始(Nothing))
        Dim objCommDB As New clsCommDB With {.mstrPATH = strBin}
        Assert.True(objCommDB.pfc共通開始(Nothing))
        ' The database stub fails to open a file that does not exist, so pfcDBOpen must return
        ' False.
        objCommDB.Xml初期設定.Xmlオラクル = "Data Source=none.db"
        Assert.False(objCommDB.pfcDBOpen())
    End Sub

    <Fact>
    Public Sub ABadCondition_ShowsItsMessage_AndF5OutputsNothing()
        Dim blnPreview As Boolean = False
        ' A preview would open modally and block the test; the timer closes any preview within 100
        ' ms and records that one appeared, which this test expects never to happen.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick,
            Sub()
                For Each frm As mFrmRptPrint In Application.OpenForms.OfType(Of mFrmRptPrint).ToList
                    blnPreview = True
                    frm.Close()
                Next
            End Sub
        subInit()
        subRun(
            Sub()
                With gFrmプリント範囲
                    .txt委託From.Focus()
                    ' The value 3 is outside the allowed 1 or 2, so Enter shows the range message.
                    .txt委託From.Text = "3"
                    subKey(.txt委託From, Keys.Enter)
                    Assert.Equal("入力数値は 1or2 です。", .CntFP.mcntFPstrMsg)
                    tmr.Start()
                    subKey(gFrmプリント範囲, Keys.F5)
                    ' Lets any pending timer tick run before the timer stops, so a preview opened
                    ' by F5 would still be seen.
                    Application.DoEvents()
                    tmr.Stop()
                    Assert.Equal("入力内容に誤りがあります。確認してください。", .CntFP.mcntFPstrMsg)
                    Assert.False(blnPreview)
                    .txt委託From.Text = "1"
                End With
            End Sub)
    End Sub
End Class
