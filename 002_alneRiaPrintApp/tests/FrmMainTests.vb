Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports alneRia.PrintApp

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives FrmMain as the program does (My.Forms' default instance, shown, 実行する clicked) against
''' the database stand-in, CUPS-PDF as default printer and the POS stand-in. Every message box the
''' form shows is read and answered Yes by a timer, so confirmations pass and warnings are recorded.
''' </summary>
Public Class FrmMainTests
    Implements IDisposable

    ''' <summary>
    ''' These flags let reflection reach non-public and shared members: MyProperty.システムＭ's dt, the
    ''' configuration system's fields, My.Forms and the message box's UIAMessage.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance
    Private Shared ReadOnly Conn As String = ConfigurationManager.ConnectionStrings("alneRiaDbConnection").ConnectionString
    ''' <summary>
    ''' xUnit builds a new instance for each test, so this list starts empty every time and holds
    ''' message box texts in the order they appeared.
    ''' </summary>
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' The POS printer path is expected to write its ticket text here, and the constructor deletes
    ''' the file, so if it exists after a test a POS print happened.
    ''' </summary>
    Private ReadOnly PosFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PosStandIn.txt")
    Private ReadOnly PdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
    ''' <summary>
    ''' These are the PDF names present before the test, so Printed only looks at files written
    ''' since then.
    ''' </summary>
    Private ReadOnly OldPdfs As String()
    Private Form As Form

    ''' <summary>
    ''' Each test starts with 投票制御フラグ 2, which accepts new tickets, and 印刷レイアウト 0, because some
    ''' tests change both.
    ''' </summary>
    Public Sub New()
        SetSystem("投票制御フラグ", "2")
        SetSystem("印刷レイアウト", "0")
        File.Delete(PosFile)
        ' The folder must exist before GetFiles reads it; CreateDirectory does nothing when the
        ' folder is already there.
        Directory.CreateDirectory(PdfFolder)
        OldPdfs = Directory.GetFiles(PdfFolder).Select(Function(f) Path.GetFileName(f)).ToArray()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Close runs under Watch, so any message box that closing raises gets answered instead of
        ' blocking the test.
        If Form IsNot Nothing Then Watch(AddressOf Form.Close)
        SetSystem("投票制御フラグ", "2")
        SetSystem("印刷レイアウト", "0")
    End Sub

#Region " helpers "

    Private Shared Function Query(sql As String, ParamArray args() As Object) As Object
        Using c As New SqlConnection(Conn), cmd As New SqlCommand(sql, c)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            c.Open()
            Dim r = cmd.ExecuteScalar()
            ' DBNull becomes Nothing, so callers test for one value only; ExecuteScalar also gives
            ' Nothing when no row matches.
            Return If(IsDBNull(r), Nothing, r)
        End Using
    End Function

    ''' <summary>Sets a システムM value and drops MyProperty's cache, as a restart of the program would.</summary>
    Private Shared Sub SetSystem(name As String, value As String)
        Query("UPDATE システムM SET 値=@p1 WHERE 項目名=@p0", name, value)
        ' The field is shared, so the target is Nothing; clearing it makes the next システムＭ read
        ' reload the table.
        GetType(MyProperty.システムＭ).GetField("dt", Flags).SetValue(Nothing, Nothing)
    End Sub

    Private Shared Function Column(seq As String, name As String) As Object
        ' name goes into the SQL text and only column names written in these tests are passed to
        ' it, while seq is bound as a parameter.
        Return Query("SELECT " & name & " FROM 投票券T WHERE 投票券番号=@p0", seq)
    End Function

    Private Shared Function MaxSeq() As Integer
        Dim m = Query("SELECT MAX(投票券番号) FROM 投票券T")
        ' MAX over an empty table yields NULL, which gives 0; the value is read through its
        ' trimmed text, so "0000042" gives 42.
        Return If(m Is Nothing, 0, CInt(m.ToString().Trim()))
    End Function

    Private Shared Function FullNumber(seq As String) As String
        ' This builds the number a clerk types, which TicketNumber_Refused cuts or alters to reach
        ' the length and election checks.
        Return MyProperty.システムＭ.選挙コード & MyProperty.システムＭ.投票所コード & seq
    End Function

    ''' <summary>Runs action while a timer reads every message box into Messages and answers it Yes.</summary>
    Private Sub Watch(action As Action)
        ' A Windows Forms timer ticks on this thread's message loop, so it fires while action is
        ' inside a modal box; setting DialogResult closes that box.
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim box = Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                   If box Is Nothing Then Exit Sub
                                   Messages.Add(CStr(box.GetType().GetProperty("UIAMessage", Flags).GetValue(box)))
                                   box.DialogResult = DialogResult.Yes
                               End Sub
            t.Start()
            ' action runs synchronously, and disposing the timer afterwards means boxes shown
            ' later go unanswered.
            action()
        End Using
    End Sub

    ''' <summary>
    ''' Sets POS_DEVICE_NAME for this process. Mono's ConfigurationManager builds AppSettings from the
    ''' configuration it loaded once (its configSystem's cfg) and ignores RefreshSection.
    ''' </summary>
    Private Shared Sub SetPosDevice(name As String)
        Dim system = GetType(ConfigurationManager).GetField("configSystem", Flags).GetValue(Nothing)
        Dim config = CType(system.GetType().GetField("cfg", Flags).GetValue(system), Configuration)
        config.AppSettings.Settings("POS_DEVICE_NAME").Value = name
    End Sub

    ''' <summary>Opens the form the way the program's start does: My.Forms.FrmMain, shown.</summary>
    Private Sub Open(Optional posDevice As String = "")
        ' This must happen before the form is created so the form reads the new device name; the
        ' default is an empty name.
        SetPosDevice(posDevice)
        ' MyProject is reached by reflection, and the FrmMain property of My.Forms creates the
        ' default instance on first use.
        Dim forms = GetType(FrmMain).Assembly.GetType("alneRia.PrintApp.My.MyProject").GetProperty("Forms", Flags).GetValue(Nothing)
        Form = CType(forms.GetType().GetProperty("FrmMain").GetValue(forms), Form)
        ' Show runs under Watch so start-up warnings, such as the unknown POS printer, end up in
        ' Messages.
        Watch(AddressOf Form.Show)
    End Sub

    Private Function Ctl(Of T As Control)(name As String) As T
        ' Single throws when the name is missing or repeated, so a renamed control fails the test
        ' at once.
        Return CType(Form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Chooses 新規発行/再発行/発券取消 with its input, then clicks 実行する.</summary>
    Private Sub Run(radio As String, box As String, text As String)
        Ctl(Of RadioButton)(radio).Checked = True
        Ctl(Of TextBox)(box).Text = text
        ' The click runs under Watch because 実行する asks for confirmation first, and the Yes answer
        ' lets the operation proceed.
        Watch(AddressOf Ctl(Of Button)("BtnPrint").PerformClick)
    End Sub

    Private Function Issue(Optional count As String = "1") As String
        Run("RdoNew", "TxtVoteCnt", count)
        ' The newest ticket is taken to be the highest number, padded to seven digits, so 42
        ' becomes "0000042".
        Return (MaxSeq()).ToString("d7")
    End Function

    ''' <summary>Waits for a PDF that CUPS-PDF wrote since the test began and whose text holds text.</summary>
    Private Function Printed(text As String) As Boolean
        ' This polls up to 120 times at 500 ms intervals, about a minute, because the PDF can
        ' appear after the print call returns; pdftotext writes each file's text to standard
        ' output.
        For i As Integer = 1 To 120
            For Each f In New DirectoryInfo(PdfFolder).GetFiles("*.pdf").Where(Function(x) Not OldPdfs.Contains(x.Name))
                Using p = Process.Start(New ProcessStartInfo("pdftotext", """" & f.FullName & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    If p.StandardOutput.ReadToEnd().Contains(text) Then Return True
                End Using
            Next
            Threading.Thread.Sleep(500)
        Next
        Return False
    End Function

#End Region

    <Fact>
    Public Sub Start_ShowsIssuedAndCancelledCounts()
        ' Rows with an empty 発券取消日時 count as issued and the rest as cancelled, and both counts are
        ' taken before the form opens.
        Dim issued = Query("SELECT COUNT(*) FROM 投票券T WHERE 発券取消日時=''")
        Dim cancelled = Query("SELECT COUNT(*) FROM 投票券T WHERE 発券取消日時<>''")
        Open()
        Assert.Empty(Messages)
        Assert.Equal(issued & "枚", Ctl(Of Label)("LblHakkoCnt").Text)
        Assert.Equal(cancelled & "枚", Ctl(Of Label)("LblCancelCnt").Text)
    End Sub

    <Fact>
    Public Sub Start_UnknownPosDevice_WarnsAndPrintsOnDefaultPrinter()
        Open("NoSuchPrinter")
        Const Warning As String = "POSプリンタを検知できませんでした。デフォルトプリンタに出力します。"
        ' Single also proves that exactly one box appeared at start-up.
        Assert.Equal(Warning & Environment.NewLine & "(" & Warning & ")", Messages.Single())
        Dim seq = Issue()
        Assert.True(Printed(QrValue.BuildQrData(seq)(1).TrimEnd()))
        ' No POS file means the ticket went to the default printer.
        Assert.False(File.Exists(PosFile))
    End Sub

    <Fact>
    Public Sub NewTicket_AddsRowPrintsAndCounts()
        Open()
        Dim issued = Query("SELECT COUNT(*) FROM 投票券T WHERE 発券取消日時=''")
        ' The expected number is read before issuing: one past the current maximum, padded to
        ' seven digits.
        Dim expected = (MaxSeq() + 1).ToString("d7")
        Dim seq = Issue("3")
        ' On success the only box is the confirmation.
        Assert.Equal({"新規発行を実行します。よろしいですか？"}, Messages)
        Assert.Equal(expected, seq)
        Assert.Equal(3, CInt(Column(seq, "投票数")))
        Assert.Equal(1, CInt(Column(seq, "発行回数")))
        Assert.Equal(MyProperty.システムＭ.投票所コード, Column(seq, "予備１"))
        Assert.Contains("投票券番号 " & seq & " を新規発行しました。", Ctl(Of TextBox)("TxtMessage").Text)
        ' & binds looser than +, so with 5 issued this reads "6枚".
        Assert.Equal(issued + 1 & "枚", Ctl(Of Label)("LblHakkoCnt").Text)
        Assert.True(Printed(QrValue.BuildQrData(seq)(1).TrimEnd()))
    End Sub

    <Fact>
    Public Sub Reissue_PrintsAgainAndCountsUp()
        Open()
        Dim seq = Issue("2")
        Run("RdoRePrint", "TxtRePrintBango", FullNumber(seq))
        Assert.Equal("再発行を実行します。よろしいですか？", Messages.Last())
        ' 発行回数 rises to 2 while 投票数 keeps the value given at issue.
        Assert.Equal(2, CInt(Column(seq, "発行回数")))
        Assert.Equal(2, CInt(Column(seq, "投票数")))
        Assert.Contains("投票券番号 " & seq & " を再発行しました。", Ctl(Of TextBox)("TxtMessage").Text)
    End Sub

    <Fact>
    Public Sub Cancel_StampsTheRowAndCounts()
        Open()
        Dim seq = Issue()
        ' This count is taken after Issue, so the new ticket is counted only once it is cancelled.
        Dim cancelled = CInt(Query("SELECT COUNT(*) FROM 投票券T WHERE 発券取消日時<>''"))
        Run("RdoCancel", "TxtCancelBango", FullNumber(seq))
        Assert.Equal("発券取消を実行します。よろしいですか？", Messages.Last())
        Assert.NotEqual("", Column(seq, "発券取消日時"))
        Assert.Contains("投票券番号 " & seq & " を発券取消しました。", Ctl(Of TextBox)("TxtMessage").Text)
        Assert.Equal(cancelled + 1 & "枚", Ctl(Of Label)("LblCancelCnt").Text)
    End Sub

    <Theory>
    <InlineData(0, False)>
    <InlineData(1, False)>
    <InlineData(0, True)>
    <InlineData(1, True)>
    Public Sub BothLayouts_OnNormalAndPosPrinter(layout As Integer, pos As Boolean)
        ' The layout is set before Open, and SetSystem clears the cache, so the form reads the new
        ' layout.
        SetSystem("印刷レイアウト", layout.ToString())
        Open(If(pos, "PosStandIn", ""))
        Dim seq = Issue("4")
        ' This is the same text FullNumber(seq) gives.
        Dim qr = MyProperty.システムＭ.選挙コード & MyProperty.システムＭ.投票所コード & seq
        If Not pos Then
            ' Layout 1 draws its lines into rectangles, which Mono's printing clips (see README): "ID:" tells it apart.
            Assert.True(Printed(If(layout = 0, QrValue.BuildQrData(seq)(1).TrimEnd(), "ID:")))
            Assert.False(File.Exists(PosFile))
            Return
        End If
        Dim ticket = File.ReadAllText(PosFile)
        Assert.Contains("[QRCode 200x200] " & qr & vbCrLf, ticket)
        If layout = 0 Then
            Assert.Contains("投票数　4" & vbCrLf, ticket)
            Assert.Contains("発行回数　1" & vbCrLf, ticket)
        Else
            ' The station code is printed as an integer and seq without its first three digits:
            ' station "0012" with seq "0000042" gives "ID:12-0042".
            Assert.Contains(ChrW(27) & "|rAID:" & CInt(MyProperty.システムＭ.投票所コード) & "-" & seq.Substring(3) & vbCrLf, ticket)
            Assert.Contains(ChrW(27) & "|cA" & ChrW(27) & "|4C4票" & vbCrLf, ticket)
        End If
    End Sub

    <Fact>
    Public Sub PrinterSelect_ListsThePosPrinterAndGivesItsLogicalName()
        Using dialog As New PrinterSelect
            dialog.Show()
            Dim list = CType(dialog.Controls.Find("ListView1", True).Single(), ListView)
            Assert.Equal({"PosStandIn"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            ' SelectedName follows the list's selection.
            list.Items(0).Selected = True
            Assert.Equal("PosStandIn", dialog.SelectedName)
        End Using
    End Sub

    <Theory>
    <InlineData("1", "1", "現在受付できません。")>
    <InlineData("2", "", "新規発行の場合は、投票数を入力してください。")>
    <InlineData("2", "0", "新規発行票数を入力してください。")>
    <InlineData("2", "1x", "新規発行票数を入力してください。")>
    Public Sub NewTicket_Refused(flag As String, count As String, warning As String)
        SetSystem("投票制御フラグ", flag)
        Open()
        Dim before = MaxSeq()
        Run("RdoNew", "TxtVoteCnt", count)
        ' A refused issue shows its warning alone, with no confirmation first.
        Assert.Equal({warning}, Messages)
        ' An unchanged maximum shows that no row was added.
        Assert.Equal(before, MaxSeq())
    End Sub

    <Theory>
    <InlineData("length", "入力された投票券番号の桁数が不正です。")>
    <InlineData("election", "選挙コードが違います。")>
    <InlineData("missing", "投票券番号 {0} はデータベースに存在しません。")>
    <InlineData("station", "投票券番号 {1}-{0} はデータベースに存在しません。")>
    <InlineData("cancelled", "投票券番号 {0} は発券取消済みです。")>
    <InlineData("voted", "投票券番号 {0}は{2}に投票済みです。")>
    Public Sub TicketNumber_Refused(fault As String, warning As String)
        Open()
        ' One past the maximum is a number no ticket uses yet.
        Dim seq = (MaxSeq() + 1).ToString("d7")
        Dim station = MyProperty.システムＭ.投票所コード
        ' For "station" the row stores a code whose first character is X, so the number exists but
        ' the typed station does not match it.
        Dim stored = If(fault = "station", "X" & station.Substring(1), station)
        Dim voted As New DateTime(2024, 1, 2, 3, 4, 5)
        If fault <> "missing" Then
            ' Only the cancelled case gives the last value a time stamp.
            Query("INSERT INTO 投票券T VALUES(@p0, 1, 1, @p1, @p2, '', '', @p3)", seq, DateTime.Now, stored, If(fault = "cancelled", DateTime.Now.ToString(), ""))
        End If
        If fault = "voted" Then Query("INSERT INTO 投票T VALUES('test', @p0, @p1, @p1, 0, '', '', '')", seq, voted)
        Try
            Dim number = FullNumber(seq)
            If fault = "length" Then number = number.Substring(1)
            ' For "length" the first character is dropped, and for "election" it becomes X.
            If fault = "election" Then number = "X" & number.Substring(1)
            Run("RdoRePrint", "TxtRePrintBango", number)
            Run("RdoCancel", "TxtCancelBango", number)
            ' {0} is seq, {1} the station and {2} the vote time, which the current culture
            ' formats.
            Dim expected = String.Format(warning, seq, station, voted)
            ' Both operations show their confirmation and then the same warning.
            Assert.Equal({"再発行を実行します。よろしいですか？", expected, "発券取消を実行します。よろしいですか？", expected}, Messages)
            ' A refused operation leaves the row's count and stamp as they were.
            If fault <> "missing" Then Assert.Equal(1, CInt(Column(seq, "発行回数")))
            If fault <> "missing" AndAlso fault <> "cancelled" Then Assert.Equal("", Column(seq, "発券取消日時"))
        Finally
            ' This runs even when an assertion fails, removing the vote rows the test added.
            Query("DELETE FROM 投票T WHERE 選挙ID='test'")
        End Try
    End Sub

End Class
