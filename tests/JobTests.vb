''' <summary>One test a job of the tool (../shared/JOBS.md), through frm_Main as a user drives it.</summary>
Public Class JobTests
    Inherits UiTest

    <Fact>
    Public Sub Start_ShowsShopVersionUpdateAndTargetShops()
        ' With the seeded data Load shows no box, and the labels and shop list come from the
        ' database, each shop shown as code|name.
        Dim f = OpenMain()
        Assert.Empty(Texts)
        Assert.Equal("店舗名： 本店", Ctl(Of Label)(f, "lbl_ShopName").Text)
        Assert.Equal("　Ver： 3.2.1", Ctl(Of Label)(f, "lbl_Version").Text)
        Assert.Equal("　Update： 2024/09/10", Ctl(Of Label)(f, "lbl_Update").Text)
        Assert.Equal({"001|本店", "002|北町店", "003|南町店"}, Ctl(Of ComboBox)(f, "cmb_ShopSelect").Items.Cast(Of Object).Select(Function(i) i.ToString()))
    End Sub

    <Fact>
    Public Sub AddByCode_PadsTheCodeAndListsATickedRow()
        Dim f = OpenMain()
        ' The code 3 is left-padded to six digits, 000003, before the lookup.
        AddClient(f, "3")
        Dim row = Ctl(Of DataGridView)(f, "dgv_ListUpClient").Rows.Cast(Of DataGridViewRow).Single()
        Assert.Equal("000003", row.Cells("col_ClientCD").Value)
        Assert.Equal("上田 次郎", row.Cells("col_ClientName").Value)
        Assert.Equal(True, row.Cells("col_OkFlg").Value)
        Assert.Equal("1件", Ctl(Of Label)(f, "lbl_ClientCnt").Text)
        Assert.Empty(Texts)
    End Sub

    <Fact>
    Public Sub TickRow_ClickAndSpaceFlipTheTickAndColour()
        Dim f = OpenMain()
        Dim grid = Ctl(Of DataGridView)(f, "dgv_ListUpClient")
        ' Space on the empty grid comes before any row exists and must do nothing; the test fails
        ' if it throws.
        Raise(grid, "OnKeyPress", New KeyPressEventArgs(" "c))
        AddClient(f, "1")
        ' A click clears the tick and colours the code cell LightPink; Space on the current row
        ' ticks it again and colours it LightGreen.
        ClickRow(grid, 0)
        Assert.Equal(False, grid.Rows(0).Cells("col_OkFlg").Value)
        Assert.Equal(Color.LightPink, grid.Rows(0).Cells("col_ClientCD").Style.BackColor)
        Raise(grid, "OnKeyPress", New KeyPressEventArgs(" "c))
        Assert.Equal(True, grid.Rows(0).Cells("col_OkFlg").Value)
        Assert.Equal(Color.LightGreen, grid.Rows(0).Cells("col_ClientCD").Style.BackColor)
    End Sub

    <Fact>
    Public Sub Move_F9MovesTheTickedCustomersInEveryTable()
        Dim f = OpenMain()
        For Each code In {"1", "2", "3"}
            AddClient(f, code)
        Next
        Dim grid = Ctl(Of DataGridView)(f, "dgv_ListUpClient")
        ' Clearing the first row's tick leaves customers 2 and 3 to move, so the confirmation
        ' counts two.
        ClickRow(grid, 0)
        Dim progress As New List(Of String)
        ' Records each text the progress label takes during the run: 1 and 2 as customers finish,
        ' then 0 when it resets.
        AddHandler Ctl(Of Label)(f, "lbl_CntUp").TextChanged, Sub(s, e) progress.Add(CType(s, Label).Text)
        ' Index 2 is the third entry, 003.
        Ctl(Of ComboBox)(f, "cmb_ShopSelect").SelectedIndex = 2
        ' F9 on the form starts the same run as the button; the watcher confirms with OK.
        Raise(f, "OnKeyDown", New KeyEventArgs(Keys.F9))
        Assert.Contains("対象者：2名", Texts(0))
        Assert.Contains("移動する店舗：003|南町店", Texts(0))
        Assert.Equal({"更新が完了しました。"}, Texts.Skip(1))
        Assert.Equal({"1", "2", "0"}, progress)
        ' The unticked customer keeps shop 1 in every table, customers 2 and 3 hold shop 3
        ' everywhere, moved rows leave the grid and no lock is left.
        Assert.Equal({1}, Shops(1))
        Assert.Equal({3}, Shops(2))
        Assert.Equal({3}, Shops(3))
        Assert.Equal(0, grid.RowCount)
        Assert.Equal(0L, LockCount())
    End Sub

    <Fact>
    Public Sub LockedElsewhere_StopsAtThatCustomerAndNamesThePc()
        ' Values follow TblRockInfo's column order from schema.sql; the row is held by OTHER-PC,
        ' carries client code 000002 and names the MemoRenzoku process.
        Exec("INSERT INTO TblRockInfo VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", 1, 1, clsRockInfo.ProcType.MemoRenzoku, 2, "000002", "", 101, 12, "OTHER-PC", "x", "", 0, 0)
        Dim f = MoveFirstThreeTo002()
        ' The last box names the other PC and its process; customer 1, handled before the lock, is
        ' in shop 2, while customers 2 and 3 stay in shop 1, so the run stops at the locked
        ' customer instead of skipping it.
        Assert.Equal("ＰＣ名[ OTHER-PC ]" & vbLf & "機能名[連続メモ登録]を修正中です。" & vbLf & "処理が完了していない顧客のみ表示します。", Texts.Last())
        Assert.Equal({2}, Shops(1))
        Assert.Equal({1}, Shops(2))
        Assert.Equal({1}, Shops(3))
        ' Only the unfinished customers stay listed, and the other PC's lock row is left in place,
        ' so one row remains.
        Assert.Equal({"000002", "000003"}, Ctl(Of DataGridView)(f, "dgv_ListUpClient").Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("col_ClientCD").Value)))
        Assert.Equal("2件", Ctl(Of Label)(f, "lbl_ClientCnt").Text)
        Assert.Equal(1L, LockCount())
    End Sub

    <Fact>
    Public Sub FailedUpdate_RollsBackThatCustomerAndReleasesItsLock()
        ' The CHECK allows customer 2 only shop 1, so moving that customer's rows to shop 2 fails;
        ' the table has ClientID and ShopID, so Shops reads it too.
        Exec("CREATE TABLE TblZzFail (ClientID INT NOT NULL, ShopID INT NOT NULL, CHECK (ClientID <> 2 OR ShopID = 1))")
        Try
            ' Copies every customer's current shop so this table takes part in the move like the
            ' others.
            Exec("INSERT INTO TblZzFail SELECT ClientID, ShopID FROM TblClient")
            Dim f = MoveFirstThreeTo002()
            ' Customer 1 is already in shop 2, customer 2's changes in every table are undone and
            ' its lock released, and customer 3 is never reached, so two rows stay listed.
            Assert.Contains("顧客コード【 000002 】のデータを元に戻しました。", Texts.Last())
            Assert.Equal({2}, Shops(1))
            Assert.Equal({1}, Shops(2))
            Assert.Equal({1}, Shops(3))
            Assert.Equal(0L, LockCount())
            Assert.Equal(2, Ctl(Of DataGridView)(f, "dgv_ListUpClient").RowCount)
        Finally
            ' The extra table is dropped even when an assertion fails.
            Exec("DROP TABLE TblZzFail")
        End Try
    End Sub

    ''' <summary>Lists customers 000001 to 000003 and moves them to shop 002 with 更新.</summary>
    Private Function MoveFirstThreeTo002() As frm_Main
        Dim f = OpenMain()
        For Each code In {"1", "2", "3"}
            AddClient(f, code)
        Next
        ' Index 1 is 002; the watcher answers the confirmation with OK.
        Ctl(Of ComboBox)(f, "cmb_ShopSelect").SelectedIndex = 1
        Ctl(Of Button)(f, "Btn_Run").PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub Help_ShowsTheUsage()
        Dim f = OpenMain()
        Ctl(Of Button)(f, "Btn_Advice").PerformClick()
        ' The help button shows exactly one box holding the usage text.
        Assert.StartsWith("◆はじめに・・・", Texts.Single())
        Assert.Contains("一度に移動できるのは100件までです。", Texts.Single())
    End Sub

    <Fact>
    Public Sub End_CancelKeepsTheWindowAndOkClosesIt()
        Dim f = OpenMain()
        ' The first exit prompt gets Cancel and the form stays; the F12 prompt gets the default
        ' OK, and the form closes and is disposed.
        Answers.Enqueue(DialogResult.Cancel)
        Ctl(Of Button)(f, "btn_End").PerformClick()
        Assert.False(f.IsDisposed)
        Raise(f, "OnKeyDown", New KeyEventArgs(Keys.F12))
        Assert.True(f.IsDisposed)
        Assert.Equal({"ツールを終了します。よろしいですか？", "ツールを終了します。よろしいですか？"}, Texts)
    End Sub

    <Fact>
    Public Sub SharedDataLayer_BackUpManagementAndNumberSequence()
        Dim s As String = Nothing
        ' These shared functions fill s from the database; the expected values are the rows seeded
        ' by schema.sql.
        Assert.True(GF_BackUpDrive_Value(s))
        Assert.Equal("D:\Backup", s)
        Assert.True(GF_BackUpSedai_Value(s))
        Assert.Equal("3", s)
        Assert.True(GF_ManegementYM_Value(s))
        Assert.Equal("202409", s)

        Dim db As New clsDB
        Assert.True(db.GF_DBOpen())
        db.GS_SetTransaction()
        ' Within one transaction TblClient yields 6 and a table with no sequence row yields 1;
        ' NowID then reports 7, and after saving 20 it reports 21, one past the stored value.
        Assert.Equal(6, db.GF_TranGetMstID("TblClient", db))
        Assert.Equal(1, db.GF_TranGetMstID("TblNew", db))
        Assert.Equal(7, db.GF_TranGetMstID_NowID("TblClient", db))
        db.GF_TranGetMstID_Save("TblClient", db, 20)
        Assert.Equal(21, db.GF_TranGetMstID_NowID("TblClient", db))
        db.GS_TransactionCommit()
        db.GS_DBClose()
        ' Read through the test's own connection after the commit, showing that the saved 20 was
        ' committed.
        Assert.Equal(20, CInt(Scalar("SELECT IDCount FROM MstNumberManagement WHERE TableName = ?", "TblClient")))
        Assert.Empty(Texts)
    End Sub
End Class
