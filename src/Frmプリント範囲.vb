Imports System.Data.OracleClient

Namespace Frmプリント範囲

    ''' <summary>
    ''' プリント範囲画面。呼出し側が ShowDialog の前に画面定義（gudt項目Data 等）、ヘッダー、Ｆキーを
    ''' 設定し、この画面は定義どおりに入力項目・チェック・ラジオを並べ、入力とＦキーをイベントで返す。
    ''' </summary>
    Public Class mFrmプリント範囲
        Inherits System.Windows.Forms.Form

#Region "構造体"
        ''' <summary>
        ''' 画面定義の入力項目１つ分（呼出し側の sub各項目定義変換処理 が書込む）。
        ''' </summary>
        Public Structure 項目
            ''' <summary>
            ''' Read by sub項目配置: mstrName is the caption and mintPosX/mintPosY the top-left of the
            ''' row. mintIndex gives the tab order (From box 2×index, To box 2×index+1), and a
            ''' nonzero mintTabStop lets Tab stop on the boxes.
            ''' </summary>
            Dim mstrName As String
            ''' <summary>
            ''' 0 hides the whole row. 10 or 11 on a slot that has a 自由選択 form shows the button in
            ''' place of the boxes. Any other value shows the boxes.
            ''' </summary>
            Dim mintFlag As Integer
            Dim mintKey As Integer
            Dim mintPosX As Integer
            Dim mintPosY As Integer
            Dim mintIndex As Integer
            Dim mintTabStop As Integer
            Dim mintHome As Integer
            Dim mintOrder As Integer
            ''' <summary>
            ''' 1 shows mstrNoteContents to the right of the row.
            ''' </summary>
            Dim mintNoteFlag As Integer
            Dim mstrNoteContents As String
            ''' <summary>
            ''' 1 shows the To box and the "～" before it; any other value leaves only the From box.
            ''' </summary>
            Dim mintToTxtFlag As Integer
            ''' <summary>
            ''' String initial values, used only by slot 16, whose boxes are set to text mode 2.
            ''' </summary>
            Dim mstrInitFrom As String
            Dim mstrInitTo As String
            ''' <summary>
            ''' Numeric initial values for every other slot. On the date slots (3 and 20 to 23) they
            ''' are yyyyMMdd, and a value that is not a valid date shows today.
            ''' </summary>
            Dim mlngInitFrom As Long
            Dim mlngInitTo As Long
            ''' <summary>
            ''' Box length in characters and, for non-date boxes, also the width: 9 pixels per
            ''' character plus 12, at least 36. Date boxes take a length of at least 10, the length
            ''' of yyyy/MM/dd.
            ''' </summary>
            Dim mintNnsMaxByte As Integer
            Dim mintCopyFlag As Integer
            ''' <summary>
            ''' Shown on the message line when either box of the slot is entered, and also given to
            ''' both boxes as NnsMsg.
            ''' </summary>
            Dim mstrMemo1 As String
            Dim mstrMemo2 As String
        End Structure

        Public Structure Command項目
            Dim mstrCommand As String
        End Structure

        ''' <summary>
        ''' チェック／ラジオの枠１つと選択肢 1～8。
        ''' </summary>
        Public Structure チェックボックス項目
            ''' <summary>
            ''' Only 1 builds the group; any other value leaves it off the screen.
            ''' </summary>
            Dim mintFlag As Integer
            Dim mstrGbxNm As String
            Dim mintLocationX As Integer
            Dim mintLocationY As Integer
            Dim mintSizeWidth As Integer
            Dim mintSizeHeight As Integer
            ''' <summary>
            ''' Each option n has Flag (True shows it), X/Y inside the group, a caption and _Chk
            ''' (initial tick, check groups only). fnc選択肢値 reads them by the name patterns
            ''' mblnchkNm{n}Flag, mintchkNm{n}_X and so on. Renaming one field therefore makes
            ''' GetField return Nothing and the layout throw during Load.
            ''' </summary>
            Dim mblnchkNm1Flag As Boolean
            Dim mintchkNm1_X As Integer
            Dim mintchkNm1_Y As Integer
            Dim mstrchkNm1 As String
            Dim mblnchkNm1_Chk As Boolean
            Dim mblnchkNm2Flag As Boolean
            Dim mintchkNm2_X As Integer
            Dim mintchkNm2_Y As Integer
            Dim mstrchkNm2 As String
            Dim mblnchkNm2_Chk As Boolean
            Dim mblnchkNm3Flag As Boolean
            Dim mintchkNm3_X As Integer
            Dim mintchkNm3_Y As Integer
            Dim mstrchkNm3 As String
            Dim mblnchkNm3_Chk As Boolean
            Dim mblnchkNm4Flag As Boolean
            Dim mintchkNm4_X As Integer
            Dim mintchkNm4_Y As Integer
            Dim mstrchkNm4 As String
            Dim mblnchkNm4_Chk As Boolean
            Dim mblnchkNm5Flag As Boolean
            Dim mintchkNm5_X As Integer
            Dim mintchkNm5_Y As Integer
            Dim mstrchkNm5 As String
            Dim mblnchkNm5_Chk As Boolean
            Dim mblnchkNm6Flag As Boolean
            Dim mintchkNm6_X As Integer
            Dim mintchkNm6_Y As Integer
            Dim mstrchkNm6 As String
            Dim mblnchkNm6_Chk As Boolean
            Dim mblnchkNm7Flag As Boolean
            Dim mintchkNm7_X As Integer
            Dim mintchkNm7_Y As Integer
            Dim mstrchkNm7 As String
            Dim mblnchkNm7_Chk As Boolean
            Dim mblnchkNm8Flag As Boolean
            Dim mintchkNm8_X As Integer
            Dim mintchkNm8_Y As Integer
            Dim mstrchkNm8 As String
            Dim mblnchkNm8_Chk As Boolean
        End Structure
#End Region

