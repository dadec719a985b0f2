Imports System.Data.OracleClient

Namespace Frmモニター明細
    ''' <summary>
    ''' モニター明細照会: runs the query of the sales slips with the parameters the caller set and hands
    ''' back the lines (gdtbOutTableM) and the slip totals and tenders (gdtbOutTableT). ShowDialog shows
    ''' a small 検索中 window, runs the query when it is shown and closes it.
    ''' </summary>
    Public Class mFrmモニター明細
        Inherits Form

#Region "定数宣言"
        ' gintTABLE 34: the sales slip tables, the only pair this program reads.
        Private Const mstrTABLE_M As String = "URIAGE_M"
        Private Const mstrTABLE_T As String = "URIAGE_T"
        Private Const mstrKEY As String = "KAISYA, S_DATE, TENPO, REGNO, KUBN, KYAKU, DDATE, DENP, GYO"
#End Region

#Region "変数宣言"
        Structure Para基本
            Dim blnWhereFlag As Boolean
            Dim lngFrom As Long
            Dim lngTo As Long
            Dim intOrderBy As Integer
        End Structure
        Structure Para取得
            Dim blnGetFlag As Boolean
        End Structure

        Public gcnnMate As OracleConnection
        Public gPara基本(50) As Para基本
        Public gPara取得M(80) As Para取得
        Public gPara取得T(40) As Para取得

        '自由選択（店舗 3, 部門 6, 仕入先 7, メーカー 8, 季節 29）
        Public mudtTENPO_SET() As Integer
        Public mintTENPO_Free_MAX As Integer
        Public mblnTenpoFree As Boolean
        Public mudtBUMON_SET() As Integer
        Public mintBUMON_Free_MAX As Integer
        Public mblnBumonFree As Boolean
        Public mudtSIIRE_SET() As Integer
        Public mintSIIRE_Free_MAX As Integer
        Public mblnSiireFree As Boolean
        Public mudtMAKER_SET() As Integer
        Public mintMAKER_Free_MAX As Integer
        Public mblnMakerFree As Boolean
        Public mudtKISETU_SET() As Integer
        Public mintKISETU_Free_MAX As Integer
        Public mblnKisetuFree As Boolean

        Public gintBaraType As Integer
        Public gintTABLE As Integer
        Public gblnGeT明細 As Boolean
        Public gblnGet合計 As Boolean
        Public gblnFrmDisp As Boolean
        Public gblnURIAG_ERR As Boolean
        Public gblnSort As Boolean
        Public gdtbOutTableM As New DataTable
        Public gdtbOutTableT As New DataTable
#End Region

        Public Sub New()
            Me.Text = "検索中"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(300, 60)
            Me.Controls.Add(New ProgressBar With {.Style = ProgressBarStyle.Marquee, .Bounds = New Rectangle(20, 20, 260, 20)})
        End Sub

        ''' <summary>
        ''' Resets every parameter and free selection before a new query is set up.
        ''' </summary>
        Public Sub subPara_new()
            ReDim gPara基本(50)
            ReDim gPara取得M(80)
            ReDim gPara取得T(40)
            mblnTenpoFree = False
            mblnBumonFree = False
            mblnSiireFree = False
            mblnMakerFree = False
            mblnKisetuFree = False
        End Sub

        ''' <summary>
        ''' The query runs each time the window is shown (the instance is kept, and Mono raises Shown
        ''' only the first time). The result ends the window: Mono drops Close while another modal
        ''' window, such as the print-range dialog after a focus change, is active.
        ''' </summary>
        Private Sub mFrmモニター明細_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
            If Me.Visible = False Then Exit Sub
            Me.Opacity = If(gblnFrmDisp, 1, 0)
            Me.BeginInvoke(New MethodInvoker(
                Sub()
                    Me.Refresh()
                    subデータ取得()
                    Me.DialogResult = DialogResult.OK
                End Sub))
        End Sub

#Region "検索"
        ''' <summary>
        ''' The line column that gPara基本 slot i filters, Nothing for a slot that filters none.
        ''' </summary>
        Private Function fnc条件列(ByVal i As Integer) As String
            Select Case i
                Case 1 : Return "S_DATE"
                Case 3 : Return "TENPO"
                Case 4 : Return "DAIBUN"
                Case 5 : Return "BUNRUI"
                Case 6 : Return "BUMON"
                Case 7 : Return "SIIRE"
                Case 8 : Return "MAKER"
                Case 9 : Return "CLASS"
                Case 10 : Return "JAN"
                Case 11 : Return "TANTO"
                Case 12 : Return "KYAKU"
                Case 15 : Return "REGNO"
                Case 18 : Return "KUBN"
                Case 20 : Return "DENP"
                Case 29, 30 : Return "KISETU"
                Case 43 : Return "MENKUBN"
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' The codes of the free selection that replaces the range of slot i, Nothing when it is off.
        ''' </summary>
        Private Function fnc自由選択(ByVal i As Integer) As Integer()
            Select Case True
                Case i = 3 And mblnTenpoFree : Return mudtTENPO_SET
                Case i = 6 And mblnBumonFree : Return mudtBUMON_SET
                Case i = 7 And mblnSiireFree : Return mudtSIIRE_SET
                Case i = 8 And mblnMakerFree : Return mudtMAKER_SET
                Case i = 29 And mblnKisetuFree : Return mudtKISETU_SET
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' The column that gPara取得M (line) or gPara取得T (total) slot i brings, beside the slip key.
        ''' </summary>
        Private Function fnc取得列(ByVal blnM As Boolean, ByVal i As Integer) As String
            If blnM Then
                Select Case i
                    Case 11 : Return "UTIME"
                    Case 12 : Return "DELDATE"
                    Case 13 : Return "JAN"
                    Case 14 : Return "SIIRE"
                    Case 16 : Return "BUMON"
                    Case 18 : Return "KOSU"
                    Case 23 : Return "DKINS"
                    Case 25 : Return "URKINS"
                    Case 27 : Return "NEBKS"
                    Case 29 : Return "URKEIS"
                    Case 30 : Return "URKEI"
                    Case 34 : Return "DKEI"
                    Case 35 : Return "TANTO"
                    Case 70 : Return "MENKUBN"
                    Case 71 : Return "MEN_KIN"
                End Select
            Else
                Select Case i
                    Case 12 : Return "KYKSO"
                    Case 14 : Return "DATA1"
                    Case 15 : Return "DATA2"
                    Case 16 : Return "DATA3"
                    Case 17 : Return "DATA9"
                    Case 26 : Return "DATA12"
                    Case 28 : Return "MEMO1"
                End Select
            End If
            Return Nothing
        End Function

        Private Function fnc取得列一覧(ByVal blnM As Boolean, ByVal udt取得() As Para取得, ByVal strAlias As String) As String
            Dim strCols As String = ""
            For i As Integer = 0 To udt取得.Length - 1
                If udt取得(i).blnGetFlag AndAlso fnc取得列(blnM, i) IsNot Nothing Then
                    strCols = strCols & ", " & strAlias & "." & fnc取得列(blnM, i)
                End If
            Next
            Return strCols
        End Function

        ''' <summary>
        ''' Builds the WHERE of the lines (alias M) from gPara基本 and binds its values to cmd.
        ''' </summary>
        Private Function fncWhere(ByVal cmd As OracleCommand) As String
            Dim strWhere As String = " WHERE M.KAISYA = :KAISYA"
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            For i As Integer = 0 To gPara基本.Length - 1
                If gPara基本(i).blnWhereFlag = False Or fnc条件列(i) Is Nothing Then Continue For
                Dim intSET() As Integer = fnc自由選択(i)
                If intSET Is Nothing Then
                    strWhere = strWhere & " AND M." & fnc条件列(i) & " BETWEEN :F" & i & " AND :T" & i
                    cmd.Parameters.AddWithValue("F" & i, gPara基本(i).lngFrom)
                    cmd.Parameters.AddWithValue("T" & i, gPara基本(i).lngTo)
                ElseIf intSET.Length = 0 Then
                    strWhere = strWhere & " AND 1 = 0"
                Else
                    Dim strIN As String = ""
                    For j As Integer = 0 To intSET.Length - 1
                        strIN = strIN & If(j = 0, "", ", ") & ":S" & i & "_" & j
                        cmd.Parameters.AddWithValue("S" & i & "_" & j, intSET(j))
                    Next
                    strWhere = strWhere & " AND M." & fnc条件列(i) & " IN (" & strIN & ")"
                End If
            Next
            Return strWhere
        End Function

        Private Function fncOrderBy() As String
            Dim strOrder As String = ""
            For intOrder As Integer = 1 To gPara基本.Length
                For i As Integer = 0 To gPara基本.Length - 1
                    If gPara基本(i).intOrderBy = intOrder AndAlso fnc条件列(i) IsNot Nothing Then
                        strOrder = strOrder & If(strOrder = "", " ORDER BY ", ", ") & "M." & fnc条件列(i)
                    End If
                Next
            Next
            Return strOrder
        End Function

        ''' <summary>
        ''' Lines of the slips that meet the conditions, and the totals and tenders of those slips keyed
        ''' by (KAISYA, S_DATE, TENPO, REGNO, KUBN, KYAKU, DDATE, DENP, GYO, DKUBN).
        ''' </summary>
        Private Sub subデータ取得()
            Dim cmd As OracleCommand
            gdtbOutTableM = New DataTable
            gdtbOutTableT = New DataTable
            If gblnGeT明細 Then
                cmd = New OracleCommand("", gcnnMate)
                cmd.CommandText = "SELECT M." & Replace(mstrKEY, ", ", ", M.") & fnc取得列一覧(True, gPara取得M, "M") &
                                  " FROM " & mstrTABLE_M & " M" & fncWhere(cmd) & fncOrderBy()
                Call New OracleDataAdapter(cmd).Fill(gdtbOutTableM)
            End If
            If gblnGet合計 Then
                cmd = New OracleCommand("", gcnnMate)
                Dim strKeyT As String = Replace(mstrKEY, ", ", ", T.")
                cmd.CommandText = "SELECT T." & strKeyT & ", T.DKUBN" & fnc取得列一覧(False, gPara取得T, "T") &
                                  " FROM " & mstrTABLE_T & " T WHERE EXISTS (SELECT 1 FROM " & mstrTABLE_M & " M" & fncWhere(cmd) &
                                  " AND M.S_DATE = T.S_DATE AND M.TENPO = T.TENPO AND M.REGNO = T.REGNO AND M.KUBN = T.KUBN" &
                                  " AND M.KYAKU = T.KYAKU AND M.DDATE = T.DDATE AND M.DENP = T.DENP AND M.KAISYA = T.KAISYA)"
                Call New OracleDataAdapter(cmd).Fill(gdtbOutTableT)
                Dim cols As New List(Of DataColumn)
                For Each strCol As String In Split(mstrKEY & ", DKUBN", ", ")
                    cols.Add(gdtbOutTableT.Columns(strCol))
                Next
                gdtbOutTableT.PrimaryKey = cols.ToArray
            End If
        End Sub
#End Region

    End Class
End Namespace
