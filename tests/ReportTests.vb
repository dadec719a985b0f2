Imports DataDynamics.ActiveReports

''' <summary>
''' F5 表示, F6 即印字, F7 ＰＤＦ and the report they run.
''' </summary>
Public Class ReportTests

    <Fact>
    Public Sub F5_ShowsTheReport_GroupedByStoreAndSlip_WithLinesTotalsAndTenders()
        Dim doc As Document.Document = Nothing
        ' Slip 102 has no memo: Oracle keeps an empty memo as NULL.
        subInit("UPDATE URIAGE_T SET MEMO1 = NULL WHERE DENP = 102")
        subRun(
            Sub()
                DataTests.sub条件("1-2", "2026/12/14-2026/12/14")
                doc = fncPreview()
            End Sub)
        Assert.Single(doc.Pages)
        Dim strLines As List(Of String) = fncLines(doc)
        ' Store 1 with its conditions and headings, slip 101 with its three lines (item,
        ' department, error), totals and tenders, slip 102; then store 2 under its own header.
        Dim i As Integer = strLines.IndexOf("店舗 1 本店")
        Assert.Equal("伝票日付 時刻 Reg 伝票番号 区分 得意先 販売者 担当者 客層", strLines(i + 6))
        Assert.Equal({"2026/12/14 09:30 1 101 売上 1001 ： 山田　太郎 2 1 鈴木　一郎 2 会員",
            "1 4901234567894 100 10 おにぎり鮭 2 90 150 0 300 278 180",
            "2 0 0 20 日用品 1 300 500 0 500 463 300",
            "3 4901234567999 0 10 ＊＊商品未登録＊＊ エラー 1 0 120 0 120 111 0",
            "メモ ポイント２倍 合計数量 4 合計金額 920",
            "現金 620 商品券 300",
            "2026/12/14 14:15 2 102 返品 0 ： 1 2 高橋　次郎 1 一般"}, strLines.Skip(i + 8).Take(7))
        Assert.Equal({"メモ 合計数量 -1 合計金額 -100", "現金 -100", "店舗 2 駅前店"}, strLines.Skip(i + 16).Take(3))
        Assert.Equal("2026/12/14 11:00 1 201 売上 1002 ： 佐藤　花子 3 3 田中　三郎 3 法人", strLines(i + 26))
        ' Every slip starts on a white row and alternates.
        Dim colFill As List(Of Drawing.Color) = doc.Pages(0).Items.Where(Function(it) it.Kind = Document.PageItemKind.Fill).Select(Function(it) it.Color).ToList
        Assert.Equal({Drawing.Color.White, Drawing.Color.WhiteSmoke, Drawing.Color.White, Drawing.Color.White}, colFill.Take(4))
    End Sub

    <Fact>
    Public Sub F6_PrintsThePagesToTheSpoolOfTheDefinitionsPrinter()
        Dim strSpool As String = Path.Combine(strBin, "spool", "事務所プリンター")
        If Directory.Exists(strSpool) Then Directory.Delete(strSpool, True)
        subInit()
        subRun(
            Sub()
                DataTests.sub条件("1-2", "2026/12/14-2026/12/15")
                subKey(gFrmプリント範囲, Keys.F6)
                Assert.Equal("印刷を終了しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
            End Sub)
        Assert.Equal(2, Directory.GetFiles(strSpool, "*.png").Length)
    End Sub

    <Fact>
    Public Sub F7_WritesThePagesToAPdf_AndCancelWritesNone()
        Dim strPDF As String = Path.Combine(strBin, "売上モニター_MT0504A.PDF")
        If File.Exists(strPDF) Then File.Delete(strPDF)
        subInit()
        subRun(
            Sub()
                DataTests.sub条件("1-2", "2026/12/14-2026/12/15")
                subSave(Nothing, Sub() subKey(gFrmプリント範囲, Keys.F7))
                Assert.Equal("書出しを中止しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
                Assert.False(File.Exists(strPDF))
                subSave(strPDF, Sub() subKey(gFrmプリント範囲, Keys.F7))
            End Sub)
        Dim strPdfText As String = Text.Encoding.ASCII.GetString(File.ReadAllBytes(strPDF))
        Assert.StartsWith("%PDF", strPdfText)
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(strPdfText, "/Type\s*/Page[^s]").Count)
    End Sub

    <Fact>
    Public Sub Report_Conditions_FixedStore_AndHiddenColumns()
        Dim strLines As List(Of String) = Nothing
        ' Line 1 of slip 201 is another staff's, so staff 3 leaves only its line 2.
        subInit("UPDATE URIAGE_M SET TANTO = 4 WHERE DENP = 201 AND GYO = 1")
        File.WriteAllText(str初期設定, File.ReadAllText(str初期設定).Replace("<Xml処理店舗>99999<", "<Xml処理店舗>2<").Replace("<Xml下代表示>1<", "<Xml下代表示>0<"))
        subRun(
            Sub()
                DataTests.sub条件("1-1", "2026/12/14-2026/12/14")
                gFrmプリント範囲.txt担当者From.Text = "3"
                gFrmプリント範囲.txt担当者To.Text = "3"
                strLines = fncLines(fncPreview())
            End Sub)
        ' A fixed store queries that store and prints the entered store with no To; the date has its range.
        Assert.Contains("店舗 2 駅前店", strLines)
        Assert.DoesNotContain("店舗 1 本店", strLines)
        Assert.Contains(strLines, Function(s) s.StartsWith("売上店舗: 1 伝票番号 :"))
        Assert.Contains(strLines, Function(s) s.StartsWith("処理日: 2026/12/14 ～ 2026/12/14 "))
        ' 下代表示 0 hides the cost columns; tax-free and EOS off hide theirs.
        Assert.Contains("行 商品コード 仕入先 部門 名　称 数量 売単価 値引 売上合計 税抜売上", strLines)
        Assert.Contains("2 4901234567897 200 30 Ｔシャツ白Ｍ 1 1,500 0 1,500 1,364", strLines)
        ' The slip's customer layer comes from its total row, which is line 1's.
        Assert.Contains("2026/12/14 11:00 1 201 売上 1002 ： 佐藤　花子 3 3 田中　三郎 3 法人", strLines)
    End Sub

    <Fact>
    Public Sub Report_TaxFreeAndEOS_ShowTheirColumnsAndTotals()
        Dim strLines As List(Of String) = Nothing
        subInit("UPDATE SNAME SET VALUE1 = 1 WHERE MAIN = 999 AND SUB IN (73, 319);")
        subRun(
            Sub()
                DataTests.sub条件("1-2", "2026/12/14-2026/12/14")
                strLines = fncLines(fncPreview())
            End Sub)
        Dim strText As String = String.Join(vbLf, strLines)
        Assert.Contains("免税区分", strText)
        Assert.Matches("免税対象額 2,600.*免税金額 236", strText)
        Assert.Contains(" 120001 ", strText)
    End Sub
End Class