#Region "イベント宣言"
        ''' <summary>
        ''' ShownGo is raised after the form is first shown, and Disp_New_Go after Out for keys 5 to
        ''' 8. Out passes the F-key number 1 to 24. TxtIn, Lost and Got pass the slot number, which
        ''' is the same for the From and the To box. Txtchg always passes 9.
        ''' </summary>
        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        ''' <summary>
        ''' The radio and check events pass the option number 1 to 8 within radio group 1 to 3 or
        ''' check group 1 to 2.
        ''' </summary>
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
#End Region

#Region "変数宣言"
        '画面定義（呼出し側の配列に置換えられる）
        Public gudt項目Data(28) As 項目
        Public gudtCommandData(5) As Command項目
        ''' <summary>
        ''' Check groups 1 and 2 and radio groups 1 to 3 are read, and index 0 is not. Like
        ''' gudt項目Data, they are read only once, in Load, so they must be in place before the form
        ''' is shown.
        ''' </summary>
        Public gudtチェックボックス項目Data(2) As チェックボックス項目
        Public gudtラジオボックス項目Data(3) As チェックボックス項目
        ''' <summary>
        ''' Relative to gstrAPL_PATH. The 設定 dialog reads this definition file and rewrites its
        ''' printer.
        ''' </summary>
        Public mstr画面定義_File As String

        ''' <summary>
        ''' Used to fill the 店舗１ lists during Load, and handed to a 自由選択 form each time its button
        ''' is clicked.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB
        ''' <summary>
        ''' Set from the staff code typed after Shift+F1 (key 13).
        ''' </summary>
        Public glngIni担当者 As Long
        ' True の間、次に離れるテキストボックスは入力チェックしない（呼出し側の Lost で戻す）
        Public mblnChk_Cancel As Boolean
        ' 入力チェックエラー中
        Public mblnERR_On As Boolean
        Public gblnSNAME_Home_get As Boolean
        ' 使用可能なＦキー 1～24（13～24 は Shift+F1～F12）
        Public Fkey(24) As Boolean

        ''' <summary>
        ''' Header labels by index. This form writes 8 and the 設定 dialog writes 11.
        ''' </summary>
        Public CntHP As New cntヘッダー
        Public CntFP As New cntFキー

        '自由選択
        Public gFrm店舗選択 As New mFrm自由選択(1)
        Public gFrm部門選択 As New mFrm自由選択(6)
        Public gFrm仕入選択 As New mFrm自由選択(7)
        Public gFrmメーカー選択 As New mFrm自由選択(8)
        Public gFrm季節選択 As New mFrm自由選択(19)

        '入力項目（定義の項目番号順）
        Public txt店舗From As New NnsTextBox.NnsTextBox, txt店舗To As New NnsTextBox.NnsTextBox
        Public txt年月From As New NnsTextBox.NnsTextBox, txt年月To As New NnsTextBox.NnsTextBox
        Public txt日付From As New NnsTextBox.NnsTextBox, txt日付To As New NnsTextBox.NnsTextBox
        Public txt大分類From As New NnsTextBox.NnsTextBox, txt大分類To As New NnsTextBox.NnsTextBox
        Public txt分類From As New NnsTextBox.NnsTextBox, txt分類To As New NnsTextBox.NnsTextBox
        Public txt部門From As New NnsTextBox.NnsTextBox, txt部門To As New NnsTextBox.NnsTextBox
        Public txt仕入先From As New NnsTextBox.NnsTextBox, txt仕入先To As New NnsTextBox.NnsTextBox
        Public txtメーカーFrom As New NnsTextBox.NnsTextBox, txtメーカーTo As New NnsTextBox.NnsTextBox
        Public txt商品From As New NnsTextBox.NnsTextBox, txt商品To As New NnsTextBox.NnsTextBox
        Public txt得意先From As New NnsTextBox.NnsTextBox, txt得意先To As New NnsTextBox.NnsTextBox
        Public txt担当者From As New NnsTextBox.NnsTextBox, txt担当者To As New NnsTextBox.NnsTextBox
        Public txtクラスFrom As New NnsTextBox.NnsTextBox, txtクラスTo As New NnsTextBox.NnsTextBox
        Public txt委託From As New NnsTextBox.NnsTextBox, txt委託To As New NnsTextBox.NnsTextBox
        Public txtレポートFrom As New NnsTextBox.NnsTextBox, txtレポートTo As New NnsTextBox.NnsTextBox
        Public txtレジFrom As New NnsTextBox.NnsTextBox, txtレジTo As New NnsTextBox.NnsTextBox
        Public txt品番From As New NnsTextBox.NnsTextBox, txt品番to As New NnsTextBox.NnsTextBox
        Public txtカラーFrom As New NnsTextBox.NnsTextBox, txtカラーTo As New NnsTextBox.NnsTextBox
        Public txtサイズFrom As New NnsTextBox.NnsTextBox, txtサイズTo As New NnsTextBox.NnsTextBox
        Public txt季節From As New NnsTextBox.NnsTextBox, txt季節To As New NnsTextBox.NnsTextBox
        Public txt年月日From As New NnsTextBox.NnsTextBox, txt年月日To As New NnsTextBox.NnsTextBox
        Public txt年月日２From As New NnsTextBox.NnsTextBox, txt年月日２To As New NnsTextBox.NnsTextBox
        Public txt年月日３From As New NnsTextBox.NnsTextBox, txt年月日３To As New NnsTextBox.NnsTextBox
        Public txt年月日４From As New NnsTextBox.NnsTextBox, txt年月日４To As New NnsTextBox.NnsTextBox
        Public txt店舗１From As New NnsTextBox.NnsTextBox, txt店舗１To As New NnsTextBox.NnsTextBox
        Public txtテンダーFrom As New NnsTextBox.NnsTextBox, txtテンダーTo As New NnsTextBox.NnsTextBox
        ''' <summary>
        ''' Becomes the caption label of slot 2 in place of a new label.
        ''' </summary>
        Public lbl年月 As New Label
        ' 店舗１：店舗一覧から選ぶコンボと、入力した店舗の名称
        Public cbo店舗１from As New ComboBox, cbo店舗１To As New ComboBox
        Public lbl店舗１NmFrom As New Label, lbl店舗１NmTo As New Label

        ' 項目番号ごとの部品（24～26 は部品なし）
        Private mtxtFrom() As NnsTextBox.NnsTextBox
        Private mtxtTo() As NnsTextBox.NnsTextBox
        ''' <summary>
        ''' These arrays are filled only for slots that have boxes, and mbtn自由 only for slots with a
        ''' 自由選択 form.
        ''' </summary>
        Private mlbl名称(28) As Label
        Private mlblKara(28) As Label
        Private mlblNote(28) As Label
        Private mfrm自由(28) As mFrm自由選択
        Private mbtn自由(28) As Button
