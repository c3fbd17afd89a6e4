Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports Mono.Data.Sqlite
Imports Frmプリント範囲

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One program start in a temp folder: INI\初期設定.xml (the shipped one, pointed at a temp SQLite
''' file built from DB\H2552MH.sql plus the test's own rows) and the default layout the program writes.
''' Run starts InventoryReportForm as Main does, on its own STA thread, and plays the steps on the
''' print-range screen from a WinForms timer; a second timer answers the dialogs the way a user would.
''' </summary>
Friend NotInheritable Class Prog
    Implements IDisposable

    Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "h2552mh-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly DbFile As String = Path.Combine(Dir, "test.db")
    Public ReadOnly LayoutFile As String = Path.Combine(Dir, "INI", "H2552MH_会計システム入力表.xml")
    Public ReadOnly IniFile As String = Path.Combine(Dir, "INI", "初期設定.xml")

    ' What the user sees and answers.
    Public ReadOnly Messages As New List(Of String)         ' every message box text, in order
    Public ReadOnly Seen As New List(Of String)             ' type names of the dialogs that opened
    Public ReadOnly SettingsTexts As New List(Of String)    ' head panel of the settings screen, when it stayed open
    Public Preview As DataTable                             ' rows the preview screen was given
    Public StaffCode As String = ""
    Public Password As String = ""
    Public SaveStock As Boolean = False                     ' answer to 月末在庫データを保存しますか？
    Public SaveAs As String = Nothing                       ' typed into a save dialog ("" keeps the offered name); Nothing cancels it
    Public ReadOnly SaveDialogs As New List(Of String)      ' each save dialog as it opened: "folder|offered name"
    Public PrintOK As Boolean = True                        ' answer to the print dialog
    Public ReadOnly PreviewSteps As New Queue(Of Action(Of mFrmRptPrint))   ' done on an open preview, one at a time; none left: closed as above

    Private ReadOnly steps As New Queue(Of Action)
    Private ReadOnly errors As New List(Of String)
    Private mainForm As Form
    Private inStep As Boolean
    Private quiet As Integer
    Private ticks As Integer
    Private ReadOnly ages As New Dictionary(Of Form, Integer)
    Private frozen As Boolean
    Private Shared ReadOnly abandoned As New HashSet(Of Form)      ' 強制終了 boxes left unanswered

    Public Sub New(dataSql As String, Optional writeLayout As Boolean = True)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory     ' the test output folder (the assembly itself runs shadow-copied)
        Directory.CreateDirectory(Path.Combine(Dir, "INI"))
        Using cn As New SqliteConnection("Data Source=" & DbFile)
            cn.Open()
            Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(bin, "DB", "H2552MH.sql")) & vbLf & dataSql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim ini As String = File.ReadAllText(Path.Combine(bin, "INI", "初期設定.xml"), SJIS)
        ini = Text.RegularExpressions.Regex.Replace(ini, "Data Source=[^<]*", "Data Source=" & DbFile)
        File.WriteAllText(IniFile, ini, SJIS)
        If writeLayout Then WriteDefaultLayout()
    End Sub

    ''' <summary>The program's own layout reading with no file there: it writes its default layout.</summary>
    Public Sub WriteDefaultLayout()
        SetM("gobjCommDB", New clsCommDB.mclsCommDB With {.gintSYS_TYPE = 1, .mstrSYSTEM_DIR = Dir})
        SetM("gstrAPL_PATH", Dir)
        Using f As New InventoryReportForm
            CallMethod(f, "subXml_画面定義_Read")
        End Using
    End Sub

    ''' <summary>Rows of a query on the test database, each as "v1,v2,…" (numbers without trailing zeros).</summary>
    Public Function Rows(sql As String) As List(Of String)
        Dim l As New List(Of String)
        Using cn As New SqliteConnection("Data Source=" & DbFile)
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn), r As SqliteDataReader = cmd.ExecuteReader()
                While r.Read()
                    Dim v(r.FieldCount - 1) As String
                    For i As Integer = 0 To r.FieldCount - 1
                        Dim o As Object = r.GetValue(i)
                        v(i) = If(TypeOf o Is String OrElse o Is DBNull.Value, o.ToString(), CDec(o).ToString("0.####"))
                    Next
                    l.Add(String.Join(",", v))
                End While
            End Using
        End Using
        Return l
    End Function

    ''' <summary>Starts the program, plays the steps, then presses F1 (unless a step ended it).</summary>
    Public Sub Run(ParamArray stepList() As Action)
        ' Load ends the process (End) when it cannot read the settings or open the database: never start then.
        If Not File.Exists(Dir & "\INI\初期設定.xml") Then Throw New Xunit.Sdk.XunitException("the program would not find " & Dir & "\INI\初期設定.xml (MONO_IOMAP=all unset?)")
        For Each s In stepList : steps.Enqueue(s) : Next
        steps.Enqueue(Sub() If Screen() IsNot Nothing Then Press(Keys.F1))
        Dim t As New Thread(AddressOf UiThread)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Dim waited As Integer = 0
        Do Until t.Join(200) OrElse frozen OrElse waited > 120000
            waited += 200
        Loop
        SyncLock errors
            If t.IsAlive AndAlso errors.Count = 0 Then errors.Add("the program did not end within 120 s")
            If errors.Count > 0 Then Throw New Xunit.Sdk.XunitException(String.Join(vbLf, errors))
        End SyncLock
    End Sub

    Private Sub UiThread()
        Dim onError As ThreadExceptionEventHandler = Sub(s, e) Fail("unhandled: " & e.Exception.ToString())
        AddHandler Application.ThreadException, onError
        Dim answerer As New Windows.Forms.Timer With {.Interval = 50}
        Dim player As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler answerer.Tick, AddressOf Answer
        AddHandler player.Tick, AddressOf Play
        Try
            SetM("gobjCommDB", New clsCommDB.mclsCommDB With {.gintSYS_TYPE = 1, .mstrSYSTEM_DIR = Dir})
            SetM("gFrmプリント範囲", New mFrmプリント範囲)
            For Each n As String In {"gobjTenpo", "gobjBumon", "gobjTanto", "gobjSystm", "gobjSName", "gFrmMs_Get", "gobjPassWord", "mcnnMate"}
                SetM(n, Activator.CreateInstance(MainModule.GetField(n).FieldType))
            Next
            For Each n As String In {"gudtチェックボックス項目Data", "gudtラジオボックス項目Data"}
                Dim a As Array = CType(M(n), Array)
                SetM(n, Array.CreateInstance(a.GetType().GetElementType(), a.Length))
            Next
            answerer.Start()
            player.Start()
            mainForm = New InventoryReportForm
            Application.Run(mainForm)
        Catch ex As Exception
            Fail("start: " & ex.ToString())
        Finally
            answerer.Dispose()
            player.Dispose()
            RemoveHandler Application.ThreadException, onError
        End Try
    End Sub

    ''' <summary>Records what went wrong and closes every window, top first, so the start ends.</summary>
    Private Sub Fail(text As String)
        SyncLock errors
            errors.Add(text)
        End SyncLock
        Try
            Dim open As New List(Of Form)
            For Each f As Form In Application.OpenForms : open.Insert(0, f) : Next
            For Each f As Form In open
                If f.Visible Then f.Close()
            Next
        Catch
        End Try
    End Sub

    ''' <summary>Plays the next step once the print-range screen is up and nothing is open over it.</summary>
    Private Sub Play(sender As Object, e As EventArgs)
        If inStep OrElse quiet < 4 OrElse Screen() Is Nothing OrElse Not Screen().Visible Then Return
        If steps.Count = 0 Then Return
        inStep = True
        Try
            steps.Dequeue().Invoke()
        Catch ex As Exception
            Fail("step: " & If(ex.InnerException, ex).ToString())
        Finally
            inStep = False
            quiet = 0
        End Try
    End Sub

    ''' <summary>Answers the dialog on top: message boxes, password, staff code; closes preview and settings.</summary>
    Private Sub Answer(sender As Object, e As EventArgs)
        ticks += 1
        If ticks Mod 1600 = 0 Then Fail("timed out with " & String.Join(",", Seen))
        Dim dialogs As New List(Of Form)
        For Each f As Form In Application.OpenForms
            If f.Visible AndAlso f IsNot mainForm AndAlso f IsNot Screen() AndAlso Not abandoned.Contains(f) Then dialogs.Add(f)
        Next
        If dialogs.Count = 0 Then quiet += 1 : Return
        quiet = 0
        For Each f In dialogs
            If Not ages.ContainsKey(f) Then ages(f) = 0 : Seen.Add(If(TypeOf Field(f, "owner") Is CommonDialog, Field(f, "owner").GetType().Name, f.GetType().Name))
        Next
        Dim top As Form = dialogs(dialogs.Count - 1)
        ages(top) += 1
        If ages(top) < 3 Then Return
        Dim name As String = top.GetType().Name
        If name = "MessageBoxForm" Then
            Dim text As String = CStr(Field(top, "msgbox_text"))
            If text.Contains("強制終了") Then   ' answered, Load would run End and end the test host: left open
                abandoned.Add(top)
                frozen = True
                SyncLock errors
                    errors.Add(text)
                End SyncLock
                Return
            End If
            ' Mono's MessageBoxForm: buttons in order (OK) or (Yes, No); No only for the stock-save question.
            Dim no As Boolean = text.Contains("月末在庫データを保存しますか") AndAlso Not SaveStock
            Dim b As Button = CType(Field(top, "buttons"), Button())(If(no, 1, 0))
            If b IsNot Nothing Then Messages.Add(text) : b.PerformClick()
            If ages(top) = 40 Then Fail("message box not answered: " & text)
        ElseIf TypeOf top Is cls共通.mFrmPassWord Then
            Find(Of TextBox)(top).Text = Password
            Find(Of Button)(top).PerformClick()
        ElseIf top.Text = "担当者" Then
            Find(Of TextBox)(top).Text = StaffCode
            top.AcceptButton.PerformClick()
        ElseIf TypeOf top Is mFrmRptPrint AndAlso PreviewSteps.Count > 0 Then
            Dim pv As mFrmRptPrint = CType(top, mFrmRptPrint)
            If ViewerLines(pv).Length = 0 Then Return                     ' the report is not laid out yet
            Dim s As Action(Of mFrmRptPrint) = PreviewSteps.Dequeue()
            ages(top) = 0
            ' posted, not run here: a step may open a modal dialog, which this timer must answer
            pv.BeginInvoke(New MethodInvoker(Sub()
                                                 Try
                                                     s(pv)
                                                 Catch ex As Exception
                                                     Fail("preview step: " & ex.ToString())
                                                 End Try
                                             End Sub))
        ElseIf TypeOf top Is mFrmRptPrint Then
            Preview = CType(top, mFrmRptPrint).gobjDT.Copy()
            top.Close()
        ElseIf TypeOf Field(top, "owner") Is SaveFileDialog Then          ' Mono's file dialog form
            Dim d As SaveFileDialog = CType(Field(top, "owner"), SaveFileDialog)
            If ages(top) = 3 Then
                SaveDialogs.Add(d.InitialDirectory & "|" & d.FileName)
                If SaveAs IsNot Nothing AndAlso SaveAs <> "" Then CType(Field(d, "fileNameComboBox"), ComboBox).Text = SaveAs
                Click(CType(Field(d, If(SaveAs Is Nothing, "cancelButton", "openSaveButton")), Button))
            ElseIf ages(top) = 60 Then
                Fail("save dialog not answered: " & SaveAs)
            End If
        ElseIf TypeOf Field(top, "owner") Is PrintDialog Then
            If ages(top) = 3 Then Click(top.Controls.OfType(Of Button)().First(Function(b) b.Text = If(PrintOK, "OK", "Cancel")))
        ElseIf TypeOf top Is FrmH2552MH_設定 Then
            SettingsTexts.AddRange(Texts(CType(Field(top, "CntHP"), Control)))
            CallMethod(top, "OnKeyDown", New KeyEventArgs(Keys.F1))
        ElseIf ages(top) = 200 Then
            Fail("a dialog stayed open: " & name & " " & top.Text)
        End If
    End Sub

    ''' <summary>Clicked from the message loop, not this timer: the click may open a box (overwrite?) that the timer answers.</summary>
    Private Shared Sub Click(b As Button)
        b.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Dir, True)
        Catch
        End Try
    End Sub

    '---- what a test does on the screen (run inside the steps) ----

    Public Shared Function Screen() As mFrmプリント範囲
        Return CType(M("gFrmプリント範囲"), mFrmプリント範囲)
    End Function

    ''' <summary>The program's module ModH2552MH_Main is Friend: its fields are read and set by name.</summary>
    Public Shared ReadOnly MainModule As Type = GetType(InventoryReportForm).Assembly.GetType("H2552MH.ModH2552MH_Main")

    Public Shared Function M(name As String) As Object
        Return MainModule.GetField(name).GetValue(Nothing)
    End Function

    Public Shared Sub SetM(name As String, value As Object)
        MainModule.GetField(name).SetValue(Nothing, value)
    End Sub

    ''' <summary>A key pressed on the print-range screen (F1–F12, with Keys.Shift for 13–24).</summary>
    Public Shared Sub Press(key As Keys)
        CallMethod(Screen(), "OnKeyDown", New KeyEventArgs(key))
    End Sub

    ''' <summary>Types into a range box and leaves it for the next box, as Tab would.</summary>
    Public Shared Sub Type(box As TextBox, value As String)
        Dim order As TextBox() = {Screen().txt店舗From, Screen().txt店舗To, Screen().txt日付From, Screen().txt日付To, Screen().txt部門From, Screen().txt部門To}
        Screen().ActiveControl = box
        box.Text = value
        Dim i As Integer = Array.IndexOf(order, box)
        Screen().ActiveControl = order((i + 1) Mod order.Length)
    End Sub

    ''' <summary>The texts a control's visible children show, in order, without line breaks and half-width spaces.</summary>
    Public Shared Function Texts(c As Control) As List(Of String)
        Dim l As New List(Of String)
        For Each ch As Control In c.Controls
            If ch.Visible AndAlso ch.Text <> "" Then l.Add(ch.Text.Replace(vbCr, "").Replace(vbLf, "").Replace(" ", ""))
            l.AddRange(Texts(ch))
        Next
        Return l
    End Function

    ''' <summary>The lines the preview's viewer shows.</summary>
    Public Shared Function ViewerLines(f As mFrmRptPrint) As String()
        Return Find(Of TextBox)(CType(Field(f, "Viewer1"), Control)).Lines
    End Function

    ''' <summary>A key pressed inside the preview's viewer.</summary>
    Public Shared Sub PreviewKey(f As mFrmRptPrint, key As Keys)
        CallMethod(Find(Of TextBox)(CType(Field(f, "Viewer1"), Control)), "OnKeyDown", New KeyEventArgs(key))
    End Sub

    Public Shared Function Find(Of T As Control)(c As Control) As T
        For Each ch As Control In c.Controls
            If TypeOf ch Is T Then Return CType(ch, T)
        Next
        Return Nothing
    End Function

    Public Shared Function Field(o As Object, name As String) As Object
        Dim t As Type = o.GetType()
        While t IsNot Nothing
            Dim f As FieldInfo = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If f IsNot Nothing Then Return f.GetValue(o)
            Dim p As PropertyInfo = t.GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If p IsNot Nothing Then Return p.GetValue(o, Nothing)
            t = t.BaseType
        End While
        Return Nothing
    End Function

    ''' <summary>Calls a (private) method of the program by name, rethrowing what it throws.</summary>
    Public Shared Function CallMethod(o As Object, name As String, ParamArray args() As Object) As Object
        Dim t As Type = o.GetType()
        While t IsNot Nothing
            Dim m As MethodInfo = t.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If m IsNot Nothing Then
                Try
                    Return m.Invoke(o, args)
                Catch ex As TargetInvocationException
                    Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                End Try
            End If
            t = t.BaseType
        End While
        Throw New MissingMethodException(o.GetType().Name, name)
    End Function
End Class
