Imports Mono.Data.Sqlite

''' <summary>
''' Starts the program as Main does, on a fresh copy of the sample database and the shipped settings
''' beside the tests (the console runner runs from this folder, so it is the program's StartupPath).
''' </summary>
Module TestHelper
    Public ReadOnly strBin As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly strRoot As String = Path.GetFullPath(Path.Combine(strBin, "..", "..", "..", ".."))
    Public ReadOnly str初期設定 As String = Path.Combine(strBin, "INI", "初期設定.xml")
    Public ReadOnly str画面定義 As String = Path.Combine(strBin, "INI", "MT0504A_売上モニター.xml")

    ''' <summary>
    ''' The file dialog answers with a file in the test folder (the only stand-in of the tests).
    ''' </summary>
    Public Class clsCommDB_Test
        Inherits clsCommDB
        Public mintAnswer As Integer = 0
        Public Overrides Sub pfcCSV_Write_Main()
            mstrCSV_Write_File_Name = Path.Combine(strBin, mstrCSV_Write_Name)
            mintCSV_Write_Status = mintAnswer
        End Sub
    End Class

    ''' <summary>
    ''' Sample database, settings and fresh shared objects (the program's exit drops them), then the
    ''' extra SQL of the test.
    ''' </summary>
    Public Sub subInit(Optional ByVal strSQL As String = "")
        Dim strDb As String = Path.Combine(strBin, "MT0504A.db")
        If File.Exists(strDb) Then File.Delete(strDb)
        Using cnn As New SqliteConnection("Data Source=" & strDb)
            cnn.Open()
            For Each strFile As String In {"src/DB/schema.sql", "src/DB/msg.sql", "stubs/sample.sql"}
                Call New SqliteCommand(File.ReadAllText(Path.Combine(strRoot, strFile)), cnn).ExecuteNonQuery()
            Next
            If strSQL <> "" Then Call New SqliteCommand(strSQL, cnn).ExecuteNonQuery()
        End Using
        File.Copy(Path.Combine(strRoot, "src", "INI", "初期設定.xml"), str初期設定, True)
        gobjCommDB = New clsCommDB_Test
        gobjTenpo = New clsTENPO.mclsTENPO
        gobjBumon = New clsBUMON.mclsBUMON
        gobjTanto = New clsTANTO.mclsTANTO
        gobjSystm = New clsSYSTM.mclsSYSTM
        gobjSyohn = New clsSYOHN.mclsSYOHN
        gobjKyaku = New clsKYAKU.mclsKYAKU
        gobjSNAME = New clsSNAME.mclsSNAME
        gobjEOSCD = New clsEOSCD.mclsEOSCD
        gFrmMs_Get = New FrmMs_Get.mFrmMs_Get
        gFrmモニター明細 = New Frmモニター明細.mFrmモニター明細
        gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
        mcnnMate = New System.Data.OracleClient.OracleConnection
        gdtbTender = New DataTable
        gdtbEOSCD = New DataTable
    End Sub

    ''' <summary>
    ''' Runs Main; once the dialog is shown, runs the test's steps in it, then F1 ends the program.
    ''' A failure in the steps is thrown again after the program has ended.
    ''' </summary>
    Public Sub subRun(ByVal actStep As Action)
        Dim oFault As Exception = Nothing
        Dim frm As Frmプリント範囲.mFrmプリント範囲 = gFrmプリント範囲
        AddHandler frm.Frmプリント範囲_ShownGo,
            Sub()
                frm.BeginInvoke(New Action(
                    Sub()
                        Try
                            actStep()
                        Catch ex As Exception
                            oFault = ex
                        End Try
                        subKey(frm, Keys.F1)
                    End Sub))
            End Sub
        mFrmMT0504A.Main()
        If oFault IsNot Nothing Then Throw New Exception(oFault.ToString, oFault)
    End Sub

    ''' <summary>
    ''' A key pressed in the dialog.
    ''' </summary>
    Public Sub subKey(ByVal frm As Form, ByVal keyData As Keys)
        GetType(Form).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, New Object() {Message.Create(frm.Handle, &H100, IntPtr.Zero, IntPtr.Zero), keyData})
    End Sub

    ''' <summary>
    ''' The text of the message box the next step shows, which is closed at once.
    ''' </summary>
    Public Function fncMsgBox(ByVal actStep As Action) As String
        Dim strText As String = Nothing
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick,
            Sub()
                For Each frm As Form In Application.OpenForms
                    If frm.GetType.Name = "MessageBoxForm" Then
                        strText = String.Join(" ", frm.Controls.Cast(Of Control).Select(Function(c) c.Text))
                        frm.Close()
                        tmr.Stop()
                        Exit For
                    End If
                Next
            End Sub
        tmr.Start()
        actStep()
        tmr.Stop()
        Return strText
    End Function
End Module
