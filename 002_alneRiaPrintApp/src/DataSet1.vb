''' <summary>
''' 型付きデータセット。発券（002）と Web（001）の両方が同じこのファイルをコンパイルする。
''' 列の並びはデータベースの列順。集計結果報告書T と 集計結果日時T はメモリ上だけの表。
''' </summary>
Partial Public Class DataSet1
    Inherits DataSet

    ''' <summary>
    ''' Each table property is set once in the constructor and never replaced, so references taken
    ''' from it stay valid for the life of the set.
    ''' </summary>
    Public ReadOnly Property システムM As システムMDataTable
    Public ReadOnly Property 選挙M As 選挙MDataTable
    Public ReadOnly Property 政党M As 政党MDataTable
    Public ReadOnly Property 候補者M As 候補者MDataTable
    Public ReadOnly Property 会員M As 会員MDataTable
    Public ReadOnly Property 投票所M As 投票所MDataTable
    Public ReadOnly Property 投票券T As 投票券TDataTable
    Public ReadOnly Property 投票T As 投票TDataTable
    Public ReadOnly Property 集計結果報告書T As 集計結果報告書TDataTable
    Public ReadOnly Property 集計結果日時T As 集計結果日時TDataTable

    ''' <summary>
    ''' No DataRelation is added between the tables, so rows are linked only by matching values such
    ''' as 選挙ID or 政党ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.DataSetName = "DataSet1"
        Me.システムM = New システムMDataTable
        ' Tables.Add makes each table belong to this set. A table can belong to only one DataSet,
        ' so every DataSet1 creates its own new tables.
        Me.Tables.Add(Me.システムM)
        Me.選挙M = New 選挙MDataTable
        Me.Tables.Add(Me.選挙M)
        Me.政党M = New 政党MDataTable
        Me.Tables.Add(Me.政党M)
        Me.候補者M = New 候補者MDataTable
        Me.Tables.Add(Me.候補者M)
        Me.会員M = New 会員MDataTable
        Me.Tables.Add(Me.会員M)
        Me.投票所M = New 投票所MDataTable
        Me.Tables.Add(Me.投票所M)
        Me.投票券T = New 投票券TDataTable
        Me.Tables.Add(Me.投票券T)
        Me.投票T = New 投票TDataTable
        Me.Tables.Add(Me.投票T)
        Me.集計結果報告書T = New 集計結果報告書TDataTable
        Me.Tables.Add(Me.集計結果報告書T)
        Me.集計結果日時T = New 集計結果日時TDataTable
        Me.Tables.Add(Me.集計結果日時T)
    End Sub

    ''' <summary>
    ''' 列の値を型付きで返す。DBNull のときは生成コードと同じく StrongTypingException。
    ''' </summary>
    Friend Shared Function GetValue(Of T)(ByVal row As DataRow, ByVal column As String) As T
        Try
            ' row(column) looks up the column by name, so a misspelt name throws ArgumentException
            ' before any conversion happens.
            Return CType(row(column), T)
        Catch e As InvalidCastException
            Throw New StrongTypingException("テーブル '" & row.Table.TableName & "' にある列 '" & column & "' の値は DBNull です。", e)
        End Try
    End Function

    ''' <summary>
    ''' 各テーブルに共通の部分（型付き行のインデクサー、列・キーの定義、行の追加と検索）。
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public MustInherit Class TypedTable(Of TRow As DataRow)
        Inherits TypedTableBase(Of TRow)

        ''' <summary>
        ''' The name set here is the key for Tables(name) lookups and appears in the messages
        ''' GetValue throws.
        ''' </summary>
        Protected Sub New(ByVal name As String)
            MyBase.New()
            Me.TableName = name
        End Sub

        ''' <summary>
        ''' An index past the last row throws. For example, ds.選挙M(0) fails on an empty 選挙M.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As TRow
            Get
                Return CType(Me.Rows(index), TRow)
            End Get
        End Property

        ''' <summary>
        ''' ItemArray assigns values by position, so the array must follow the column order set in
        ''' the table's constructor. Rows.Add then checks the primary key and throws
        ''' ConstraintException for a duplicate key, in which case the row is not added.
        ''' </summary>
        Protected Function AddRowValues(ByVal values() As Object) As TRow
            ' NewRow goes through the subclass's NewRowFromBuilder, which is why this cast to TRow
            ' succeeds.
            Dim row As TRow = CType(Me.NewRow(), TRow)
            row.ItemArray = values
            Me.Rows.Add(row)
            Return row
        End Function

        ''' <summary>
        ''' Takes key values in the order of the PrimaryKey columns and returns Nothing when no row
        ''' matches. Tables without a PrimaryKey cannot be searched this way.
        ''' </summary>
        Protected Function FindRow(ByVal ParamArray keys() As Object) As TRow
            Return CType(Me.Rows.Find(keys), TRow)
        End Function

        ''' <summary>
        ''' Tells DataTable which row class it holds, for when it builds typed row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(TRow)
        End Function
    End Class

    Partial Public Class システムMDataTable
        Inherits TypedTable(Of システムMRow)

        ''' <summary>
        ''' The Web tests read settings by dotted names such as メッセージ.Login2.認証エラー, and also plain
        ''' ones such as 管理者パスワード.
        ''' </summary>
        Public Sub New()
            MyBase.New("システムM")
            Me.Columns.Add("項目名", GetType(String))
            Me.Columns.Add("値", GetType(String))
            Me.Columns.Add("備考", GetType(String))
            Me.Columns.Add("表示順", GetType(Integer))
            ' A primary key makes 項目名 unique and non-null. A second row with the same name, or one
            ' with no name, is rejected on add.
            Me.PrimaryKey = New DataColumn() {Me.Columns("項目名")}
        End Sub

        ''' <summary>
        ''' AddRowValues assigns by position, so the arguments follow the column order above.
        ''' </summary>
        Public Function AddシステムMRow(ByVal 項目名 As String, ByVal 値 As String, ByVal 備考 As String, ByVal 表示順 As Integer) As システムMRow
            Return Me.AddRowValues(New Object() {項目名, 値, 備考, 表示順})
        End Function

        ''' <summary>
        ''' Returns Nothing for an unknown name. SetSys and the tests' Sys use the result directly,
        ''' so an unknown name fails in the caller.
        ''' </summary>
        Public Function FindBy項目名(ByVal 項目名 As String) As システムMRow
            Return Me.FindRow(項目名)
        End Function

        ''' <summary>
        ''' Without this override NewRow would produce a plain DataRow, and the cast in AddRowValues
        ''' would fail. Each table class repeats this for its own row type.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New システムMRow(builder)
        End Function
    End Class

    Partial Public Class システムMRow
        Inherits DataRow

        ''' <summary>
        ''' Friend, so rows are created through the table's NewRow, which binds each row to that
        ''' table's columns.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property 項目名() As String
            Get
                Return GetValue(Of String)(Me, "項目名")
            End Get
            Set(ByVal value As String)
                Me("項目名") = value
            End Set
        End Property

        ''' <summary>
        ''' Every setting is stored as text; the Web tests switch the voting type by writing "0" to
        ''' インターネット投票型フラグ.
        ''' </summary>
        Public Property 値() As String
            Get
                Return GetValue(Of String)(Me, "値")
            End Get
            Set(ByVal value As String)
                Me("値") = value
            End Set
        End Property

        Public Property 備考() As String
            Get
                Return GetValue(Of String)(Me, "備考")
            End Get
            Set(ByVal value As String)
                Me("備考") = value
            End Set
        End Property

        ''' <summary>
        ''' Reading DBNull here throws StrongTypingException, so call IsNull("表示順") first where the
        ''' value may be empty.
        ''' </summary>
        Public Property 表示順() As Integer
            Get
                Return GetValue(Of Integer)(Me, "表示順")
            End Get
            Set(ByVal value As Integer)
                Me("表示順") = value
            End Set
        End Property

    End Class

    Partial Public Class 選挙MDataTable
        Inherits TypedTable(Of 選挙MRow)

        ''' <summary>
        ''' The key is 選挙ID alone. The Web tests trim trailing spaces from the first row's ID before
        ''' using it in URLs and file checks.
        ''' </summary>
        Public Sub New()
            MyBase.New("選挙M")
            Me.Columns.Add("選挙ID", GetType(String))
            Me.Columns.Add("選挙名称", GetType(String))
            Me.Columns.Add("表示フラグ", GetType(Integer))
            Me.Columns.Add("表示順", GetType(Integer))
            Me.Columns.Add("一覧表示パターン", GetType(Integer))
            Me.Columns.Add("単票表示パターン", GetType(Integer))
            Me.Columns.Add("予備１", GetType(String))
            Me.Columns.Add("予備２", GetType(String))
            Me.Columns.Add("予備３", GetType(String))
            Me.PrimaryKey = New DataColumn() {Me.Columns("選挙ID")}
        End Sub

        ''' <summary>
        ''' Arguments follow the nine columns in order, because AddRowValues assigns them by
        ''' position.
        ''' </summary>
        Public Function Add選挙MRow(ByVal 選挙ID As String, ByVal 選挙名称 As String, ByVal 表示フラグ As Integer, ByVal 表示順 As Integer, ByVal 一覧表示パターン As Integer, ByVal 単票表示パターン As Integer, ByVal 予備１ As String, ByVal 予備２ As String, ByVal 予備３ As String) As 選挙MRow
            Return Me.AddRowValues(New Object() {選挙ID, 選挙名称, 表示フラグ, 表示順, 一覧表示パターン, 単票表示パターン, 予備１, 予備２, 予備３})
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New 選挙MRow(builder)
        End Function
    End Class

    Partial Public Class 選挙MRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property 選挙ID() As String
            Get
                Return GetValue(Of String)(Me, "選挙ID")
            End Get
            Set(ByVal value As String)
                Me("選挙ID") = value
            End Set
        End Property

        Public Property 選挙名称() As String
            Get
                Return GetValue(Of String)(Me, "選挙名称")
            End Get
            Set(ByVal value As String)
                Me("選挙名称") = value
            End Set
        End Property

        Public Property 表示フラグ() As Integer
            Get
                Return GetValue(Of Integer)(Me, "表示フラグ")
            End Get
            Set(ByVal value As Integer)
                Me("表示フラグ") = value
            End Set
        End Property

        Public Property 表示順() As Integer
            Get
                Return GetValue(Of Integer)(Me, "表示順")
            End Get
            Set(ByVal value As Integer)
                Me("表示順") = value
            End Set
        End Property

        ''' <summary>
        ''' The Web tests expect barcode login to open KohoList.aspx for 1, SeitoList.aspx for 2 and
        ''' Keypad.aspx for 3.
        ''' </summary>
        Public Property 一覧表示パターン() As Integer
            Get
                Return GetValue(Of Integer)(Me, "一覧表示パターン")
            End Get
            Set(ByVal value As Integer)
                Me("一覧表示パターン") = value
            End Set
        End Property

        Public Property 単票表示パターン() As Integer
            Get
                Return GetValue(Of Integer)(Me, "単票表示パターン")
            End Get
            Set(ByVal value As Integer)
                Me("単票表示パターン") = value
            End Set
        End Property

        ''' <summary>
        ''' In 選挙M the Web tests read 予備１, 予備２ and 予備３ of the first row as the three root folders
        ''' under which vote files are written.
        ''' </summary>
        Public Property 予備１() As String
            Get
                Return GetValue(Of String)(Me, "予備１")
            End Get
            Set(ByVal value As String)
                Me("予備１") = value
            End Set
        End Property

        Public Property 予備２() As String
            Get
                Return GetValue(Of String)(Me, "予備２")
            End Get
            Set(ByVal value As String)
                Me("予備２") = value
            End Set
        End Property

        Public Property 予備３() As String
            Get
                Return GetValue(Of String)(Me, "予備３")
            End Get
            Set(ByVal value As String)
                Me("予備３") = value
            End Set
        End Property

        ''' <summary>
        ''' 予備１ is the only column with an IsNull helper here; for the others, call IsNull with the
        ''' column name before reading a value that may be DBNull.
        ''' </summary>
        Public Function Is予備１Null() As Boolean
            Return IsNull("予備１")
        End Function

    End Class

    Partial Public Class 政党MDataTable
        Inherits TypedTable(Of 政党MRow)

        ''' <summary>
        ''' The key is 政党ID. 候補者M refers to a party by the same ID, and no constraint here keeps the
        ''' two in step.
        ''' </summary>
        Public Sub New()
            MyBase.New("政党M")
            Me.Columns.Add("政党ID", GetType(String))
            Me.Columns.Add("政党名称", GetType(String))
            Me.Columns.Add("政党名略称", GetType(String))
            Me.Columns.Add("表示フラグ", GetType(Integer))
            Me.Columns.Add("表示順", GetType(Integer))
            Me.Columns.Add("画像ファイル名", GetType(String))
            Me.Columns.Add("予備１", GetType(String))
            Me.Columns.Add("予備２", GetType(String))
            Me.Columns.Add("予備３", GetType(String))
            Me.PrimaryKey = New DataColumn() {Me.Columns("政党ID")}
        End Sub

        ''' <summary>
        ''' Positional like every Add method: nine values, in the column order of the constructor.
        ''' </summary>
        Public Function Add政党MRow(ByVal 政党ID As String, ByVal 政党名称 As String, ByVal 政党名略称 As String, ByVal 表示フラグ As Integer, ByVal 表示順 As Integer, ByVal 画像ファイル名 As String, ByVal 予備１ As String, ByVal 予備２ As String, ByVal 予備３ As String) As 政党MRow
            Return Me.AddRowValues(New Object() {政党ID, 政党名称, 政党名略称, 表示フラグ, 表示順, 画像ファイル名, 予備１, 予備２, 予備３})
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New 政党MRow(builder)
        End Function
    End Class

    Partial Public Class 政党MRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property 政党ID() As String
            Get
                Return GetValue(Of String)(Me, "政党ID")
            End Get
            Set(ByVal value As String)
                Me("政党ID") = value
            End Set
        End Property

        Public Property 政党名称() As String
            Get
                Return GetValue(Of String)(Me, "政党名称")
            End Get
            Set(ByVal value As String)
                Me("政党名称") = value
            End Set
        End Property

        Public Property 政党名略称() As String
            Get
                Return GetValue(Of String)(Me, "政党名略称")
            End Get
            Set(ByVal value As String)
                Me("政党名略称") = value
            End Set
        End Property

        Public Property 表示フラグ() As Integer
            Get
                Return GetValue(Of Integer)(Me, "表示フラグ")
            End Get
            Set(ByVal value As Integer)
                Me("表示フラグ") = value
            End Set
        End Property

        Public Property 表示順() As Integer
            Get
                Return GetValue(Of Integer)(Me, "表示順")
            End Get
            Set(ByVal value As Integer)
                Me("表示順") = value
            End Set
        End Property

        Public Property 画像ファイル名() As String
            Get
                Return GetValue(Of String)(Me, "画像ファイル名")
            End Get
            Set(ByVal value As String)
                Me("画像ファイル名") = value
            End Set
        End Property

        Public Property 予備１() As String
            Get
                Return GetValue(Of String)(Me, "予備１")
            End Get
            Set(ByVal value As String)
                Me("予備１") = value
            End Set
        End Property

        Public Property 予備２() As String
            Get
                Return GetValue(Of String)(Me, "予備２")
            End Get
            Set(ByVal value As String)
                Me("予備２") = value
            End Set
        End Property

        Public Property 予備３() As String
            Get
                Return GetValue(Of String)(Me, "予備３")
            End Get
            Set(ByVal value As String)
                Me("予備３") = value
            End Set
        End Property

        Public Function Is予備１Null() As Boolean
            Return IsNull("予備１")
        End Function

    End Class

    Partial Public Class 候補者MDataTable
        Inherits TypedTable(Of 候補者MRow)

        ''' <summary>
        ''' The composite key (選挙ID, 候補者ID) lets one candidate ID occur once per election but again
        ''' in another election. A lookup passes both values, in that order.
        ''' </summary>
        Public Sub New()
            MyBase.New("候補者M")
            Me.Columns.Add("選挙ID", GetType(String))
            Me.Columns.Add("候補者ID", GetType(String))
            Me.Columns.Add("候補者名称", GetType(String))
            Me.Columns.Add("候補者名称かな", GetType(String))
            Me.Columns.Add("政党ID", GetType(String))
            Me.Columns.Add("表示フラグ", GetType(Integer))
            Me.Columns.Add("表示順", GetType(Integer))
            Me.Columns.Add("画像ファイル名", GetType(String))
            Me.Columns.Add("画像ファイル名２", GetType(String))
            Me.Columns.Add("画像ファイル名３", GetType(String))
            Me.Columns.Add("候補者名称２", GetType(String))
            Me.Columns.Add("候補者名称３", GetType(String))
            Me.Columns.Add("予備１", GetType(String))
            Me.Columns.Add("予備２", GetType(String))
            Me.Columns.Add("予備３", GetType(String))
            Me.PrimaryKey = New DataColumn() {Me.Columns("選挙ID"), Me.Columns("候補者ID")}
        End Sub

        ''' <summary>
        ''' Fifteen positional values. 政党ID links to 政党M by value only, so an unknown party ID is
        ''' accepted here.
        ''' </summary>
        Public Function Add候補者MRow(ByVal 選挙ID As String, ByVal 候補者ID As String, ByVal 候補者名称 As String, ByVal 候補者名称かな As String, ByVal 政党ID As String, ByVal 表示フラグ As Integer, ByVal 表示順 As Integer, ByVal 画像ファイル名 As String, ByVal 画像ファイル名２ As String, ByVal 画像ファイル名３ As String, ByVal 候補者名称２ As String, ByVal 候補者名称３ As String, ByVal 予備１ As String, ByVal 予備２ As String, ByVal 予備３ As String) As 候補者MRow
            Return Me.AddRowValues(New Object() {選挙ID, 候補者ID, 候補者名称, 候補者名称かな, 政党ID, 表示フラグ, 表示順, 画像ファイル名, 画像ファイル名２, 画像ファイル名３, 候補者名称２, 候補者名称３, 予備１, 予備２, 予備３})
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New 候補者MRow(builder)
        End Function
    End Class

    Partial Public Class 候補者MRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property 選挙ID() As String
            Get
                Return GetValue(Of String)(Me, "選挙ID")
            End Get
            Set(ByVal value As String)
                Me("選挙ID") = value
            End Set
        End Property

        Public Property 候補者ID() As String
            Get
                Return GetValue(Of String)(Me, "候補者ID")
            End Get
            Set(ByVal value As String)
                Me("候補者ID") = value
            End Set
        End Property

        Public Property 候補者名称() As String
            Get
                Return GetValue(Of String)(Me, "候補者名称")
            End Get
            Set(ByVal value As String)
                Me("候補者名称") = value
            End Set
        End Property

        ''' <summary>
        ''' A separate column next to 候補者名称, filled and read like any other text column.
        ''' </summary>
        Public Property 候補者名称かな() As String
            Get
                Return GetValue(Of String)(Me, "候補者名称かな")
            End Get
            Set(ByVal value As String)
                Me("候補者名称かな") = value
            End Set
        End Property

        Public Property 政党ID() As String
            Get
                Return GetValue(Of String)(Me, "政党ID")
            End Get
            Set(ByVal value As String)
                Me("政党ID") = value
            End Set
        End Property

        Public Property 表示フラグ() As Integer
            Get
                Return GetValue(Of Integer)(Me, "表示フラグ")
            End Get
            Set(ByVal value As Integer)
                Me("表示フラグ") = value
            End Set
        End Property

        Public Property 表示順() As Integer
            Get
                Return GetValue(Of Integer)(Me, "表示順")
            End Get
            Set(ByVal value As Integer)
                Me("表示順") = value
            End Set
        End Property

        Public Property 画像ファイル名() As String
            Get
                Return GetValue(Of String)(Me, "画像ファイル名")
            End Get
            Set(ByVal value As String)
                Me("画像ファイル名") = value
            End Set
        End Property

        Public Property 画像ファイル名２() As String
            Get
                Return GetValue(Of String)(Me, "画像ファイル名２")
            End Get
            Set(ByVal value As String)
                Me("画像ファイル名２") = value
            End Set
        End Property

        Public Property 画像ファイル名３() As String
            Get
                Return GetValue(Of String)(Me, "画像ファイル名３")
            End Get
            Set(ByVal value As String)
                Me("画像ファイル名３") = value
            End Set
        End Property

        Public Property 候補者名称２() As String
            Get
                Return GetValue(Of String)(Me, "候補者名称２")
            End Get
            Set(ByVal value As String)
                Me("候補者名称２") = value
            End Set
        End Property

        Public Property 候補者名称３() As String
            Get
                Return GetValue(Of String)(Me, "候補者名称３")
            End Get
            Set(ByVal value As String)
                Me("候補者名称３") = value
            End Set
        End Property

        Public Property 予備１() As String
            Get
                Return GetValue(Of String)(Me, "予備１")
            End Get
            Set(ByVal value As String)
                Me("予備１") = value
            End Set
        End Property

        Public Property 予備２() As String
            Get
                Return GetValue(Of String)(Me, "予備２")
            End Get
            Set(ByVal value As String)
                Me("予備２") = value
            End Set
        End Property

        Public Property 予備３() As String
            Get
                Return GetValue(Of String)(Me, "予備３")
            End Get
            Set(ByVal value As String)
                Me("予備３") = value
            End Set
        End Property

        Public Function Is予備１Null() As Boolean
            Return IsNull("予備１")
        End Function

    End Class

    Partial Public Class 会員MDataTable
        Inherits TypedTable(Of 会員MRow)

        ''' <summary>
        ''' The key is ユーザID. The Web tests add a member with 投票数 1 and sign in on Login2.aspx with
        ''' this ID and パスワード.
        ''' </summary>
        Public Sub New()
            MyBase.New("会員M")
            Me.Columns.Add("ユーザID", GetType(String))
            Me.Columns.Add("パスワード", GetType(String))
            Me.Columns.Add("投票数", GetType(Integer))
            Me.Columns.Add("予備１", GetType(String))
            Me.Columns.Add("予備２", GetType(String))
            Me.Columns.Add("予備３", GetType(String))
            Me.PrimaryKey = New DataColumn() {Me.Columns("ユーザID")}
        End Sub

        Public Function Add会員MRow(ByVal ユーザID As String, ByVal パスワード As String, ByVal 投票数 As Integer, ByVal 予備１ As String, ByVal 予備２ As String, ByVal 予備３ As String) As 会員MRow
            Return Me.AddRowValues(New Object() {ユーザID, パスワード, 投票数, 予備１, 予備２, 予備３})
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New 会員MRow(builder)
        End Function
    End Class

    Partial Public Class 会員MRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property ユーザID() As String
            Get
                Return GetValue(Of String)(Me, "ユーザID")
            End Get
            Set(ByVal value As String)
                Me("ユーザID") = value
            End Set
        End Property

        Public Property パスワード() As String
            Get
                Return GetValue(Of String)(Me, "パスワード")
            End Get
            Set(ByVal value As String)
                Me("パスワード") = value
            End Set
        End Property

        ''' <summary>
        ''' Integer column, so a row built with NewRow and never given 投票数 throws on reading.
        ''' </summary>
        Public Property 投票数() As Integer
            Get
                Return GetValue(Of Integer)(Me, "投票数")
            End Get
            Set(ByVal value As Integer)
                Me("投票数") = value
            End Set
        End Property

        Public Property 予備１() As String
            Get
                Return GetValue(Of String)(Me, "予備１")
            End Get
            Set(ByVal value As String)
                Me("予備１") = value
            End Set
        End Property

        Public Property 予備２() As String
            Get
                Return GetValue(Of String)(Me, "予備２")
            End Get
            Set(ByVal value As String)
                Me("予備２") = value
            End Set
        End Property

        Public Property 予備３() As String
            Get
                Return GetValue(Of String)(Me, "予備３")
            End Get
            Set(ByVal value As String)
                Me("予備３") = value
            End Set
        End Property

        Public Function Is予備１Null() As Boolean
            Return IsNull("予備１")
        End Function

    End Class

    Partial Public Class 投票所MDataTable
        Inherits TypedTable(Of 投票所MRow)

        ''' <summary>
        ''' Keyed by 投票所コード; the code also forms part of the barcode the Web tests type into
        ''' Login1.aspx.
        ''' </summary>
        Public Sub New()
            MyBase.New("投票所M")
            Me.Columns.Add("投票所コード", GetType(String))
            Me.Columns.Add("投票所名称", GetType(String))
            Me.PrimaryKey = New DataColumn() {Me.Columns("投票所コード")}
        End Sub

        ''' <summary>
        ''' Two positional values: code, then name.
        ''' </summary>
        Public Function Add投票所MRow(ByVal 投票所コード As String, ByVal 投票所名称 As String) As 投票所MRow
            Return Me.AddRowValues(New Object() {投票所コード, 投票所名称})
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New 投票所MRow(builder)
        End Function
    End Class

    Partial Public Class 投票所MRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property 投票所コード() As String
            Get
                Return GetValue(Of String)(Me, "投票所コード")
            End Get
            Set(ByVal value As String)
                Me("投票所コード") = value
            End Set
        End Property

        Public Property 投票所名称() As String
            Get
                Return GetValue(Of String)(Me, "投票所名称")
            End Get
            Set(ByVal value As String)
                Me("投票所名称") = value
            End Set
        End Property

    End Class

    Partial Public Class 投票券TDataTable
        Inherits TypedTable(Of 投票券TRow)

        ''' <summary>
        ''' The key is 投票券番号. No typed Add method is defined for this table; rows come from NewRow
        ''' or from the database, as with Insert投票券T in the Web tests.
        ''' </summary>
        Public Sub New()
            MyBase.New("投票券T")
            Me.Columns.Add("投票券番号", GetType(String))
            Me.Columns.Add("投票数", GetType(Integer))
            Me.Columns.Add("発行回数", GetType(Integer))
            Me.Columns.Add("投票券発行日時", GetType(Date))
            Me.Columns.Add("予備１", GetType(String))
            Me.Columns.Add("予備２", GetType(String))
            Me.Columns.Add("予備３", GetType(String))
            ' 発券取消日時 is a String column, unlike the Date column 投票券発行日時, so its value is handled
            ' as text.
            Me.Columns.Add("発券取消日時", GetType(String))
            Me.PrimaryKey = New DataColumn() {Me.Columns("投票券番号")}
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New 投票券TRow(builder)
        End Function
    End Class

    Partial Public Class 投票券TRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property 投票券番号() As String
            Get
                Return GetValue(Of String)(Me, "投票券番号")
            End Get
            Set(ByVal value As String)
                Me("投票券番号") = value
            End Set
        End Property

        Public Property 投票数() As Integer
            Get
                Return GetValue(Of Integer)(Me, "投票数")
            End Get
            Set(ByVal value As Integer)
                Me("投票数") = value
            End Set
        End Property

        Public Property 発行回数() As Integer
            Get
                Return GetValue(Of Integer)(Me, "発行回数")
            End Get
            Set(ByVal value As Integer)
                Me("発行回数") = value
            End Set
        End Property

        ''' <summary>
        ''' The Date getter throws StrongTypingException when the column is DBNull; check
        ''' IsNull("投票券発行日時") first where it may be empty.
        ''' </summary>
        Public Property 投票券発行日時() As Date
            Get
                Return GetValue(Of Date)(Me, "投票券発行日時")
            End Get
            Set(ByVal value As Date)
                Me("投票券発行日時") = value
            End Set
        End Property

        Public Property 予備１() As String
            Get
                Return GetValue(Of String)(Me, "予備１")
            End Get
            Set(ByVal value As String)
                Me("予備１") = value
            End Set
        End Property

        Public Property 予備２() As String
            Get
                Return GetValue(Of String)(Me, "予備２")
            End Get
            Set(ByVal value As String)
                Me("予備２") = value
            End Set
        End Property

        Public Property 予備３() As String
            Get
                Return GetValue(Of String)(Me, "予備３")
            End Get
            Set(ByVal value As String)
                Me("予備３") = value
            End Set
        End Property

        ''' <summary>
        ''' Returned as text exactly as stored; no date parsing happens here.
        ''' </summary>
        Public Property 発券取消日時() As String
            Get
                Return GetValue(Of String)(Me, "発券取消日時")
            End Get
            Set(ByVal value As String)
                Me("発券取消日時") = value
            End Set
        End Property

        Public Function Is予備１Null() As Boolean
            Return IsNull("予備１")
        End Function

    End Class

    Partial Public Class 投票TDataTable
        Inherits TypedTable(Of 投票TRow)

        ''' <summary>
        ''' The composite key (選挙ID, 投票券番号) allows at most one row per ticket per election in this
        ''' table, so adding a second row with the same pair throws ConstraintException. For Web
        ''' votes by a member, the user ID takes the place of the ticket number.
        ''' </summary>
        Public Sub New()
            MyBase.New("投票T")
            Me.Columns.Add("選挙ID", GetType(String))
            Me.Columns.Add("投票券番号", GetType(String))
            ' 認証日時 is a String column, while 投票日時 next to it is a Date column.
            Me.Columns.Add("認証日時", GetType(String))
            Me.Columns.Add("投票日時", GetType(Date))
            Me.Columns.Add("インターネット投票フラグ", GetType(Integer))
            Me.Columns.Add("予備１", GetType(String))
            Me.Columns.Add("予備２", GetType(String))
            Me.Columns.Add("予備３", GetType(String))
            ' Like every primary key here, this makes both columns non-null: a row missing either
            ' value is rejected on add.
            Me.PrimaryKey = New DataColumn() {Me.Columns("選挙ID"), Me.Columns("投票券番号")}
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New 投票TRow(builder)
        End Function
    End Class

    Partial Public Class 投票TRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property 選挙ID() As String
            Get
                Return GetValue(Of String)(Me, "選挙ID")
            End Get
            Set(ByVal value As String)
                Me("選挙ID") = value
            End Set
        End Property

        Public Property 投票券番号() As String
            Get
                Return GetValue(Of String)(Me, "投票券番号")
            End Get
            Set(ByVal value As String)
                Me("投票券番号") = value
            End Set
        End Property

        Public Property 認証日時() As String
            Get
                Return GetValue(Of String)(Me, "認証日時")
            End Get
            Set(ByVal value As String)
                Me("認証日時") = value
            End Set
        End Property

        ''' <summary>
        ''' Check Is投票日時Null before reading, because this getter throws when the column is DBNull.
        ''' </summary>
        Public Property 投票日時() As Date
            Get
                Return GetValue(Of Date)(Me, "投票日時")
            End Get
            Set(ByVal value As Date)
                Me("投票日時") = value
            End Set
        End Property

        ''' <summary>
        ''' The Web tests expect 1 here for a vote cast by a logged-in member.
        ''' </summary>
        Public Property インターネット投票フラグ() As Integer
            Get
                Return GetValue(Of Integer)(Me, "インターネット投票フラグ")
            End Get
            Set(ByVal value As Integer)
                Me("インターネット投票フラグ") = value
            End Set
        End Property

        Public Property 予備１() As String
            Get
                Return GetValue(Of String)(Me, "予備１")
            End Get
            Set(ByVal value As String)
                Me("予備１") = value
            End Set
        End Property

        Public Property 予備２() As String
            Get
                Return GetValue(Of String)(Me, "予備２")
            End Get
            Set(ByVal value As String)
                Me("予備２") = value
            End Set
        End Property

        Public Property 予備３() As String
            Get
                Return GetValue(Of String)(Me, "予備３")
            End Get
            Set(ByVal value As String)
                Me("予備３") = value
            End Set
        End Property

        ''' <summary>
        ''' Lets callers test 投票日時 without triggering the StrongTypingException thrown by its
        ''' getter.
        ''' </summary>
        Public Function Is投票日時Null() As Boolean
            Return IsNull("投票日時")
        End Function

        Public Function Is予備１Null() As Boolean
            Return IsNull("予備１")
        End Function

    End Class

    Partial Public Class 集計結果報告書TDataTable
        Inherits TypedTable(Of 集計結果報告書TRow)

        ''' <summary>
        ''' No primary key is set, so the same candidate can be added twice, and rows are reached
        ''' only by index or enumeration, not by Find.
        ''' </summary>
        Public Sub New()
            MyBase.New("集計結果報告書T")
            Me.Columns.Add("選挙ID", GetType(String))
            Me.Columns.Add("候補者名称", GetType(String))
            Me.Columns.Add("投票数", GetType(Integer))
            ' 投票数 comes before 候補者ID, so Add集計結果報告書TRow takes (選挙ID, 候補者名称, 投票数, 候補者ID) in that
            ' order.
            Me.Columns.Add("候補者ID", GetType(String))
        End Sub

        ''' <summary>
        ''' Appends even when a row for the same 選挙ID and 候補者ID already exists, because the table
        ''' has no key.
        ''' </summary>
        Public Function Add集計結果報告書TRow(ByVal 選挙ID As String, ByVal 候補者名称 As String, ByVal 投票数 As Integer, ByVal 候補者ID As String) As 集計結果報告書TRow
            Return Me.AddRowValues(New Object() {選挙ID, 候補者名称, 投票数, 候補者ID})
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New 集計結果報告書TRow(builder)
        End Function
    End Class

    Partial Public Class 集計結果報告書TRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property 選挙ID() As String
            Get
                Return GetValue(Of String)(Me, "選挙ID")
            End Get
            Set(ByVal value As String)
                Me("選挙ID") = value
            End Set
        End Property

        Public Property 候補者名称() As String
            Get
                Return GetValue(Of String)(Me, "候補者名称")
            End Get
            Set(ByVal value As String)
                Me("候補者名称") = value
            End Set
        End Property

        Public Property 投票数() As Integer
            Get
                Return GetValue(Of Integer)(Me, "投票数")
            End Get
            Set(ByVal value As Integer)
                Me("投票数") = value
            End Set
        End Property

        Public Property 候補者ID() As String
            Get
                Return GetValue(Of String)(Me, "候補者ID")
            End Get
            Set(ByVal value As String)
                Me("候補者ID") = value
            End Set
        End Property

    End Class

    Partial Public Class 集計結果日時TDataTable
        Inherits TypedTable(Of 集計結果日時TRow)

        ''' <summary>
        ''' There is no key here either. 日時 is held as text, so sorting or comparing by it compares
        ''' strings, not points in time.
        ''' </summary>
        Public Sub New()
            MyBase.New("集計結果日時T")
            Me.Columns.Add("選挙ID", GetType(String))
            Me.Columns.Add("日時", GetType(String))
            Me.Columns.Add("投票数", GetType(Integer))
        End Sub

        ''' <summary>
        ''' For example, calling this twice with the same 選挙ID and 日時 and 投票数 5 leaves two rows,
        ''' each with 5.
        ''' </summary>
        Public Function Add集計結果日時TRow(ByVal 選挙ID As String, ByVal 日時 As String, ByVal 投票数 As Integer) As 集計結果日時TRow
            Return Me.AddRowValues(New Object() {選挙ID, 日時, 投票数})
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New 集計結果日時TRow(builder)
        End Function
    End Class

    Partial Public Class 集計結果日時TRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property 選挙ID() As String
            Get
                Return GetValue(Of String)(Me, "選挙ID")
            End Get
            Set(ByVal value As String)
                Me("選挙ID") = value
            End Set
        End Property

        Public Property 日時() As String
            Get
                Return GetValue(Of String)(Me, "日時")
            End Get
            Set(ByVal value As String)
                Me("日時") = value
            End Set
        End Property

        ''' <summary>
        ''' A row built with NewRow and never given 投票数 holds DBNull, and this getter then throws
        ''' StrongTypingException.
        ''' </summary>
        Public Property 投票数() As Integer
            Get
                Return GetValue(Of Integer)(Me, "投票数")
            End Get
            Set(ByVal value As Integer)
                Me("投票数") = value
            End Set
        End Property

    End Class
End Class
