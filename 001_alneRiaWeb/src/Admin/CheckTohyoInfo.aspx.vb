' Lists issued voting tickets that lack a recorded vote for some election. On the check button,
' the ticket table, the vote table and the election master are loaded into one DataSet1, and the
' vote-file list is read from MyFile. Each ticket is then matched against every election, and each
' election where either a vote row or a vote file is missing for that ticket becomes one grid row.
' The logger set up in Init and the caption built in Load are used by every button handler for its
' log entry.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class CheckTohyoInfo : Inherits Page

#Region "変数定義"
    Private pageLogger As Logger = Nothing
    ''' <summary>
    ''' Page caption wrapped as 【title】画面. It is rebuilt on every Load and used as the prefix of
    ''' each operation log entry.
    ''' </summary>
    Private logProcessForm As String = ""
#End Region

    ''' <summary>
    ''' 画面初期処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckTohyoInfo_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init

        ' The logger is kept in MyProperty for the current request and created on its first use.
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If

        pageLogger = MyProperty.MyLogger
        pageLogger.SetCode(MyProperty.SysCode.ToString)
        pageLogger.SetForm("Web.Admin.CheckTohyoInfo", Title)

    End Sub

    ''' <summary>
    ''' ページの読み込み
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【管理画面】"

        logProcessForm = "【" & Me.Title & "】画面"

        If IsPostBack = False Then
            ' Only the first display is logged, so postbacks from the buttons log just their own
            ' click.
            Call pageLogger.Log("操作", logProcessForm & "　表示", "", "")
        End If

    End Sub

    ''' <summary>
    ''' 開始ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCheck.Click

        Call pageLogger.Log("操作", logProcessForm & "　[" & BtnCheck.Text & "]ボタンクリック", "", "")

        ' ----- データの取得 -----
        Dim ds As New DataSet1
        ' All three tables must be filled before CreateCheckList, which reads 投票券T, 投票T and 選挙M
        ' from the same DataSet1.
        Using db As New MyDataBase
            db.Fill投票券T全件(ds)
            db.Fill投票T(ds)
            db.Fill選挙M(ds)
        End Using

        ' ----- 照合 -----
        CreateCheckList(ds)

    End Sub

    Private Sub btnBack_ServerClick(sender As Object, e As EventArgs) Handles btnBack.ServerClick

        Call pageLogger.Log("操作", logProcessForm & "　[もどる]ボタンクリック", "", "")

        ' メニューへ
        Response.Redirect("Menu.aspx")

    End Sub

    Private Sub CreateCheckList(ds As DataSet1)
        Dim cHash As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))

        ' ----- 投票ファイルリストの生成 -----
        Using ctrl As New MyFile
            ' Each pair holds an election ID as Key and a ticket number as Value. The Value is
            ' matched to the ticket below, and CheckTohyoData compares the Key with the trimmed
            ' 選挙ID.
            cHash = ctrl.Get投票ファイル名_投票券番号
        End Using

        ' ----- データテーブル生成 -----
        Dim dt As DataTable = SetDataTable()

        ' ----- データテーブルの作成 -----
        Dim cName As New List(Of String)

        For Each oRow As DataSet1.投票券TRow In ds.投票券T

            ' cName is reused across tickets, so it is emptied first. Otherwise names from an
            ' earlier ticket would be written again under this ticket.
            cName.Clear()

            ' ----- データを照合する（投票券T -> 投票T） -----
            Dim cRow() As DataSet1.投票TRow = CType(ds.投票T.Select("投票券番号 = '" & oRow.投票券番号 & "'"), DataSet1.投票TRow())
            ' Where is lazy, so cItem re-scans cHash each time CheckTohyoData counts or enumerates
            ' it.
            Dim cItem As IEnumerable(Of KeyValuePair(Of String, String)) = cHash.Where(Function(n) n.Value = oRow.投票券番号.Trim)

            ' ----- データチェック -----
            If CheckTohyoData(ds, cName, oRow, cRow, cItem) = False Then

                ' ----- 一致しなかったら -----
                '       ⇒ データテーブルへのデータのセット
                SetDataRow(dt, oRow.投票券番号, oRow.投票数, cName)
            End If
        Next

        ' ----- 照合結果を表示 -----
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

            ' ----- データセットがある -----
            '       ⇒ データのセット
            grdList.DataSource = dt
            grdList.DataBind()

            ' This counts grid rows, not tickets. A ticket missing two elections adds two rows and
            ' counts as 2.
            lblResult.Text = String.Format("発券済みの投票券で未投票のものは{0}件です。", dt.Rows.Count)

        Else
            ' ----- データセットがない -----
            lblResult.Text = "発券済みの投票券で未投票のものはありません。"

        End If

    End Sub

    ''' <summary>
    ''' Appends to setName the name of each election where the ticket lacks a 投票T row with that
    ''' 選挙ID, a file entry whose Key equals the trimmed ID, or both, and returns False if any name
    ''' was added. It returns True when every election matches or 選挙M is empty. Example: with
    ''' elections A and B, vote rows for A and B but a file only for A, it returns False and setName
    ''' holds B's name.
    ''' </summary>
    Private Function CheckTohyoData(ds As DataSet1, setName As List(Of String), _
                                    oRow As DataSet1.投票券TRow, cRow() As DataSet1.投票TRow, _
                                    cItem As IEnumerable(Of KeyValuePair(Of String, String))) As Boolean

        Dim ret As Boolean = True
        Dim isTohyoT As Boolean = False
        Dim isFileM As Boolean = False

        ' ----- 投票データがあるかどうか -----
        For Each sMRow As DataSet1.選挙MRow In ds.選挙M

            ' Flags are reset per election, so a match for one election never carries over to the
            ' next.
            isTohyoT = False
            isFileM = False

            ' ----- 投票データがない -----
            If cRow.Count = 0 AndAlso cItem.Count = 0 Then

                ' With neither source present, both flags would stay False, so this branch lists
                ' the election just as the later test would.
                ret = False
                setName.Add(sMRow.選挙名称)

            Else

                ' ----- 投票データがある -----
                '       ⇒ 照合
                If cRow.Count > 0 Then

                    ' ----- データベース内に該当データがある場合 -----
                    '       ⇒ 非該当とする
                    For Each tRow As DataSet1.投票TRow In cRow
                        If sMRow.選挙ID = tRow.選挙ID Then
                            isTohyoT = True
                            Exit For
                        End If
                    Next

                End If

                ' ----- ファイルの比較 -----
                '       ⇒ 該当ファイルがない場合は、非該当
                If cItem.Count > 0 Then

                    For Each cFile As KeyValuePair(Of String, String) In cItem
                        If sMRow.選挙ID.Trim = cFile.Key Then
                            isFileM = True
                            Exit For
                        End If
                    Next

                End If

                ' ----- 一致しなかった -----
                '       ⇒ ロジックとしては、データベースまたはファイルのどちらかが一致しなかったら非該当
                If isTohyoT = False OrElse isFileM = False Then

                    ret = False
                    setName.Add(sMRow.選挙名称)

                End If

            End If

        Next

        Return ret

    End Function

    ''' <summary>
    ''' Adds one row per name in setName, each with the same ticket number and vote count. An empty
    ''' list adds nothing.
    ''' </summary>
    Private Sub SetDataRow(setTable As DataTable, setNo As String, setVote As Integer, setName As List(Of String))

        For Each name As String In setName

            Dim addRow As DataRow = setTable.NewRow()

            addRow("投票券番号") = setNo
            addRow("投票数") = setVote
            addRow("選挙名称") = name

            setTable.Rows.Add(addRow)

        Next

    End Sub

    ''' <summary>
    ''' Columns are added with no type, so they are String columns, and SetDataRow's integer vote
    ''' count is stored as text.
    ''' </summary>
    Private Function SetDataTable() As DataTable

        Dim dt As New DataTable

        dt.Columns.Add("投票券番号")
        dt.Columns.Add("投票数")
        dt.Columns.Add("選挙名称")

        Return dt

    End Function

End Class
