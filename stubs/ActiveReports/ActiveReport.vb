' Stand-in for the report engine (DataDynamics.ActiveReports): the report base class.
' LoadLayout reads the .rpx (this stand-in's own plain XML, see below) from an embedded resource;
' Run raises DataInitialize, then FetchData until EOF, opens/closes the group headers/footers on
' their DataField, raises each section's Format and lays the sections out on pages (Document).
'
' .rpx: <Report PageWidth PageHeight Margin FontName FontSize>
'         <Section Type="PageHeader|GroupHeader|Detail|GroupFooter|PageFooter" Name Height [DataField]>
'           <Label|TextBox Name Left Top Width Height [Text] [DataField] [Visible] [FontName] [FontSize] [Bold]
'                          [Align=Left|Center|Right] [SummaryType=PageCount] [SummaryRunning=None|All]/>
'           <Line Name X1 Y1 X2 Y2 [Weight] [Visible]/>
'       Positions are inches inside the margins; section Top is relative to the section.
Imports System.Xml
Imports DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports

    Public Class Field
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Friend mdic As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Public Function Add(ByVal strName As String) As Field
            If Not mdic.ContainsKey(strName) Then mdic(strName) = New Field With {.Name = strName}
            Return mdic(strName)
        End Function

        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                If Not mdic.ContainsKey(strName) Then Throw New ArgumentException("フィールドが追加されていません: " & strName)
                Return mdic(strName)
            End Get
        End Property

        ''' <summary>全フィールドの現在値の写し（フッターは閉じるグループの値で埋めるため）</summary>
        Friend Function fncSnapshot() As Dictionary(Of String, Object)
            Dim dic As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each f As Field In mdic.Values
                dic(f.Name) = f.Value
            Next
            Return dic
        End Function
    End Class

    Public Class ActiveReport

        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean = True
        End Class

        Public Delegate Sub FetchEventHandler(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public Event DataInitialize As EventHandler
        Public Event FetchData As FetchEventHandler

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As Global.DataDynamics.ActiveReports.Document.Document

        ' ページ設定（インチ）
        Public Property PageWidth As Single = 11.69
        Public Property PageHeight As Single = 8.27
        Public Property Margin As Single = 0.3

        Private mpage As Page
        Private msngY As Single

#Region "レイアウト読込"
        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
            Using stm As Stream = typ.Assembly.GetManifestResourceStream(strResource)
                If stm Is Nothing Then Throw New ArgumentException("レイアウトのリソースがありません: " & strResource)
                Dim xdoc As New XmlDocument
                xdoc.Load(stm)
                subLayout(xdoc.DocumentElement)
            End Using
        End Sub

        Private Sub subLayout(ByVal xRep As XmlElement)
            PageWidth = fncSng(xRep, "PageWidth", PageWidth)
            PageHeight = fncSng(xRep, "PageHeight", PageHeight)
            Margin = fncSng(xRep, "Margin", Margin)
            Dim strFont As String = fncStr(xRep, "FontName", "IPAGothic")
            Dim sngSize As Single = fncSng(xRep, "FontSize", 8)
            Sections.Clear()
            For Each xSec As XmlElement In xRep.SelectNodes("Section")
                Dim sec As Section
                Select Case xSec.GetAttribute("Type")
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader" : sec = New GroupHeader With {.DataField = fncStr(xSec, "DataField", "")}
                    Case "Detail" : sec = New Detail
                    Case "GroupFooter" : sec = New GroupFooter
                    Case Else : sec = New PageFooter
                End Select
                sec.Name = xSec.GetAttribute("Name")
                sec.Height = fncSng(xSec, "Height", 0)
                For Each xCtl As XmlElement In xSec.ChildNodes.OfType(Of XmlElement)()
                    sec.Controls.Add(fncControl(xCtl, strFont, sngSize))
                Next
                Sections.Add(sec)
            Next
        End Sub

        Private Function fncControl(ByVal x As XmlElement, ByVal strFont As String, ByVal sngSize As Single) As ARControl
            Dim ctl As ARControl
            Select Case x.Name
                Case "Line"
                    ctl = New Line With {.X1 = fncSng(x, "X1", 0), .Y1 = fncSng(x, "Y1", 0), .X2 = fncSng(x, "X2", 0),
                                         .Y2 = fncSng(x, "Y2", 0), .LineWeight = fncSng(x, "Weight", 1)}
                Case Else
                    Dim txt As TextControl
                    If x.Name = "Label" Then
                        txt = New Label
                    Else
                        txt = New TextBox With {.SummaryType = fncStr(x, "SummaryType", ""),
                            .SummaryRunning = CType([Enum].Parse(GetType(SummaryRunning), fncStr(x, "SummaryRunning", "None")), SummaryRunning)}
                    End If
                    With txt
                        .Text = fncStr(x, "Text", "")
                        .DataField = fncStr(x, "DataField", "")
                        .FontName = fncStr(x, "FontName", strFont)
                        .FontSize = fncSng(x, "FontSize", sngSize)
                        .Bold = (fncStr(x, "Bold", "False") = "True")
                        Select Case fncStr(x, "Align", "Left")
                            Case "Center" : .Alignment = StringAlignment.Center
                            Case "Right" : .Alignment = StringAlignment.Far
                            Case Else : .Alignment = StringAlignment.Near
                        End Select
                    End With
                    ctl = txt
            End Select
            With ctl
                .Name = x.GetAttribute("Name")
                .Left = fncSng(x, "Left", 0)
                .Top = fncSng(x, "Top", 0)
                .Width = fncSng(x, "Width", 0)
                .Height = fncSng(x, "Height", 0)
                .Visible = (fncStr(x, "Visible", "True") = "True")
            End With
            Return ctl
        End Function

        Private Shared Function fncStr(ByVal x As XmlElement, ByVal strAttr As String, ByVal strDef As String) As String
            Return If(x.HasAttribute(strAttr), x.GetAttribute(strAttr), strDef)
        End Function

        Private Shared Function fncSng(ByVal x As XmlElement, ByVal strAttr As String, ByVal sngDef As Single) As Single
            Return If(x.HasAttribute(strAttr), Single.Parse(x.GetAttribute(strAttr), Globalization.CultureInfo.InvariantCulture), sngDef)
        End Function
#End Region

#Region "実行"
        ''' <summary>
        ''' DataInitialize → FetchData を EOF まで。グループヘッダーはレイアウト順に外→内、
        ''' フッターは内→外で対になる。明細 N の Format は取得 N の直後（取得 N+1 の前）、
        ''' グループ切替のフッターは取得 N+1 の後・明細 N+1 の前に、前レコードの値で組む。
        ''' </summary>
        Public Sub Run()
            ' Nothing in this stub raises ReportStart, ReportEnd, or a section's BeforePrint or
            ' AfterPrint, all of which ActiveReports raises around a run.
            _Document = New Global.DataDynamics.ActiveReports.Document.Document
            mpage = Nothing
            RaiseEvent DataInitialize(Me, EventArgs.Empty)

            Dim lstH As List(Of GroupHeader) = Sections.OfType(Of GroupHeader)().ToList()
            Dim lstF As List(Of GroupFooter) = Sections.OfType(Of GroupFooter)().ToList()
            Dim secD As Detail = Sections.OfType(Of Detail)().FirstOrDefault()
            Dim dicPrev As Dictionary(Of String, Object) = Nothing
            Dim strPrev() As String = Nothing

            subNewPage()
            Do
                Dim e As New FetchEventArgs
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do

                Dim strKey(lstH.Count - 1) As String
                For h As Integer = 0 To lstH.Count - 1
                    strKey(h) = fncText(Fields(lstH(h).DataField).Value)
                Next
                Dim k As Integer = 0
                If dicPrev IsNot Nothing Then
                    k = lstH.Count
                    For h As Integer = 0 To lstH.Count - 1
                        If strKey(h) <> strPrev(h) Then k = h : Exit For
                    Next
                    subCloseGroups(lstH.Count, lstF, k, dicPrev)
                End If
                Dim dicNow As Dictionary(Of String, Object) = Fields.fncSnapshot()
                For h As Integer = k To lstH.Count - 1
                    subPut(lstH(h), dicNow)
                Next
                If secD IsNot Nothing Then subPut(secD, dicNow)
                dicPrev = Fields.fncSnapshot()
                strPrev = strKey
            Loop
            If dicPrev IsNot Nothing Then subCloseGroups(lstH.Count, lstF, 0, dicPrev)
            subPageFooter()
            subPageNumbers()
        End Sub

        ''' <summary>内側から k 段目までのフッターを閉じる（フッター j はヘッダー n-1-j と対）</summary>
        Private Sub subCloseGroups(ByVal n As Integer, ByVal lstF As List(Of GroupFooter), ByVal k As Integer, ByVal dic As Dictionary(Of String, Object))
            For h As Integer = n - 1 To k Step -1
                Dim j As Integer = n - 1 - h
                If j < lstF.Count Then subPut(lstF(j), dic)
            Next
        End Sub

        Private Shared Function fncText(ByVal obj As Object) As String
            If obj Is Nothing OrElse IsDBNull(obj) Then Return ""
            Return obj.ToString()
        End Function

        ''' <summary>バインド → Format → 表示なら配置（入らなければ改ページ）</summary>
        Private Sub subPut(ByVal sec As Section, ByVal dic As Dictionary(Of String, Object))
            subBind(sec, dic)
            sec.mlstBookmark.Clear()
            sec.subFormat()
            If Not sec.Visible Then Exit Sub
            ' In this stub a section is placed at its layout Height whatever its text holds,
            ' unlike ActiveReports, where a section with CanGrow grows to fit its controls.
            If msngY + sec.Height > fncBottom() AndAlso msngY > mpage.BodyTop Then
                subPageFooter()
                subNewPage()
            End If
            subSnapshot(sec, msngY)
            For Each strBm As String In sec.mlstBookmark
                _Document.subAddBookmark(strBm, _Document.Pages.Count)
            Next
            msngY += sec.Height
        End Sub

        Private Sub subBind(ByVal sec As Section, ByVal dic As Dictionary(Of String, Object))
            For Each txt As TextControl In sec.Controls.OfType(Of TextControl)()
                If txt.DataField <> "" Then
                    txt.Text = If(dic.ContainsKey(txt.DataField), fncText(dic(txt.DataField)), "")
                End If
            Next
        End Sub

        Private Function fncBottom() As Single
            Dim secF As PageFooter = Sections.OfType(Of PageFooter)().FirstOrDefault()
            Return PageHeight - Margin - If(secF IsNot Nothing AndAlso secF.Visible, secF.Height, 0)
        End Function

        Private Sub subNewPage()
            mpage = New Page(PageWidth, PageHeight)
            _Document.Pages.Add(mpage)
            msngY = Margin
            Dim secH As PageHeader = Sections.OfType(Of PageHeader)().FirstOrDefault()
            If secH IsNot Nothing Then
                subBind(secH, Fields.fncSnapshot())
                secH.subFormat()
                If secH.Visible Then
                    subSnapshot(secH, msngY)
                    msngY += secH.Height
                End If
            End If
            mpage.BodyTop = msngY
        End Sub

        Private Sub subPageFooter()
            Dim secF As PageFooter = Sections.OfType(Of PageFooter)().FirstOrDefault()
            If secF Is Nothing Then Exit Sub
            subBind(secF, Fields.fncSnapshot())
            secF.subFormat()
            If secF.Visible Then subSnapshot(secF, PageHeight - Margin - secF.Height)
        End Sub

        ''' <summary>セクションの今の姿（背景色・表示中の文字・線）をページに写す</summary>
        Private Sub subSnapshot(ByVal sec As Section, ByVal sngTop As Single)
            If Not sec.BackColor.IsEmpty AndAlso sec.BackColor.A > 0 Then
                mpage.Items.Add(New PageItem With {.Kind = PageItemKind.Fill, .X = Margin, .Y = sngTop,
                                .Width = PageWidth - Margin * 2, .Height = sec.Height, .Color = sec.BackColor})
            End If
            For Each ctl As ARControl In sec.Controls
                If Not ctl.Visible Then Continue For
                If TypeOf ctl Is Line Then
                    Dim ln As Line = CType(ctl, Line)
                    mpage.Items.Add(New PageItem With {.Kind = PageItemKind.Line, .X = Margin + ln.X1, .Y = sngTop + ln.Y1,
                                    .Width = ln.X2 - ln.X1, .Height = ln.Y2 - ln.Y1, .LineWeight = ln.LineWeight, .Color = Color.Black})
                Else
                    Dim txt As TextControl = CType(ctl, TextControl)
                    Dim it As New PageItem With {.Kind = PageItemKind.Text, .X = Margin + txt.Left, .Y = sngTop + txt.Top,
                        .Width = txt.Width, .Height = txt.Height, .Text = txt.Text, .FontName = txt.FontName,
                        .FontSize = txt.FontSize, .Bold = txt.Bold, .Alignment = txt.Alignment, .Color = Color.Black}
                    Dim tb As TextBox = TryCast(ctl, TextBox)
                    If tb IsNot Nothing AndAlso tb.SummaryType = "PageCount" Then it.Role = tb.SummaryRunning + 1
                    mpage.Items.Add(it)
                End If
            Next
        End Sub

        ''' <summary>頁番号の確定：All=通し頁、None=総頁数</summary>
        Private Sub subPageNumbers()
            Dim intTotal As Integer = _Document.Pages.Count
            For p As Integer = 0 To intTotal - 1
                For Each it As PageItem In _Document.Pages(p).Items
                    Select Case it.Role
                        Case SummaryRunning.None + 1 : it.Text = intTotal.ToString()
                        Case SummaryRunning.All + 1 : it.Text = (p + 1).ToString()
                    End Select
                Next
            Next
        End Sub
#End Region

    End Class

End Namespace