#End Region

#Region "フォーム"
        Public Sub New()
            MyBase.New()
            ' Layout stays suspended while the controls are added. ResumeLayout(False) then skips
            ' an immediate layout, because Load sets every position.
            Me.SuspendLayout()
            Me.ClientSize = New Size(1016, 730)
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.ControlBox = False
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            ' KeyPreview lets the form's KeyDown see the F-keys before the focused box does.
            Me.KeyPreview = True
            Me.ShowIcon = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.BackColor = Color.FromArgb(224, 224, 224)
            ' The header docks to the top and the F-key panel to the bottom. Slot controls are
            ' placed by absolute coordinates between them.
            CntHP.Dock = DockStyle.Top
            CntFP.Dock = DockStyle.Bottom
            Me.Controls.Add(CntHP)
            Me.Controls.Add(CntFP)

            ' The array position equals the slot number used by the definition, the events and the
            ' Tags: 1 店舗, 9 商品, 16 品番, 3 and 20 to 23 dates, 27 店舗１. A new box must go at its slot
            ' index in both arrays.
            mtxtFrom = New NnsTextBox.NnsTextBox() {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, _
                txt部門From, txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, _
                txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, _
                txt年月日３From, txt年月日４From, Nothing, Nothing, Nothing, txt店舗１From, txtテンダーFrom}
            mtxtTo = New NnsTextBox.NnsTextBox() {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, _
                txt部門To, txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, _
                txtレポートTo, txtレジTo, txt品番to, txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, _
                txt年月日３To, txt年月日４To, Nothing, Nothing, Nothing, txt店舗１To, txtテンダーTo}
            mfrm自由(1) = gFrm店舗選択
            mfrm自由(6) = gFrm部門選択
            mfrm自由(7) = gFrm仕入選択
            mfrm自由(8) = gFrmメーカー選択
            mfrm自由(19) = gFrm季節選択

            Dim i As Integer
            For i = 1 To 28
                ' Slots 0 and 24 to 26 get no caption, "～" or note label.
                If mtxtFrom(i) Is Nothing Then Continue For
                If i = 2 Then mlbl名称(i) = lbl年月 Else mlbl名称(i) = New Label
                mlblKara(i) = New Label With {.Text = "～", .Size = New Size(20, 20), .TextAlign = ContentAlignment.MiddleCenter}
                mlblNote(i) = New Label With {.AutoSize = True}
                Me.Controls.AddRange(New Control() {mlbl名称(i), mtxtFrom(i), mlblKara(i), mtxtTo(i), mlblNote(i)})
                For Each txt As NnsTextBox.NnsTextBox In New NnsTextBox.NnsTextBox() {mtxtFrom(i), mtxtTo(i)}
                    ' Every handler finds its slot through this Tag, so the From and To boxes
                    ' report the same number.
                    txt.Tag = i
                    AddHandler txt.Enter, AddressOf txt_Enter
                    AddHandler txt.Leave, AddressOf txt_Leave
                    AddHandler txt.KeyDown, AddressOf txt_KeyDown
                    ' Only slot 9 reports text changes, as Txtchg(9).
                    If i = 9 Then AddHandler txt.TextChanged, AddressOf txt商品_TextChanged
                Next
                If mfrm自由(i) IsNot Nothing Then
                    mbtn自由(i) = New Button With {.Text = "自由選択", .Size = New Size(100, 24), .Tag = i}
                    AddHandler mbtn自由(i).Click, AddressOf btn自由_Click
                    Me.Controls.Add(mbtn自由(i))
                End If
            Next
            ' DropDownList allows only listed stores, and TabStop False keeps Tab on the boxes.
            For Each cbo As ComboBox In New ComboBox() {cbo店舗１from, cbo店舗１To}
                cbo.DropDownStyle = ComboBoxStyle.DropDownList
                cbo.Size = New Size(150, 20)
                cbo.TabStop = False
                AddHandler cbo.SelectedIndexChanged, AddressOf cbo店舗１_SelectedIndexChanged
            Next
            AddHandler txt店舗１From.TextChanged, AddressOf txt店舗１_TextChanged
            AddHandler txt店舗１To.TextChanged, AddressOf txt店舗１_TextChanged
            lbl店舗１NmFrom.Size = New Size(100, 20)
            lbl店舗１NmTo.Size = New Size(100, 20)
            Me.Controls.AddRange(New Control() {cbo店舗１from, cbo店舗１To, lbl店舗１NmFrom, lbl店舗１NmTo})
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Lays the screen out from the definition the caller set before ShowDialog.
        ''' </summary>
        Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim i As Integer
            For i = 1 To 28
                If mtxtFrom(i) IsNot Nothing Then sub項目配置(i)
            Next
            For i = 1 To 2
                sub選択枠配置(gudtチェックボックス項目Data, i, False)
            Next
            ' Building a radio group checks its first shown option, which raises that group's Rbn
            ' event while the form loads.
            For i = 1 To 3
                sub選択枠配置(gudtラジオボックス項目Data, i, True)
            Next
        End Sub

        Private Sub mFrmプリント範囲_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        ''' <summary>
        ''' A box that fails its check must not keep the dialog open when the caller closes it.
        ''' </summary>
        Private Sub mFrmプリント範囲_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            e.Cancel = False
        End Sub
