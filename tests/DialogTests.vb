''' <summary>
''' The dialog's own keys and selections: Shift+F1 担当者, Shift+F5 設定, free selections, radio groups.
''' </summary>
Public Class DialogTests

    <Fact>
    Public Sub ShiftF1_ChangesTheStaff_WhichTheSettingsKeepAtExit()
        subInit()
        subRun(
            Sub()
                subFocus(gFrmプリント範囲)
                ' The typed code is padded to five digits, so "7" becomes "00007" in header slot
                ' 8, and focus returns to the dialog's active box.
                sub担当者("7")
                Assert.Equal("00007", gFrmプリント範囲.CntHP.mcntHP_NAME(8))
                Assert.True(gFrmプリント範囲.ActiveControl.Focused)
                ' A non-numeric code is refused and leaves the staff as it was.
                sub担当者("abc")
                Assert.Equal("00007", gFrmプリント範囲.CntHP.mcntHP_NAME(8))
            End Sub)
        ' subRun returns only after the program ends, and by then the settings file must hold the
        ' staff code.
        Assert.Contains("<Xml担当者>00007</Xml担当者>", File.ReadAllText(str初期設定))
    End Sub

    ''' <summary>
    ''' Shift+F1 and the staff code typed into the box it asks with.
    ''' </summary>
    Private Sub sub担当者(ByVal strCode As String)
        ' Waits for the modal input form, types the code into its text box and presses OK, while
        ' the last lambda sends Shift+F1 that opens it.
        fncModal("Form",
            Sub(f)
                fncControl(Of System.Windows.Forms.TextBox)(f).Text = strCode
                fncControl(Of Button)(f, "OK").PerformClick()
            End Sub,
            Sub() subKey(gFrmプリント範囲, Keys.F1 Or Keys.Shift))
    End Sub

    <Fact>
    Public Sub Enter_MovesToTheNextBox_WithItsTextSelected_EveryTime()
        subInit()
        subRun(
            Sub()
                With gFrmプリント範囲
                    subFocus(gFrmプリント範囲)
                    ' A second pass is needed to show that Enter selects the text again after the
                    ' caret was placed with no selection, not only the first time.
                    For i As Integer = 1 To 2
                        .txt店舗From.Focus()
                        subKey(.txt店舗From, Keys.Enter)
                        Assert.True(.txt店舗To.Focused)
                        ' The store To box holds its default 99999, and all five characters must
                        ' be selected.
                        Assert.Equal("99999", .txt店舗To.SelectedText)
                        ' Typed over: the caret stands at the end.
                        .txt店舗To.Select(5, 0)
                    Next
                End With
            End Sub)
    End Sub

    <Fact>
    Public Sub ShiftF5_SetsThePrinter_ForF6AndTheNextStart()
        Dim strSpool As String = Path.Combine(strBin, "spool", "倉庫プリンター")
        ' The spool folder is named after the printer; it is cleared so the single-file check
        ' counts only this F6.
        If Directory.Exists(strSpool) Then Directory.Delete(strSpool, True)
        subInit()
        subRun(
            Sub()
                fncModal("FrmMT0504A_設定",
                    Sub(f)
                        fncControl(Of ComboBox)(f).Text = "倉庫プリンター"
                        fncControl(Of Button)(f, "OK").PerformClick()
                    End Sub,
                    Sub() subKey(gFrmプリント範囲, Keys.F5 Or Keys.Shift))
                ' The printer chosen in the settings form lands in header slot 11.
                Assert.Equal("倉庫プリンター", gFrmプリント範囲.CntHP.mcntHP_NAME(11))
                DataTests.sub条件("1-1", "2026/12/14-2026/12/14")
                subKey(gFrmプリント範囲, Keys.F6)
            End Sub)
        ' Store 1 on one day gives one page, so exactly one png must be spooled.
        Assert.Single(Directory.GetFiles(strSpool, "*.png"))
        ' The second start gets the definition file as it was written at exit, so the printer
        ' shown there must come from that file.
        subInit(, File.ReadAllText(str画面定義, Text.Encoding.GetEncoding("Shift_JIS")))
        subRun(Sub() Assert.Equal("倉庫プリンター", gFrmプリント範囲.CntHP.mcntHP_NAME(11)))
    End Sub

    <Fact>
    Public Sub FreeSelection_OfStores_ReachesTheQueryAndTheReport()
        Dim strLines As List(Of String) = Nothing
        ' With the store line changed this way, the store From box is hidden and the stores come
        ' from the 自由選択 button.
        subInit(, fnc画面定義("Dummy,売上店舗*:     ,0001", "Dummy,売上店舗*:     ,0010"))
        subRun(
            Sub()
                Assert.False(gFrmプリント範囲.txt店舗From.Visible)
                DataTests.sub条件("0-0", "2026/12/14-2026/12/15")
                fncModal("mFrm自由選択",
                    Sub(f)
                        Dim clb As CheckedListBox = fncControl(Of CheckedListBox)(f)
                        Assert.Equal({"1:本店", "2:駅前店", "3:郊外店"}, clb.Items.Cast(Of String))
                        ' Checking items 0 and 2 picks stores 1 and 3 out of the three listed.
                        clb.SetItemChecked(0, True)
                        clb.SetItemChecked(2, True)
                        fncControl(Of Button)(f, "OK").PerformClick()
                    End Sub,
                    Sub() fncControl(Of Button)(gFrmプリント範囲, "自由選択").PerformClick())
                ' The focus is moved to the last box first, so the later check proves the output
                ' sends it back to the date box.
                gFrmプリント範囲.txtテンダーTo.Focus()
                strLines = fncLines(fncPreview())
                ' After the output the focus goes back to the date, the first box.
                Assert.Same(gFrmプリント範囲.txt日付From, gFrmプリント範囲.ActiveControl)
            End Sub)
        Assert.Contains("店舗 1 本店", strLines)
        Assert.DoesNotContain("店舗 2 駅前店", strLines)
        Assert.Contains(strLines, Function(s) s.StartsWith("売上店舗: 自由選択 "))
    End Sub

    <Fact>
    Public Sub RadioGroup_TheChosenPeriodReachesTheReport()
        Dim strLines As List(Of String) = Nothing
        subInit(, fnc画面定義("　Dummy,0,期間指定", "　Dummy,1,期間指定"))
        subRun(
            Sub()
                fncControl(Of RadioButton)(gFrmプリント範囲, "月　次").Checked = True
                DataTests.sub条件("1-1", "2026/12/14-2026/12/14")
                strLines = fncLines(fncPreview())
            End Sub)
        ' The chosen button's caption must follow 期間指定 on a condition line of the report.
        Assert.Contains(strLines, Function(s) s.Contains(" 期間指定 ") And s.EndsWith("  月　次"))
    End Sub
End Class
