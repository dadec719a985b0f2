' Stand-in for the report engine (DataDynamics.ActiveReports): sections and controls.
' 帳票のセクション（ページヘッダー／グループヘッダー／明細／グループフッター／ページフッター）と
' その上のコントロール（Label / TextBox / Line）。単位はすべてインチ（Single）。
Namespace DataDynamics.ActiveReports

    ''' <summary>ページ番号系 TextBox の集計範囲（All=通し頁, None=総頁数）</summary>
    Public Enum SummaryRunning
        None = 0
        ''' <summary>
        ''' The library's SummaryRunning enum also has a Group member between None and All; this
        ''' stub has only None and All, with All set to 1.
        ''' </summary>
        All = 1
    End Enum

#Region "コントロール"
    Public MustInherit Class ARControl
        Public Property Name As String = ""
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As Boolean = True
    End Class

    ''' <summary>文字を出すコントロールの共通部分。DataField があれば Format の前に値が入る。</summary>
    Public MustInherit Class TextControl
        Inherits ARControl
        Public Property Text As String = ""
        Public Property DataField As String = ""
        ''' <summary>
        ''' The library's text controls take one Font object; this stub splits the font into
        ''' FontName, FontSize and Bold.
        ''' </summary>
        Public Property FontName As String = ""
        Public Property FontSize As Single = 8
        Public Property Bold As Boolean
        ''' <summary>
        ''' The library aligns text with its own TextAlignment enum, not
        ''' System.Drawing.StringAlignment as this stub does.
        ''' </summary>
        Public Property Alignment As StringAlignment = StringAlignment.Near
    End Class

    Public Class Label
        Inherits TextControl
    End Class

    Public Class TextBox
        Inherits TextControl
        ''' <summary>"PageCount" のときページ番号を出す（SummaryRunning で通し頁／総頁数）。</summary>
        Public Property SummaryType As String = ""
        Public Property SummaryRunning As SummaryRunning = SummaryRunning.None
    End Class

    Public Class Line
        Inherits ARControl
        Public Property X1 As Single
        Public Property Y1 As Single
        Public Property X2 As Single
        Public Property Y2 As Single
        ''' <summary>線の太さ（ポイント）</summary>
        Public Property LineWeight As Single = 1
    End Class

    Public Class ControlCollection
        Inherits List(Of ARControl)
    End Class
#End Region

#Region "セクション"
    Public MustInherit Class Section
        Public Property Name As String = ""
        Public Property Height As Single
        Public Property Visible As Boolean = True
        Public Property BackColor As Color = Color.Empty
        Public ReadOnly Property Controls As New ControlCollection
        Public Event Format As EventHandler

        ''' <summary>Format 中に AddBookmark されたもの。配置されたページで Document に登録する。</summary>
        Friend mlstBookmark As New List(Of String)

        Public Sub AddBookmark(ByVal strText As String)
            mlstBookmark.Add(strText)
        End Sub

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
        ''' <summary>この値が前レコードと変わるとグループが切り替わる。</summary>
        Public Property DataField As String = ""
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class SectionCollection
        Inherits List(Of Section)

        Default Public Overloads ReadOnly Property Item(ByVal strName As String) As Section
            Get
                Dim sec As Section = Me.Find(Function(s) String.Equals(s.Name, strName, StringComparison.OrdinalIgnoreCase))
                If sec Is Nothing Then Throw New ArgumentException("セクションがありません: " & strName)
                Return sec
            End Get
        End Property
    End Class
#End Region

End Namespace
