' Stand-in for the report viewer control (DataDynamics.ActiveReports.Viewer): shows the pages of a
' Document for preview, one page at a time (96 dpi), with previous/next buttons and "n / total".
Namespace DataDynamics.ActiveReports

    Public Class Viewer
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Pages are always drawn as bitmaps at this fixed 96 dpi, with no zoom; the library viewer
        ''' has a Zoom setting.
        ''' </summary>
        Private Const mcsngDpi As Single = 96
        Private WithEvents mbtnPrev As New System.Windows.Forms.Button With {.Text = "◀ 前頁", .Width = 80}
        Private WithEvents mbtnNext As New System.Windows.Forms.Button With {.Text = "次頁 ▶", .Width = 80}
        Private mlblPage As New System.Windows.Forms.Label With {.AutoSize = True, .Padding = New System.Windows.Forms.Padding(8, 6, 0, 0)}
        Private mpnlPage As New System.Windows.Forms.Panel With {.Dock = System.Windows.Forms.DockStyle.Fill, .AutoScroll = True, .BackColor = Color.DimGray}
        Private mpic As New System.Windows.Forms.PictureBox With {.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize, .Location = New Point(8, 8)}
        Private mdoc As Global.DataDynamics.ActiveReports.Document.Document
        Private mintPage As Integer

        Public Sub New()
            Dim pnlBar As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 32}
            pnlBar.Controls.AddRange(New System.Windows.Forms.Control() {mbtnPrev, mbtnNext, mlblPage})
            mpnlPage.Controls.Add(mpic)
            Me.Controls.Add(mpnlPage)
            Me.Controls.Add(pnlBar)
            subShow()
        End Sub

        Public Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Return mdoc
            End Get
            Set(value As Global.DataDynamics.ActiveReports.Document.Document)
                mdoc = value
                mintPage = 0
                subShow()
            End Set
        End Property

        ''' <summary>表示中のページ（0 始まり）</summary>
        Public Property CurrentPage As Integer
            Get
                Return mintPage
            End Get
            Set(value As Integer)
                mintPage = value
                subShow()
            End Set
        End Property

        Private Sub subShow()
            Dim intCount As Integer = If(mdoc Is Nothing, 0, mdoc.Pages.Count)
            mintPage = Math.Max(0, Math.Min(mintPage, intCount - 1))
            mlblPage.Text = If(intCount = 0, "0 / 0", (mintPage + 1) & " / " & intCount)
            mbtnPrev.Enabled = (mintPage > 0)
            mbtnNext.Enabled = (mintPage < intCount - 1)
            Dim imgOld As Image = mpic.Image
            mpic.Image = If(intCount = 0, Nothing, mdoc.Pages(mintPage).ToBitmap(mcsngDpi))
            If imgOld IsNot Nothing Then imgOld.Dispose()
        End Sub

        Private Sub mbtnPrev_Click(sender As Object, e As EventArgs) Handles mbtnPrev.Click
            CurrentPage = mintPage - 1
        End Sub

        Private Sub mbtnNext_Click(sender As Object, e As EventArgs) Handles mbtnNext.Click
            CurrentPage = mintPage + 1
        End Sub
    End Class

End Namespace
