Imports Mono.Data.Sqlite
Imports DataDynamics.ActiveReports

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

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
    ''' Sample database with the extra SQL of the test, the shipped settings, the screen definition
    ''' given (else none: the start writes the default) and fresh shared objects (the exit drops them).
    ''' </summary>
    Public Sub subInit(Optional ByVal strSQL As String = "", Optional ByVal str定義 As String = Nothing)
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
        File.Delete(str画面定義)
        If str定義 IsNot Nothing Then File.WriteAllText(str画面定義, str定義, Text.Encoding.GetEncoding("Shift_JIS"))
        gobjCommDB = New clsCommDB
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
        Dim blnShown As Boolean = False
        Dim frm As Frmプリント範囲.mFrmプリント範囲 = gFrmプリント範囲
        AddHandler frm.Frmプリント範囲_ShownGo,
            Sub()
                frm.BeginInvoke(New Action(
                    Sub()
                        blnShown = True
                        Try
                            actStep()
                        Catch ex As Exception
                            oFault = ex
                        End Try
                        subKey(frm, Keys.F1)
                    End Sub))
            End Sub
        mFrmMT0504A.Main()
        Assert.True(blnShown, "the dialog was not shown")
        If oFault IsNot Nothing Then Throw New Exception(oFault.ToString, oFault)
    End Sub

    ''' <summary>
    ''' The default screen definition that a start writes, with the replacements (old, new, ...).
    ''' </summary>
    Public Function fnc画面定義(ByVal ParamArray strReplace() As String) As String
        subInit()
        subRun(Sub() Return)
        fnc画面定義 = File.ReadAllText(str画面定義, Text.Encoding.GetEncoding("Shift_JIS"))
        For i As Integer = 0 To strReplace.Length - 1 Step 2
            fnc画面定義 = fnc画面定義.Replace(strReplace(i), strReplace(i + 1))
        Next
    End Function

    ''' <summary>
    ''' A key pressed in the dialog (it previews the keys of its boxes) or in one of its boxes.
    ''' </summary>
    Public Sub subKey(ByVal ctl As Control, ByVal keyData As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, New Object() {New KeyEventArgs(keyData)})
    End Sub

    <Runtime.InteropServices.DllImport("libX11")>
    Private Function XSetInputFocus(ByVal display As IntPtr, ByVal window As IntPtr, ByVal revertTo As Integer, ByVal time As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The window system gives the form the focus, as a click on its title does (XSetInputFocus on
    ''' its top-level window; Form.Activate asks a window manager, and there is none here).
    ''' </summary>
    Public Sub subFocus(ByVal frm As Form)
        Dim asm As Reflection.Assembly = GetType(Form).Assembly
        Dim flg As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public
        Dim objHwnd As Object = asm.GetType("System.Windows.Forms.Hwnd").GetMethod("ObjectFromHandle", flg).Invoke(Nothing, New Object() {frm.Handle})
        XSetInputFocus(CType(asm.GetType("System.Windows.Forms.XplatUIX11").GetField("DisplayHandle", flg).GetValue(Nothing), IntPtr),
                       CType(objHwnd.GetType.GetField("whole_window", flg).GetValue(objHwnd), IntPtr), 2, IntPtr.Zero)
        Threading.Thread.Sleep(200)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the step; the first window of type strType that it opens is handed to actForm (which
    ''' answers and closes it). Returns the window's message text where it has one. Fails when the
    ''' window does not appear within 10 s: from then on every window that the step opens is ended.
    ''' </summary>
    Public Function fncModal(ByVal strType As String, ByVal actForm As Action(Of Form), ByVal actStep As Action) As String
        Dim strText As String = Nothing
        Dim blnFound As Boolean = False
        Dim intTicks As Integer = 0
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick,
            Sub()
                intTicks += 1
                For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                    If intTicks <= 100 AndAlso frm.GetType.Name = strType AndAlso frm.Visible Then
                        tmr.Stop()
                        blnFound = True
                        Dim fld As Reflection.FieldInfo = frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        If fld IsNot Nothing Then strText = CStr(fld.GetValue(frm))
                        actForm(frm)
                        Exit Sub
                    ElseIf intTicks > 100 AndAlso frm.Modal AndAlso frm IsNot gFrmプリント範囲 AndAlso frm.Visible Then
                        frm.DialogResult = DialogResult.Cancel
                    End If
                Next
            End Sub
        tmr.Start()
        actStep()
        tmr.Stop()
        Assert.True(blnFound, strType & " did not appear")
        Return strText
    End Function

    ''' <summary>
    ''' Runs the step and answers its file dialog: saves as strFile, or cancels when it is Nothing.
    ''' </summary>
    Public Sub subSave(ByVal strFile As String, ByVal actStep As Action)
        fncModal("DialogForm",
            Sub(f)
                If strFile Is Nothing Then
                    fncControl(Of Button)(f, "Cancel").PerformClick()
                Else
                    f.ActiveControl.Text = strFile
                    fncControl(Of Button)(f, "Save").PerformClick()
                End If
            End Sub, actStep)
    End Sub

    ''' <summary>
    ''' The control of the window (or its children) that shows strText.
    ''' </summary>
    Public Function fncControl(Of T As Control)(ByVal ctlParent As Control, Optional ByVal strText As String = Nothing) As T
        For Each ctl As Control In ctlParent.Controls
            If TypeOf ctl Is T AndAlso (strText Is Nothing OrElse ctl.Text = strText) Then Return CType(ctl, T)
            Dim ctlFound As T = fncControl(Of T)(ctl, strText)
            If ctlFound IsNot Nothing Then Return ctlFound
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' F5: the pages that the preview shows (the test then closes it).
    ''' </summary>
    Public Function fncPreview() As Document.Document
        Dim doc As Document.Document = Nothing
        fncModal("mFrmRptPrint",
            Sub(f)
                doc = fncControl(Of Viewer)(f).Document
                f.Close()
            End Sub,
            Sub() subKey(gFrmプリント範囲, Keys.F5))
        Return doc
    End Function

    ''' <summary>
    ''' The printed lines of the pages as read: the trimmed texts of each page by row (Y) and then by X.
    ''' </summary>
    Public Function fncLines(ByVal doc As Document.Document) As List(Of String)
        Return doc.Pages.SelectMany(
            Function(p) p.Items.Where(Function(it) it.Text.Trim <> "").GroupBy(Function(it) Math.Round(it.Y * 20)).OrderBy(Function(g) g.Key).
                Select(Function(g) String.Join(" ", g.OrderBy(Function(it) it.X).Select(Function(it) it.Text.Trim)))).ToList
    End Function
End Module
