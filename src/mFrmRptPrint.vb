Option Strict Off
Option Explicit On

Imports DataDynamics.ActiveReports

''' <summary>
''' 帳票出力フォーム。ShowDialog されると Shown で RptMT0504A_Out を作って実行し、gintPrintType に
''' 従って 1 表示（プレビューを閉じるまで表示）、2 即印字（gstrPrinterNm、空なら gstrIniプリンター）、
''' 3 PDF書出し（gobjCommDB.mstrCSV_Write_File_Name）を行う。2 と 3 は出力後すぐに閉じる。
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Private components As System.ComponentModel.IContainer
    Friend WithEvents arvViewer As DataDynamics.ActiveReports.Viewer

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.arvViewer = New DataDynamics.ActiveReports.Viewer
        Me.SuspendLayout()
        '
        'arvViewer
        '
        With Me.arvViewer
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Name = "arvViewer"
        End With
        '
        'mFrmRptPrint
        '
        Me.ClientSize = New System.Drawing.Size(1180, 860)
        Me.Controls.Add(Me.arvViewer)
        Me.Name = "mFrmRptPrint"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "印刷プレビュー"
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region "変数宣言"
    Private mrptOut As RptMT0504A_Out
#End Region

#Region "フォームロードイベント"
    ''' <summary>
    ''' 即印字とPDFはプレビューを見せないので、小さな「出力中」の窓だけにする。
    ''' </summary>
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The title is the program ID, one space, then the header title with every full-width and
        ' half-width space removed; for example, header "売上 モニター" gives "MT0504A 売上モニター".
        Me.Text = gstrPGMID & Space(1) & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
        ' For immediate print (2) and PDF (3) the viewer is hidden and the form shrinks to a 320
        ' by 10 strip that shows only the title with "出力中…". Type 1 keeps the full viewer.
        If gintPrintType <> 1 Then
            Me.arvViewer.Visible = False
            Me.ClientSize = New System.Drawing.Size(320, 10)
            Me.Text = Me.Text & Space(1) & "出力中…"
        End If
    End Sub

    ''' <summary>
    ''' レポートを実行して出力先へ渡す。実行中はレポートが gcntFP（プリント範囲画面のＦキー部）の
    ''' プログレスバーを進める。
    ''' </summary>
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim strPrinter As String

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Refresh paints the wait cursor and the form before Run, which holds the UI thread until
        ' the report is built.
        Me.Refresh()
        Try
            mrptOut = New RptMT0504A_Out
            ' This must be assigned before Run, because the report reads gcntFP while it runs.
            gcntFP = gFrmプリント範囲.CntFP
            mrptOut.Run()

            Select Case gintPrintType
                Case 1 '表示
                    Me.arvViewer.Document = mrptOut.Document
                Case 2 '即印字
                    strPrinter = gstrPrinterNm
                    ' A printer name that is empty or only spaces falls back to the printer from
                    ' the settings.
                    If Trim(strPrinter) = "" Then
                        strPrinter = gstrIniプリンター
                    End If
                    mrptOut.Document.Print(strPrinter)
                    ' The result ends the modal window; Mono drops Close while another modal window is active.
                    Me.DialogResult = DialogResult.OK
                Case 3 'ＰＤＦ書出し
                    mrptOut.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
                    Me.DialogResult = DialogResult.OK
            End Select

        Catch oExcept As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, "帳票出力エラー " & oExcept.Message, Nothing)
            MsgBox(oExcept.Message)
            ' Abort also closes the modal form, so the caller can tell a failure from OK. Type 1
            ' sets no result, so its preview stays open until the user closes it.
            Me.DialogResult = DialogResult.Abort
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
#End Region

End Class
