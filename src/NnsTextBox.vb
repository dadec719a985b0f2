Namespace NnsTextBox
    ''' <summary>
    ''' 入力チェック付きテキストボックス。数値は NnsMinValue～NnsMaxValue、日付は yyyy/MM/dd を受付ける。
    ''' 誤りは NnsMsg をプリント範囲画面のメッセージ行に出し、フォーカスを離さない。
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox

#Region "変数宣言"
        ''' <summary>
        ''' Inclusive bounds, used only when NnsMode is neither 1 nor 2. With the defaults a
        ''' negative entry such as -1 fails.
        ''' </summary>
        Public NnsMinValue As Decimal = 0
        Public NnsMaxValue As Decimal = 999999999999999D
        Public NnsMsg As String = ""
        ' 0 数値, 1 日付(yyyy/MM/dd), 2 文字（チェックなし）
        Public NnsMode As Integer = 0
#End Region

#Region "入力チェック"
        ''' <summary>
        ''' The dialog's mblnChk_Cancel (set when an F-key button is clicked) skips the check once.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            MyBase.OnValidating(e)
            Dim frm As Frmプリント範囲.mFrmプリント範囲 = TryCast(FindForm(), Frmプリント範囲.mFrmプリント範囲)
            ' Without the print-range dialog as its form, the box checks nothing. In mode 2 it
            ' also accepts any text.
            If frm Is Nothing OrElse frm.mblnChk_Cancel OrElse NnsMode = 2 Then Exit Sub

            Dim blnOK As Boolean
            Dim decValue As Decimal
            Dim dtbValue As Date
            If NnsMode = 1 Then
                ' Only the date is trimmed. The exact format needs two-digit months and days, so a
                ' single-digit month fails.
                blnOK = Date.TryParseExact(Text.Trim, "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtbValue)
            Else
                blnOK = Decimal.TryParse(Text, decValue) AndAlso decValue >= NnsMinValue AndAlso decValue <= NnsMaxValue
            End If

            ' Set on every checked validation, so it reflects only the box validated last.
            frm.mblnERR_On = Not blnOK
            If blnOK = False Then
                ' The message must be stored before the display call, which shows it.
                frm.CntFP.mcntFPstrMsg = NnsMsg
                frm.CntFP.cntsubFP_Disp(5)
                ' Cancelling keeps the focus in the box until the entry is fixed.
                e.Cancel = True
            End If
        End Sub
#End Region

    End Class
End Namespace