#End Region

#Region "画面配置"
        ''' <summary>
        ''' One definition slot: caption at (PosX, PosY), then the From box, "～" and the To box (or the
        ''' 自由選択 button for a free selection), then the note. Flag 0 hides them all.
        ''' </summary>
        Private Sub sub項目配置(ByVal i As Integer)
            Dim intX As Integer
            Dim intK As Integer
            Dim txt As NnsTextBox.NnsTextBox
            ' The date slots are 3 and 20 to 23. They get text mode 1, an initial value formatted
            ' by fnc日付初期値 and a width of 90.
            Dim bln日付 As Boolean = (i = 3 Or (i >= 20 And i <= 23))
            With gudt項目Data(i)
                Dim blnShow As Boolean = (.mintFlag <> 0)
                ' Slot 6 with flag 10 shows only the button at PosX+130 and moves X on by 104;
                ' with flag 1 the button is hidden and the boxes show. Slot 4 with flag 10 has no
                ' form, so its boxes show.
                Dim bln自由 As Boolean = mfrm自由(i) IsNot Nothing AndAlso (.mintFlag = 10 Or .mintFlag = 11)

                mlbl名称(i).Text = Trim(.mstrName)
                ' The caption is 128 wide and 3 pixels lower, to line up with the 22-high boxes.
                ' The rest of the row starts 130 right of PosX.
                mlbl名称(i).SetBounds(.mintPosX, .mintPosY + 3, 128, 20)
                mlbl名称(i).Visible = blnShow
                intX = .mintPosX + 130
                If mbtn自由(i) IsNot Nothing Then
                    mbtn自由(i).Location = New Point(intX, .mintPosY - 1)
                    ' The button takes the same TabIndex as the slot's From box, so it keeps the
                    ' boxes' place in the tab order.
                    mbtn自由(i).TabIndex = .mintIndex * 2
                    mbtn自由(i).Visible = bln自由
                    If bln自由 Then intX = intX + 104
                End If

                For intK = 0 To 1
                    If intK = 0 Then txt = mtxtFrom(i) Else txt = mtxtTo(i)
                    ' With flag 1 and mintToTxtFlag 0, only the From box shows. The "～" and the To
                    ' box are hidden, and X does not move for them.
                    Dim blnBox As Boolean = blnShow And Not bln自由 And (intK = 0 Or .mintToTxtFlag = 1)
                    If intK = 1 Then
                        mlblKara(i).Location = New Point(intX, .mintPosY)
                        mlblKara(i).Visible = blnBox
                        If blnBox Then intX = intX + 20
                    End If
                    If i = 16 Then
                        txt.NnsMode = 2
                        txt.Text = Trim(If(intK = 0, .mstrInitFrom, .mstrInitTo))
                    ElseIf bln日付 Then
                        txt.NnsMode = 1
                        txt.Text = fnc日付初期値(If(intK = 0, .mlngInitFrom, .mlngInitTo))
                    Else
                        ' CStr of the Long, so an initial value of 0 shows as "0".
                        txt.Text = CStr(If(intK = 0, .mlngInitFrom, .mlngInitTo))
                    End If
                    txt.MaxLength = If(bln日付, Math.Max(10, .mintNnsMaxByte), Math.Max(1, .mintNnsMaxByte))
                    ' mintNnsMaxByte 4 gives MaxLength 4 and width 48. A value of 2 gives a width
                    ' of 30, raised to 36. A date slot is 90 wide whatever its length.
                    txt.SetBounds(intX, .mintPosY, If(bln日付, 90, Math.Max(36, txt.MaxLength * 9 + 12)), 22)
                    txt.NnsMsg = Trim(.mstrMemo1)
                    ' From gets 2×mintIndex and To one more, so Tab goes From then To, and rows
                    ' follow mintIndex.
                    txt.TabIndex = .mintIndex * 2 + intK
                    txt.TabStop = (.mintTabStop <> 0)
                    txt.Visible = blnBox
                    ' X moves only past visible boxes, with a 4-pixel gap, so hidden parts leave
                    ' no hole in the row.
                    If blnBox Then intX = intX + txt.Width + 4
                    ' For 店舗１, the store list and name label come right after each box, and X
                    ' moves past them.
                    If i = 27 Then intX = fnc店舗１配置(intK, intX, .mintPosY, blnBox)
                Next
                mlblNote(i).Text = Trim(.mstrNoteContents)
                ' The note sits 8 pixels after whatever was placed last.
                mlblNote(i).Location = New Point(intX + 8, .mintPosY + 3)
                mlblNote(i).Visible = blnShow And .mintNoteFlag = 1
            End With
        End Sub

        ''' <summary>
        ''' A definition date yyyyMMdd as yyyy/MM/dd; 0 or no date gives today.
        ''' </summary>
        Private Function fnc日付初期値(ByVal lngDate As Long) As String
            Dim dtbDate As Date
            ' Format pads the number to eight digits. 0 gives "00000000", which is no date, so
            ' today is used, as it is for an impossible month or day.
            If Date.TryParseExact(Format(lngDate, "00000000"), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtbDate) = False Then
                dtbDate = Now
            End If
            Return Format(dtbDate, "yyyy/MM/dd")
        End Function

        ''' <summary>
        ''' 店舗１: the store list beside each box and the name of the store typed in it; returns the next X.
        ''' </summary>
        Private Function fnc店舗１配置(ByVal intK As Integer, ByVal intX As Integer, ByVal intY As Integer, ByVal blnShow As Boolean) As Integer
            Dim cbo As ComboBox = If(intK = 0, cbo店舗１from, cbo店舗１To)
            Dim lbl As Label = If(intK = 0, lbl店舗１NmFrom, lbl店舗１NmTo)
            ' The list is 150 wide at X, and the name label starts 4 pixels after it and is 100
            ' wide. The returned X is 258 further on (150 + 4 + 100 + 4); a hidden row leaves X
            ' unchanged.
            cbo.Location = New Point(intX, intY)
            lbl.Location = New Point(intX + 154, intY + 3)
            cbo.Visible = blnShow
            lbl.Visible = blnShow
            If blnShow Then
                ' The TENPO master is read once per box, and each entry is "CD:NM".
                ' cbo店舗１_SelectedIndexChanged relies on the code coming first.
                For Each dRow As DataRow In mFrm自由選択.fncマスタ取得(mcnnMate, 1).Rows
                    cbo.Items.Add(dRow("CD").ToString & ":" & dRow("NM").ToString)
                Next
                Return intX + 258
            End If
            Return intX
        End Function

        ''' <summary>
        ''' A check (blnRadio False) or radio group with its options whose flag is on. Checks start from
        ''' their _Chk field; a radio group starts with its first option chosen.
        ''' </summary>
        Private Sub sub選択枠配置(ByVal udt() As チェックボックス項目, ByVal intG As Integer, ByVal blnRadio As Boolean)
            Dim intN As Integer
            Dim btn As ButtonBase
            Dim rbn1st As RadioButton = Nothing
            ' Only flag 1 builds the group; otherwise no GroupBox is made.
            If udt(intG).mintFlag <> 1 Then Exit Sub
            Dim gbx As New GroupBox
            gbx.Text = Trim(udt(intG).mstrGbxNm)
            gbx.SetBounds(udt(intG).mintLocationX, udt(intG).mintLocationY, udt(intG).mintSizeWidth, udt(intG).mintSizeHeight)
            ' 200 + group puts the groups after the boxes in tab order as long as mintIndex stays
            ' below 100.
            gbx.TabIndex = 200 + intG
            Me.Controls.Add(gbx)
            For intN = 1 To 8
                ' Options whose Flag is False are skipped, while the Tag keeps the definition's
                ' option number.
                If CBool(fnc選択肢値(udt(intG), "mblnchkNm{0}Flag", intN)) = False Then Continue For
                If blnRadio Then btn = New RadioButton Else btn = New CheckBox
                btn.Text = CStr(fnc選択肢値(udt(intG), "mstrchkNm{0}", intN))
                btn.Location = New Point(CInt(fnc選択肢値(udt(intG), "mintchkNm{0}_X", intN)), CInt(fnc選択肢値(udt(intG), "mintchkNm{0}_Y", intN)))
                btn.AutoSize = True
                ' The Tag packs group and option: group 2, option 3 gives 23. The handlers split
                ' it with \ 10 and Mod 10, which works because options stop at 8.
                btn.Tag = intG * 10 + intN
                gbx.Controls.Add(btn)
                ' Radio buttons in one GroupBox exclude each other without further code.
                If blnRadio Then
                    AddHandler CType(btn, RadioButton).CheckedChanged, AddressOf rbn_CheckedChanged
                    If rbn1st Is Nothing Then rbn1st = CType(btn, RadioButton)
                Else
                    ' The initial tick is set before the handler is added, so no Chk event reports
                    ' it.
                    CType(btn, CheckBox).Checked = CBool(fnc選択肢値(udt(intG), "mblnchkNm{0}_Chk", intN))
                    AddHandler CType(btn, CheckBox).CheckedChanged, AddressOf chk_CheckedChanged
                End If
            Next
            ' This is checked after the handlers are attached, so the caller receives
            ' Rbn{group}Chg for the lowest-numbered shown option while the form loads.
            If rbn1st IsNot Nothing Then rbn1st.Checked = True
        End Sub

        ''' <summary>
        ''' Field strName (with {0} for the option number) of a check/radio definition.
        ''' </summary>
        Private Function fnc選択肢値(ByVal udt As チェックボックス項目, ByVal strName As String, ByVal intN As Integer) As Object
            ' Builds the field name: "mintchkNm{0}_X" with 3 gives mintchkNm3_X. It then reads
            ' that field from the passed structure by reflection. A name with no such field makes
            ' GetField return Nothing and the call throw.
            Return GetType(チェックボックス項目).GetField(String.Format(strName, intN)).GetValue(udt)
        End Function
#End Region

#Region "入力項目イベント"
        Private Sub txt_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The slot comes from the Tag set in the constructor.
            Dim intSlot As Integer = CInt(CType(sender, Control).Tag)
            ' While a box reports an error its message stays (Mono enters the box again after the check).
            If mblnERR_On = False Then
                ' The slot's mstrMemo1 becomes the message-line guide for this box.
                CntFP.mcntFPstrMsg = Trim(gudt項目Data(intSlot).mstrMemo1)
                CntFP.cntsubFP_Disp(5)
            End If
            ' A box is entered with its text selected, so typing replaces it (Mono selects only on the first entry).
            CType(sender, TextBox).SelectAll()
            RaiseEvent Frmプリント範囲_Got(intSlot)
        End Sub

        Private Sub txt_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Raised on every leave, whatever takes the focus. Input checks belong to the caller's
            ' Lost handler.
            RaiseEvent Frmプリント範囲_Lost(CInt(CType(sender, Control).Tag))
        End Sub

        Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode <> Keys.Enter Then Exit Sub
            ' SuppressKeyPress keeps Enter from reaching the box. TxtIn is raised before the focus
            ' moves. SelectNextControl then goes forward over tab stops, into containers, and
            ' wraps after the last one, which raises Lost for this box.
            e.SuppressKeyPress = True
            RaiseEvent Frmプリント範囲_TxtIn(CInt(CType(sender, Control).Tag))
            Me.SelectNextControl(CType(sender, Control), True, True, True, True)
        End Sub

        Private Sub txt商品_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent Frmプリント範囲_Txtchg(9)
        End Sub

        Private Sub txt店舗１_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim lbl As Label = If(sender Is txt店舗１From, lbl店舗１NmFrom, lbl店舗１NmTo)
            ' A hidden 店舗１ row never shows names.
            If gudt項目Data(27).mintFlag = 0 Then Exit Sub
            Dim lngCd As Long
            ' TryParse followed by the Integer bound keeps CInt from overflowing. Empty or
            ' non-numeric text, or a code above Integer.MaxValue, clears the label instead of
            ' calling FncTenpo_Nm_Get.
            If Long.TryParse(CType(sender, TextBox).Text, lngCd) AndAlso lngCd <= Integer.MaxValue Then
                lbl.Text = FncTenpo_Nm_Get(CInt(lngCd))
            Else
                lbl.Text = ""
            End If
        End Sub

        Private Sub cbo店舗１_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim txt As TextBox = If(sender Is cbo店舗１from, txt店舗１From, txt店舗１To)
            ' Val reads the number before the colon, so "12:NM" gives 12. Writing "12" into the
            ' box raises its TextChanged, which fills the name label.
            txt.Text = CStr(CLng(Val(CType(sender, ComboBox).Text)))
        End Sub

        Private Sub btn自由_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The connection is handed over on every click. The title is the row's caption without
            ' "*", trimmed and without a trailing ":" or "：", so "*部門:" gives "部門 自由選択".
            Dim intSlot As Integer = CInt(CType(sender, Control).Tag)
            With mfrm自由(intSlot)
                .mcnnMate = mcnnMate
                .sub選択表示(Me, Trim(Replace(gudt項目Data(intSlot).mstrName, "*", "")).TrimEnd(":"c, "："c) & " 自由選択")
            End With
        End Sub

        Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim chk As CheckBox = CType(sender, CheckBox)
            Dim intG As Integer = CInt(chk.Tag) \ 10
            Dim intN As Integer = CInt(chk.Tag) Mod 10
            ' Group 1 goes to Chk1Chg and every other group to Chk2chg, and only groups 1 and 2
            ' are built. The event fires for ticking and unticking alike.
            If intG = 1 Then
                RaiseEvent Frmプリント範囲_Chk1Chg(intN)
            Else
                RaiseEvent Frmプリント範囲_Chk2chg(intN)
            End If
        End Sub

        Private Sub rbn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim rbn As RadioButton = CType(sender, RadioButton)
            ' Changing the choice raises CheckedChanged on both the old and the new button. Only
            ' the newly checked one reports, so each change gives one event.
            If rbn.Checked = False Then Exit Sub
            Dim intN As Integer = CInt(rbn.Tag) Mod 10
            Select Case CInt(rbn.Tag) \ 10
                Case 1
                    RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
                Case 2
                    RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
                Case 3
                    RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
            End Select
        End Sub
#End Region

#Region "Ｆキー"
        ''' <summary>
        ''' F1..F12 are keys 1..12, Shift+F1..F12 are 13..24; only keys enabled in Fkey act.
        ''' </summary>
        Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            ' Keys.F1 to Keys.F12 are consecutive values, so F3 gives 3 and Shift+F3 gives 3 + 12
            ' = 15. Ctrl and Alt are not looked at.
            If e.KeyCode < Keys.F1 Or e.KeyCode > Keys.F12 Then Exit Sub
            Dim intKey As Integer = e.KeyCode - Keys.F1 + 1
            If e.Shift Then intKey = intKey + 12
            ' The key is marked handled even when it is disabled, so the focused box never acts on
            ' an F-key. Fkey governs the keyboard and the buttons' Enabled state governs clicks;
            ' subFkey_Function makes the two agree.
            e.Handled = True
            If Fkey(intKey) Then subFkey_Out(intKey)
        End Sub

        ''' <summary>
        ''' Raises Out for the key (also from a click on the F-key panel). 13 then asks for the staff
        ''' code; after an output (5..8) the caller puts the focus back through Disp_New_Go.
        ''' </summary>
        Friend Sub subFkey_Out(ByVal intKey As Integer)
            ' Out is raised first for every key, before the handling below. Key 13 is Shift+F1.
            RaiseEvent Frmプリント範囲_Out(intKey)
            Select Case intKey
                Case 13
                    sub担当者入力()
                Case 5 To 8
                    ' The output's message stays on the line when the focus goes back to a box.
                    Dim strMsg As String = CntFP.mcntFPstrMsg
                    RaiseEvent Frmプリント範囲_Disp_New_Go()
                    CntFP.mcntFPstrMsg = strMsg
                    CntFP.cntsubFP_Disp(5)
            End Select
        End Sub

        Private Sub sub担当者入力()
            Dim lngTanto As Long
            ' Only a whole number of 0 or more is taken. Cancel, blank input or other text leaves
            ' the staff code and the header as they were. 42 shows as "00042", and codes over five
            ' digits show in full.
            If Long.TryParse(Trim(InputBox("担当者コードを入力してください。", Me.Text, "")), lngTanto) AndAlso lngTanto >= 0 Then
                glngIni担当者 = lngTanto
                CntHP.mcntHP_NAME(8) = Format(lngTanto, "00000")
                CntHP.mcntHP_Disp()
            End If
            ' The box gets its focus back: without a window manager Mono's InputBox leaves none, and no key works.
            If Me.ActiveControl IsNot Nothing Then Me.ActiveControl.Focus()
        End Sub

        ''' <summary>
        ''' Enables exactly the keys set in Fkey(1..24) and redisplays the panel.
        ''' </summary>
        Public Sub subFkey_Function()
            Dim i As Integer
            For i = 1 To 24
                ' Fkey(0) is not copied. cntsubFP_Disp(1) also applies the key names and colors,
                ' so set those before calling.
                CntFP.mcntFPintF_FUNC(i) = Fkey(i)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' ヘッダー部: 0 タイトル（大）, 1 設定名, 2 版, 3/4 店舗番号, 5/6 端末番号, 7/8 担当者, 9/10 予備, 11 プリンター。
    ''' </summary>
    Public Class cntヘッダー
        Inherits Panel

        Public mcntHP_NAME(11) As String
        Private mlblName(11) As Label

        Public Sub New()
            ' The X of each label by index. Labels 0 and 2 sit on the upper line at Y 10, and the
            ' others on the lower line at Y 58.
            Dim intX() As Integer = {12, 14, 900, 330, 395, 460, 525, 590, 645, 710, 760, 810}
            Dim i As Integer
            Me.Height = 90
            Me.BackColor = Color.MidnightBlue
            For i = 0 To 11
                mlblName(i) = New Label With {.AutoSize = True, .ForeColor = Color.White, .Location = New Point(intX(i), If(i = 0 Or i = 2, 10, 58))}
                Me.Controls.Add(mlblName(i))
            Next
            mlblName(0).Font = New Font(Me.Font.FontFamily, 20, FontStyle.Bold)
            mcntHP_Init()
        End Sub

        Public Sub mcntHP_Init()
            Dim i As Integer
            For i = 0 To 11
                mcntHP_NAME(i) = ""
            Next
            mcntHP_Disp()
        End Sub

        ''' <summary>
        ''' Names reach the screen only through this method; writing mcntHP_NAME alone changes
        ''' nothing visible.
        ''' </summary>
        Public Sub mcntHP_Disp()
            Dim i As Integer
            For i = 0 To 11
                mlblName(i).Text = mcntHP_NAME(i)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Ｆキー部: メッセージ行と進捗、F1～F12 と Shift+F1～F12 の２段のボタン。
    ''' </summary>
    Public Class cntFキー
        Inherits Panel

        ''' <summary>
        ''' Indexed by key 1 to 24, like Fkey. Index 0 is reset but never shown.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        ''' <summary>
        ''' The lower caption also decides visibility: a key whose lower caption is empty is hidden.
        ''' </summary>
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        ' 0 最大値, 1 現在値
        Public mcntFPintPbar(1) As Integer

        Private mbtnF(24) As Button
        Private mlblMsg As New Label
        Private mpgbBar As New ProgressBar

        Public Sub New()
            Dim intN As Integer
            Dim intK As Integer
            Me.Height = 112
            ' ボタンへ移っても直前の入力項目をチェックしない（パネルも含めて）
            Me.CausesValidation = False
            mlblMsg.SetBounds(8, 4, 680, 20)
            mlblMsg.BorderStyle = BorderStyle.Fixed3D
            mlblMsg.BackColor = Color.White
            mlblMsg.ForeColor = Color.Black
            mpgbBar.SetBounds(700, 4, 300, 20)
            Me.Controls.AddRange(New Control() {mlblMsg, mpgbBar, New Label With {.Text = "Shift", .AutoSize = True, .Location = New Point(2, 82)}})
            For intN = 1 To 24
                intK = (intN - 1) Mod 12
                mbtnF(intN) = New Button With {.Tag = intN, .TabStop = False, .CausesValidation = False}
                ' Twelve columns in blocks of four, with 6 extra pixels between blocks: F5 (column
                ' 4) sits at X 40 + 316 + 6 = 362. Keys 13 to 24 form the Shift row at Y 70.
                mbtnF(intN).SetBounds(40 + intK * 79 + (intK \ 4) * 6, If(intN <= 12, 30, 70), 78, 38)
                AddHandler mbtnF(intN).Click, AddressOf btnF_Click
                AddHandler mbtnF(intN).Enter, AddressOf btnF_Enter
                Me.Controls.Add(mbtnF(intN))
            Next
            mcntFP_Init()
        End Sub

        ''' <summary>
        ''' Resets the values only; the screen changes at the next cntsubFP_Disp.
        ''' </summary>
        Public Sub mcntFP_Init()
            Dim intN As Integer
            For intN = 0 To 24
                mcntFPintF_FUNC(intN) = False
                mcntFPstrL_NAME(intN) = ""
                mcntFPstrB_NAME(intN) = ""
                mcntFPcolBColor(intN) = Color.Empty
                mcntFPcolFColor(intN) = Color.Empty
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        ''' <summary>
        ''' 1 the keys, 5 the message line, 6 the progress bar (value clamped to the maximum).
        ''' </summary>
        Public Sub cntsubFP_Disp(ByVal intNo As Integer)
            Dim intN As Integer
            Select Case intNo
                Case 1
                    For intN = 1 To 24
                        With mbtnF(intN)
                            .Text = mcntFPstrL_NAME(intN) & vbCrLf & mcntFPstrB_NAME(intN)
                            .BackColor = mcntFPcolBColor(intN)
                            .ForeColor = mcntFPcolFColor(intN)
                            .Enabled = mcntFPintF_FUNC(intN)
                            .Visible = (mcntFPstrB_NAME(intN) <> "")
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    ' Refresh paints the message at once, without waiting for the message loop;
                    ' any other intNo does nothing.
                    mlblMsg.Refresh()
                Case 6
                    ' With a maximum of 100 and a current value of 150, the bar shows 100. A
                    ' negative current value shows 0.
                    mpgbBar.Maximum = Math.Max(0, mcntFPintPbar(0))
                    mpgbBar.Value = Math.Min(Math.Max(0, mcntFPintPbar(1)), mpgbBar.Maximum)
                    mpgbBar.Refresh()
            End Select
        End Sub

        Private Sub btnF_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim frm As mFrmプリント範囲 = TryCast(FindForm(), mFrmプリント範囲)
            ' Only a panel placed on mFrmプリント範囲 acts. The click reaches subFkey_Out without
            ' checking Fkey, because a disabled button cannot be clicked.
            If frm IsNot Nothing Then frm.subFkey_Out(CInt(CType(sender, Control).Tag))
        End Sub

        ''' <summary>
        ''' A mouse click on a key moves the focus here: the box just left is not checked.
        ''' </summary>
        Private Sub btnF_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim frm As mFrmプリント範囲 = TryCast(FindForm(), mFrmプリント範囲)
            If frm IsNot Nothing Then frm.mblnChk_Cancel = True
        End Sub
    End Class

    ''' <summary>
    ''' 自由選択画面（店舗 1, 部門 6, 仕入先 7, メーカー 8, 季節 19 で共用）。マスタのコードと名称を
    ''' チェック一覧で選び、OK で項目の配列と件数（0..Max-1）に入れる。一度も OK していなければ件数 0。
    ''' </summary>
    Public Class mFrm自由選択
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' 選択１件。呼出し側が店舗は blnTSEL、部門は blnBSEL、他は blnSEL を読むので同じ値を持つ。
        ''' </summary>
        Public Structure 選択項目
            Dim intCd As Integer
            Dim blnSEL As Boolean
            Dim blnTSEL As Boolean
            Dim blnBSEL As Boolean
        End Structure

        ''' <summary>
        ''' Only the pair matching the item number given to the constructor is ever set. Max counts
        ''' all master rows, ticked or not, and each entry carries its own flag.
        ''' </summary>
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As 選択項目
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET() As 選択項目
        Public mintSiire_Max As Integer
        Public mudtSiire_SET() As 選択項目
        Public mintmaker_Max As Integer
        Public mudtmaker_SET() As 選択項目
        Public mintKisetu_Max As Integer
        Public mudtKISETU_SET() As 選択項目
        Public mcnnMate As OracleConnection

        Private mint項目 As Integer
        ''' <summary>
        ''' Starts empty, so the first display ticks nothing.
        ''' </summary>
        Private mudt選択() As 選択項目 = New 選択項目() {}
        ''' <summary>
        ''' Rows are in the same order as the list items; btnOK_Click pairs row i with item i.
        ''' </summary>
        Private mdtbMaster As DataTable
        Private clb選択 As New CheckedListBox
        Private WithEvents btnOK As New Button
        Private btnCancel As New Button

        Public Sub New(ByVal int項目 As Integer)
            MyBase.New()
            mint項目 = int項目
            Me.ClientSize = New Size(360, 430)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowIcon = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            clb選択.SetBounds(8, 8, 344, 374)
            ' One click toggles a tick, and Enter presses OK through AcceptButton.
            clb選択.CheckOnClick = True
            btnOK.SetBounds(190, 392, 78, 30)
            btnOK.Text = "OK"
            btnCancel.SetBounds(274, 392, 78, 30)
            btnCancel.Text = "キャンセル"
            btnCancel.DialogResult = DialogResult.Cancel
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            Me.Controls.AddRange(New Control() {clb選択, btnOK, btnCancel})
        End Sub

        ''' <summary>
        ''' Reads the master anew and shows it with the codes chosen last time ticked.
        ''' </summary>
        Friend Sub sub選択表示(ByVal owner As IWin32Window, ByVal strTitle As String)
            Dim intCd As Integer
            Me.Text = strTitle
            ' The master is read again on every display, so new codes appear, and codes that were
            ' removed drop out at the next OK.
            mdtbMaster = fncマスタ取得(mcnnMate, mint項目)
            clb選択.Items.Clear()
            For Each dRow As DataRow In mdtbMaster.Rows
                intCd = CInt(dRow("CD"))
                clb選択.Items.Add(Format(intCd) & ":" & dRow("NM").ToString, _
                                  Array.Exists(mudt選択, Function(udt) udt.intCd = intCd And udt.blnSEL))
            Next
            ' Cancel closes without touching the stored selections.
            Me.ShowDialog(owner)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            Dim intMax As Integer = clb選択.Items.Count
            ' An empty master gives udt(-1), an empty array, and Max 0.
            Dim udt(intMax - 1) As 選択項目
            Dim i As Integer
            For i = 0 To intMax - 1
                ' Row i and item i are the same record, because both were built from mdtbMaster in
                ' order.
                udt(i).intCd = CInt(mdtbMaster.Rows(i)("CD"))
                udt(i).blnSEL = clb選択.GetItemChecked(i)
                udt(i).blnTSEL = udt(i).blnSEL
                udt(i).blnBSEL = udt(i).blnSEL
            Next
            ' Kept so that the next display ticks the same codes.
            mudt選択 = udt
            Select Case mint項目
                Case 1
                    mudtTENPO_SET = udt
                    mintTenpo_Max = intMax
                Case 6
                    mudtBUMON_SET = udt
                    mintBumon_Max = intMax
                Case 7
                    mudtSiire_SET = udt
                    mintSiire_Max = intMax
                Case 8
                    mudtmaker_SET = udt
                    mintmaker_Max = intMax
                Case 19
                    mudtKISETU_SET = udt
                    mintKisetu_Max = intMax
            End Select
            Me.DialogResult = DialogResult.OK
        End Sub

        ''' <summary>
        ''' Codes (CD) and names (NM) of the item's master for the company, by code: 1 TENPO, 6 BUMON,
        ''' 7 SIIRE, 8 MAKER, 19 季節 (その他名 MAIN 30).
        ''' </summary>
        Friend Shared Function fncマスタ取得(ByVal cnn As OracleConnection, ByVal int項目 As Integer) As DataTable
            Dim strTable As String
            Select Case int項目
                Case 1
                    strTable = "TENPO"
                Case 6
                    strTable = "BUMON"
                Case 7
                    strTable = "SIIRE"
                Case 8
                    strTable = "MAKER"
                Case Else
                    ' Any other number, 19 included, reads SNAME group 30, with SUB as the code.
                    Return clsCommDB.fncSQL_Get(cnn, "SELECT SUB AS CD, NM FROM SNAME WHERE KAISYA = :P0 AND MAIN = 30 ORDER BY SUB", gintIni会社)
            End Select
            ' The table name doubles as its code column. The CD and NM aliases give every caller
            ' the same columns, ordered by code, and gintIni会社 is passed along with the :P0
            ' placeholder.
            Return clsCommDB.fncSQL_Get(cnn, "SELECT " & strTable & " AS CD, NM FROM " & strTable & " WHERE KAISYA = :P0 ORDER BY " & strTable, gintIni会社)
        End Function
    End Class

End Namespace
