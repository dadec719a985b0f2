Imports DataDynamics.ActiveReports

''' <summary>
''' F5 表示, F6 即印字, F7 ＰＤＦ and the report they run.
''' </summary>
Public Class ReportTests

    Private Function fncTexts(ByVal rpt As RptMT0504A_Out) As List(Of String)
        Return rpt.Document.Pages.SelectMany(Function(p) p.Items).Select(Function(it) it.Text).Where(Function(s) s <> "").ToList
    End Function

    ''' <summary>
    ''' The printed lines of the report as read: the texts of each page by row (Y) and then by X.
    ''' </summary>
    Private Function fncLines(ByVal rpt As RptMT0504A_Out) As List(Of String)
        Return rpt.Document.Pages.SelectMany(
            Function(p) p.Items.Where(Function(it) it.Text <> "").GroupBy(Function(it) Math.Round(it.Y * 20)).OrderBy(Function(g) g.Key).
                Select(Function(g) String.Join(" ", g.OrderBy(Function(it) it.X).Select(Function(it) it.Text)))).ToList
    End Function

    ''' <summary>
    ''' Control n of the store header (23.. lbl1..lbl6, 29 lbl1Kara, 33 lbl1From, 34 lbl1To, 65 lbl11).
    ''' </summary>
    Private Function fncHeader(ByVal rpt As RptMT0504A_Out, ByVal n As Integer) As TextControl
        Return CType(rpt.Sections("GrpHTENPO").Controls(n), TextControl)
    End Function

    <Fact>
    Public Sub F5_ShowsThePagesInTheViewer()
        subInit()
        subRun(
            Sub()
                DataTests.sub条件("1-2", "2026/12/14-2026/12/15")
                fncModal("mFrmRptPrint",
                    Sub(f)
                        Assert.Equal(2, fncControl(Of Viewer)(f).Document.Pages.Count)
                        f.Close()
                    End Sub,
                    Sub() subKey(gFrmプリント範囲, Keys.F5))
            End Sub)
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
                CType(gobjCommDB, clsCommDB_Test).mintAnswer = 1
                subKey(gFrmプリント範囲, Keys.F7)
                Assert.Equal("書出しを中止しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
                Assert.False(File.Exists(strPDF))
                CType(gobjCommDB, clsCommDB_Test).mintAnswer = 0
                subKey(gFrmプリント範囲, Keys.F7)
            End Sub)
        Dim strPdfText As String = Text.Encoding.ASCII.GetString(File.ReadAllBytes(strPDF))
        Assert.StartsWith("%PDF", strPdfText)
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(strPdfText, "/Type\s*/Page[^s]").Count)
    End Sub

    <Fact>
    Public Sub Report_GroupsByStoreAndSlip_WithLinesTotalsAndTenders()
        subInit()
        subRun(
            Sub()
                DataTests.sub条件("1-2", "2026/12/14-2026/12/14")
                subKey(gFrmプリント範囲, Keys.F8)
                Dim rpt As RptMT0504A_Out = fncReport()
                Dim strLines As List(Of String) = fncLines(rpt)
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
                Assert.Equal(3, rpt.Document.Bookmarks.Select(Function(b) b.Text).Distinct.Count)
                ' Every slip starts on a white row and alternates.
                Dim colFill As List(Of Drawing.Color) = rpt.Document.Pages(0).Items.Where(Function(it) it.Kind = Document.PageItemKind.Fill).Select(Function(it) it.Color).ToList
                Assert.Equal({Drawing.Color.White, Drawing.Color.WhiteSmoke, Drawing.Color.White, Drawing.Color.White}, colFill.Take(4))
            End Sub)
    End Sub

    <Fact>
    Public Sub Report_Conditions_FixedStore_AndHiddenColumns()
        subInit()
        File.WriteAllText(str初期設定, File.ReadAllText(str初期設定).Replace("<Xml処理店舗>99999<", "<Xml処理店舗>2<").Replace("<Xml下代表示>1<", "<Xml下代表示>0<"))
        subRun(
            Sub()
                DataTests.sub条件("1-1", "2026/12/14-2026/12/14")
                subKey(gFrmプリント範囲, Keys.F8)
                Dim rpt As RptMT0504A_Out = fncReport()
                ' A fixed store queries that store and prints it with no To; the date has its range.
                Assert.Equal({"売上店舗:", "1", "False"}, {fncHeader(rpt, 23).Text.Trim, fncHeader(rpt, 33).Text, fncHeader(rpt, 29).Visible.ToString})
                Assert.Equal({"処理日:", "2026/12/14", "True", "2026/12/14"}, {fncHeader(rpt, 24).Text.Trim, fncHeader(rpt, 35).Text, fncHeader(rpt, 30).Visible.ToString, fncHeader(rpt, 36).Text})
                Dim strTexts As List(Of String) = fncTexts(rpt)
                Assert.Contains("駅前店", strTexts)
                Assert.DoesNotContain("本店", strTexts)
                ' 下代表示 0 hides the cost columns; tax-free and EOS off hide theirs.
                Assert.DoesNotContain("原単価", strTexts)
                Assert.DoesNotContain("800", strTexts)
                Assert.DoesNotContain("免税区分", strTexts)
                Assert.DoesNotContain("免税対象額", strTexts)
                Assert.Contains("売単価", strTexts)
            End Sub)
    End Sub

    <Fact>
    Public Sub Report_TaxFreeAndEOS_ShowTheirColumnsAndTotals()
        subInit("UPDATE SNAME SET VALUE1 = 1 WHERE MAIN = 999 AND SUB IN (73, 319);")
        subRun(
            Sub()
                DataTests.sub条件("1-2", "2026/12/14-2026/12/14")
                subKey(gFrmプリント範囲, Keys.F8)
                Dim strTexts As List(Of String) = fncTexts(fncReport())
                Assert.Contains("免税区分", strTexts)
                Assert.Equal({"免税対象額", "免税金額", "2,600", "236"}, {"免税対象額", "免税金額", "2,600", "236"}.Where(Function(s) strTexts.Contains(s)))
                Assert.Contains("120001", strTexts)
            End Sub)
    End Sub
End Class
