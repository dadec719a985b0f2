''' <summary>
''' The data fetch of every output and F8 ＣＳＶ.
''' </summary>
Public Class DataTests
    ''' <summary>
    ''' Default file for fncCSV, which deletes it before each F8 so that its presence afterwards can
    ''' only come from that F8.
    ''' </summary>
    Private Shared ReadOnly strCSV As String = Path.Combine(strBin, "売上モニター_MT0504A.csv")

    ''' <summary>
    ''' Sets the conditions in the dialog: stores, dates (yyyy/MM/dd) and tenders.
    ''' </summary>
    Public Shared Sub sub条件(ByVal strTenpo As String, ByVal strDate As String, Optional ByVal strTender As String = "1-10")
        ' Each argument is "From-To" split on "-", so "1-10" sets From to 1 and To to 10; dates
        ' use "/", so "-" only separates them, and a value with no "-" fails at index 1.
        With gFrmプリント範囲
            .txt店舗From.Text = strTenpo.Split("-"c)(0)
            .txt店舗To.Text = strTenpo.Split("-"c)(1)
            .txt日付From.Text = strDate.Split("-"c)(0)
            .txt日付To.Text = strDate.Split("-"c)(1)
            .txtテンダーFrom.Text = strTender.Split("-"c)(0)
            .txtテンダーTo.Text = strTender.Split("-"c)(1)
        End With
    End Sub

    ''' <summary>
    ''' F8 on the conditions, saved in the file dialog as strFile; the lines written, Nothing for none.
    ''' </summary>
    Private Shared Function fncCSV(ByVal strTenpo As String, ByVal strDate As String, Optional ByVal strTender As String = "1-10", Optional ByVal strFile As String = Nothing) As String()
        If strFile Is Nothing Then strFile = strCSV
        ' A leftover file from an earlier run would make a cancelled or refused write look
        ' written; after this delete, the check on the last line returns Nothing for those cases.
        If File.Exists(strFile) Then File.Delete(strFile)
        sub条件(strTenpo, strDate, strTender)
        ' subSave answers the file dialog with strFile while the lambda presses F8 on the dialog.
        subSave(strFile, Sub() subKey(gFrmプリント範囲, Keys.F8))
        Return If(File.Exists(strFile), File.ReadAllLines(strFile), Nothing)
    End Function

    <Fact>
    Public Sub F8_WritesTheSlipLinesOfTheConditions_AndTheSlipTotals()
        Dim strLines() As String = Nothing
        ' Slip 30000 is past the slip numbers 0-20000 asked for.
        subInit("INSERT INTO URIAGE_M VALUES (1,20261214,1,1,1,0,20261214,30000,1,160000,0,4901234567894,100,10,1,11,1,1,4,1,1,90,150,0,150,139,90,0,0);" &
            "INSERT INTO URIAGE_T VALUES (1,20261214,1,1,1,0,20261214,30000,1,1,150,0,0,0,0,' ',0);")
        subRun(
            Sub()
                subFocus(gFrmプリント範囲)
                ' Report numbers run only up to 20000, so the slip 30000 inserted above must be
                ' left out of the CSV lines below.
                gFrmプリント範囲.txtレポートTo.Text = "20000"
                strLines = fncCSV("1-1", "2026/12/14-2026/12/14")
                Assert.Equal("ＣＳＶ書出しを終了しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
                ' The slip total row keyed on these ten columns holds DATA2 = 4, the sum of the
                ' quantities 2 + 1 + 1 on the three sale lines of slip 101 in the expected CSV.
                Assert.Equal(4D, CDec(gDBTableT.Rows.Find(New Object() {1, 20261214, 1, 1, 1, 1001, 20261214, 101, 1, 0})("DATA2")))
                ' F3 中止 clears the message.
                subKey(gFrmプリント範囲, Keys.F3)
                Assert.Equal("", gFrmプリント範囲.CntFP.mcntFPstrMsg)
            End Sub)
        ' A title, a blank line and the heading row come first, then one row per slip line; slip
        ' 30000 is absent and the return slip shows negative quantity and amounts.
        Assert.Equal({"売上モニター(MT0504A)", "",
            "店舗コード,店舗名称,伝票日付,時刻,Reg,伝票番号,区分,得意先,販売者,エラー,行,商品コード,仕入先,部門,名　称,数量,原単価,売単価,値引,売上合計,税抜売上,原価合計,担当者,客層コード,客層,",
            "1,本店,20261214,93015,1,101,売上,1001,2,,1,4901234567894,100,10,おにぎり鮭,2,90,150,0,300,278,180,1,2,会員,",
            "1,本店,20261214,93015,1,101,売上,1001,2,,2,0,0,20,日用品,1,300,500,0,500,463,300,1,2,会員,",
            "1,本店,20261214,93015,1,101,売上,1001,2,エラー,3,4901234567999,0,10,＊＊商品未登録＊＊,1,0,120,0,120,111,0,1,2,会員,",
            "1,本店,20261214,141530,2,102,返品,0,1,,1,4901234567895,100,10,ミネラル水５００ｍｌ,-1,60,100,0,-100,-93,-60,2,1,一般,"}, strLines)
    End Sub

    <Fact>
    Public Sub Tenders_KeepOnlySlipsPaidSo_AndNoSlipShowsMessage15()
        subInit()
        subRun(
            Sub()
                ' Tender 3 to 3 keeps only slip 101 out of stores 1-2 over two days, so all three
                ' data rows belong to it.
                Dim strLines() As String = fncCSV("1-2", "2026/12/14-2026/12/15", "3-3")
                ' The first three lines are the title, the blank line and the heading, so
                ' subtracting 3 counts the data rows.
                Assert.Equal(3, strLines.Length - 3)
                Assert.All(strLines.Skip(3), Sub(s) Assert.StartsWith("1,本店,20261214,93015,1,101,", s))

                File.Delete(strCSV)
                sub条件("3-3", "2026/12/14-2026/12/15")
                ' Store 3 has no data in the range, so F8 shows a message box instead of the file
                ' dialog; fncModal closes it and returns its text.
                Dim strMsg As String = fncModal("MessageBoxForm", Sub(f) f.Close(), Sub() subKey(gFrmプリント範囲, Keys.F8))
                Assert.Equal("該当するデータがありません。", strMsg)
                ' strCSV was deleted just above, so its absence shows that nothing was written.
                Assert.False(File.Exists(strCSV))
            End Sub)
    End Sub

    <Fact>
    Public Sub FileDialog_CancelAndWrongExtension_WriteNothing()
        Dim strTXT As String = Path.ChangeExtension(strCSV, ".txt")
        subInit()
        subRun(
            Sub()
                sub条件("1-1", "2026/12/14-2026/12/14")
                ' Passing Nothing cancels the file dialog: the write status becomes 1 and the
                ' cancel message shows.
                subSave(Nothing, Sub() subKey(gFrmプリント範囲, Keys.F8))
                Assert.Equal(1, gobjCommDB.mintCSV_Write_Status)
                Assert.Equal("書出しを中止しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
                ' A .txt name is refused, so no file exists and fncCSV returns Nothing; the status
                ' becomes 2 with the extension message.
                Assert.Null(fncCSV("1-1", "2026/12/14-2026/12/14", , strTXT))
                Assert.Equal(2, gobjCommDB.mintCSV_Write_Status)
                Assert.Equal("ファイル名はＣＳＶ（.CSV）で指定してください。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
            End Sub)
    End Sub

    <Fact>
    Public Sub TaxFreeAndEOS_AddTheirColumns()
        Dim strLines() As String = Nothing
        ' By the asserts below, this setting adds an EOSCD column after the item code and two
        ' tax-free columns at the end of every row.
        subInit("UPDATE SNAME SET VALUE1 = 1 WHERE MAIN = 999 AND SUB IN (73, 319);")
        subRun(Sub() strLines = fncCSV("1-2", "2026/12/14-2026/12/14"))
        Assert.Contains(",商品コード,EOSCD ,仕入先,", strLines(2))
        Assert.EndsWith(",客層,免税区分,免税金額,", strLines(2))
        ' The EOS code 120001 sits between the item code and the supplier.
        Assert.Contains(",1,4901234567894,120001,100,10,おにぎり鮭,", strLines(3))
        ' Line index 7 is the fifth data row; it ends with the tax-free flag 1 and the tax-free
        ' amount 100.
        Assert.EndsWith(",3,法人,1,100,", strLines(7))
    End Sub
End Class
