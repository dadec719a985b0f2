''' <summary>
''' 設定 (Shift+F5): the printer of this report. It lists the installed printers and takes a typed
''' name; OK sets gstrPrinterNm, the header's printer and the screen definition's Xmlプリンター, so the
''' next start reads it back. Cancel changes nothing.
''' </summary>
Public Class FrmMT0504A_設定
    Inherits Form

    Private WithEvents cboプリンター As New ComboBox
    Private WithEvents btnOK As New Button
    Private btnCancel As New Button

    Public Sub New()
        Me.Text = gstrPGMID & " 設定"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(420, 110)
        Me.Controls.Add(New Label With {.Text = "プリンター:", .Bounds = New Rectangle(15, 22, 80, 20)})
        With cboプリンター
            .Bounds = New Rectangle(100, 18, 300, 24)
            For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                .Items.Add(strPrinter)
            Next
            ' A blank current printer falls back to gstrIniプリンター. The combo keeps the default
            ' editable style, so a name that is not in the installed list can be typed and is
            ' saved as typed.
            .Text = If(gstrPrinterNm.Trim = "", gstrIniプリンター, gstrPrinterNm)
        End With
        btnOK.Text = "OK"
        btnOK.Bounds = New Rectangle(220, 65, 85, 28)
        btnCancel.Text = "キャンセル"
        btnCancel.Bounds = New Rectangle(315, 65, 85, 28)
        ' Cancel closes through DialogResult alone, with no handler, so gstrPrinterNm, the header
        ' and the file stay as they were.
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {cboプリンター, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmMT0504A.XmlData))
        Dim udtXml As mFrmMT0504A.XmlData

        gstrPrinterNm = cboプリンター.Text.Trim
        With gFrmプリント範囲.CntHP
            ' Index 11 is the header's printer label. mcntHP_Disp copies the names array to the
            ' labels, so the change shows only after that call.
            .mcntHP_NAME(11) = gstrPrinterNm
            .mcntHP_Disp()
        End With
        ' The whole definition is read and written back in the same Shift_JIS encoding, with only
        ' Xmlプリンター replaced, and the writer truncates the file (append False). DialogResult is set
        ' last, so an exception while reading or writing leaves the dialog open after
        ' gstrPrinterNm and the header have already been set.
        Using sr As New System.IO.StreamReader(strFile, Shift_JIS)
            udtXml = CType(serializer.Deserialize(sr), mFrmMT0504A.XmlData)
        End Using
        udtXml.Xmlプリンター = gstrPrinterNm
        Using sw As New System.IO.StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(sw, udtXml)
        End Using
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
