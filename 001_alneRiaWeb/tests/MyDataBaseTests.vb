''' <summary>
''' The web part's MyDataBase members against the database stand-in. A test that changes a table puts
''' its rows back, since the other tests share the database.
''' </summary>
Public Class MyDataBaseTests

    <Fact>
    Public Sub DeleteInsertReplacesTheTableInOneTransaction()
        ' Snapshot of 政党M, written back in Finally whatever the asserts do.
        Dim saved As New DataSet1
        Using db As New MyDataBase
            db.Fill政党M全件(saved)
            Try
                Dim ds As New DataSet1
                ' T1 has 1 in the fourth field and T2 has 0, and only T1 is returned by Fill政党M
                ' below. Their fifth fields, 2 and 1, order the full fill.
                ds.政党M.Add政党MRow("T1", "表示党", "表", 1, 2, "", "", "", "")
                ds.政党M.Add政党MRow("T2", "非表示党", "非", 0, 1, "t2.png", "a", "b", "c")
                ' Returns the number of rows inserted.
                Assert.Equal(2, db.DeleteInsert政党M(ds))

                Dim back As New DataSet1
                db.Fill政党M全件(back)
                ' The full fill orders by the fifth field, so T2 (1) comes before T1 (2).
                Assert.Equal({"T2", "T1"}, back.政党M.Select(Function(r) r.政党ID.TrimEnd()))
                Assert.Equal("t2.png", back.政党M(0).画像ファイル名)
                db.Fill政党M(back)
                Assert.Equal({"T1"}, back.政党M.Select(Function(r) r.政党ID.TrimEnd()))
                ' Looking up a name by ID ignores the fourth-field flag.
                Assert.Equal("非表示党", db.Get政党名称By政党ID("T2"))

                ' A row the database refuses (the same key twice) rolls the emptying back too.
                Dim bad As New DataSet1
                ' With no primary key the DataSet accepts two T3 rows, so the refusal comes from
                ' the database.
                bad.政党M.PrimaryKey = New DataColumn() {}
                bad.政党M.Add政党MRow("T3", "党", "党", 1, 1, "", "", "", "")
                bad.政党M.Add政党MRow("T3", "党", "党", 1, 2, "", "", "", "")
                Assert.ThrowsAny(Of Exception)(Sub() db.DeleteInsert政党M(bad))
                db.Fill政党M全件(back)
                ' T2 and T1 are still there after the failure, so the delete that ran before the
                ' insert was rolled back.
                Assert.Equal({"T2", "T1"}, back.政党M.Select(Function(r) r.政党ID.TrimEnd()))
            Finally
                db.DeleteInsert政党M(saved)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ShownOnlyFillsKeepFlagOneInDisplayOrder()
        Dim saved As New DataSet1
        Using db As New MyDataBase
            db.Fill選挙M全件(saved)
            db.Fill候補者M全件(saved)
            Try
                Dim ds As New DataSet1
                ' Third field is the flag, fourth the order: T1 (1, 3), T2 (0, 1) and T3 (1, 2).
                ds.選挙M.Add選挙MRow("T1", "選挙一", 1, 3, 1, 1, "", "", "")
                ds.選挙M.Add選挙MRow("T2", "選挙二", 0, 1, 1, 1, "", "", "")
                ds.選挙M.Add選挙MRow("T3", "選挙三", 1, 2, 1, 1, "", "", "")
                ds.候補者M.Add候補者MRow("T1", "K1", "候補一", "こうほいち", "P1", 1, 2, "", "", "", "", "", "", "", "")
                ds.候補者M.Add候補者MRow("T1", "K2", "候補二", "こうほに", "P1", 0, 1, "", "", "", "", "", "", "", "")
                ds.候補者M.Add候補者MRow("T1", "K3", "候補三", "こうほさん", "P1", 1, 1, "", "", "", "", "", "", "", "")
                ds.候補者M.Add候補者MRow("T3", "K1", "候補四", "こうほよん", "P1", 1, 1, "", "", "", "", "", "", "", "")
                db.DeleteInsert選挙M(ds)
                db.DeleteInsert候補者M(ds)

                Dim back As New DataSet1
                db.Fill選挙M(back)
                ' Flagged rows only, by order: T3 (2) then T1 (3).
                Assert.Equal({"T3", "T1"}, back.選挙M.Select(Function(r) r.選挙ID.TrimEnd()))
                db.Fill選挙M全件(back)
                Assert.Equal({"T2", "T3", "T1"}, back.選挙M.Select(Function(r) r.選挙ID.TrimEnd()))
                Assert.Equal("選挙二", db.Get選挙名称By選挙ID("T2"))
                ' An unknown ID yields an empty string, not an error.
                Assert.Equal("", db.Get選挙名称By選挙ID("T9"))

                db.Fill候補者MBy選挙ID(back, "T1")
                ' K2 has flag 0 and is left out; K3 (order 1) comes before K1 (order 2).
                Assert.Equal({"K3", "K1"}, back.候補者M.Select(Function(r) r.候補者ID.TrimEnd()))
                ' The chosen candidate is read back whatever its flag (Voted.aspx, Voting.aspx).
                db.Fill候補者MBy選挙ID候補者ID(back, "T1", "K2")
                Assert.Equal("候補二", back.候補者M.Single().候補者名称)
            Finally
                db.DeleteInsert選挙M(saved)
                db.DeleteInsert候補者M(saved)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Insert投票TRecordsTheVoteAndDelete投票TTakesItBack()
        Dim votedAt As New DateTime(2026, 1, 2, 9, 5, 0)
        Using db As New MyDataBase
            ' Returns the number of rows inserted, 1.
            Assert.Equal(1, db.Insert投票T("T1", "9999901", "2026/01/02 9:00:00", votedAt, 1))
            Try
                Assert.True(MyUtility.Is投票済み("T1", "9999901"))
                ' The same ticket in another election does not count as voted.
                Assert.False(MyUtility.Is投票済み("T2", "9999901"))
                Dim ds As New DataSet1
                db.Fill投票T(ds)
                Dim row As DataSet1.投票TRow = ds.投票T.Single(Function(r) r.投票券番号.TrimEnd() = "9999901")
                Assert.Equal(votedAt, row.投票日時)
                Assert.Equal(1, row.インターネット投票フラグ)
            Finally
                ' Deleting inside Finally removes the row even when an assert above fails, and the
                ' count 1 shows exactly one row went.
                Assert.Equal(1, db.Delete投票T("T1", "9999901"))
            End Try
            Assert.False(MyUtility.Is投票済み("T1", "9999901"))
        End Using
    End Sub

End Class
