''' <summary>The rules, branches and error paths that the jobs rest on.</summary>
Public Class RuleTests
    Inherits UiTest

    <Fact>
    Public Sub Start_MissingValuesReadFumeiAndNoLoginOrNoLiveShopEndsTheTool()
        ' With MstCommon empty, Load still opens and the version and update labels show 不明.
        Exec("DELETE FROM MstCommon")
        Dim f = OpenMain()
        Assert.Equal("　Ver： 不明", Ctl(Of Label)(f, "lbl_Version").Text)
        Assert.Equal("　Update： 不明", Ctl(Of Label)(f, "lbl_Update").Text)
        ' Disposed here because f is reused by the next case.
        f.Dispose()

        Dim drive = Environment.GetEnvironmentVariable("SHOPCHANGE_DRIVE_C")
        ' Points SHOPCHANGE_DRIVE_C at a new empty temp directory so StartLogin.ini cannot be
        ' read, and clears the login globals.
        Environment.SetEnvironmentVariable("SHOPCHANGE_DRIVE_C", IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName)
        gstr_UserName = ""
        gstr_Pass = ""
        Try
            f = OpenMain()
        Finally
            ' Restored in Finally so the changed setting cannot outlast this case even if OpenMain
            ' throws.
            Environment.SetEnvironmentVariable("SHOPCHANGE_DRIVE_C", drive)
        End Try
        ' Load shows one error box and the form disposes itself.
        Assert.Equal({"StartLogin.iniの設定を読み込めませんでした。" & vbCrLf & "ツールを終了します。"}, Texts)
        Assert.True(f.IsDisposed)

        ' Cleared so the third case checks only its own box.
        Texts.Clear()
        ' Marking every shop deleted leaves no live shop; with the setting restored, login
        ' succeeds and the shop check ends the tool.
        Exec("UPDATE MstShop SET DEL_FLG = 1")
        f = OpenMain()
        Assert.Equal({"店舗マスタの情報が取得できませんでした。" & vbCrLf & "ツールを終了します。"}, Texts)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub ClientCode_KeysAndMessages()
        Dim f = OpenMain()
        Dim txt = Ctl(Of TextBox)(f, "txt_ClientCD")
        Dim key As New KeyPressEventArgs("a"c)
        ' Letters are marked Handled and so rejected, digits pass, and Enter moves focus to the
        ' add button.
        Raise(txt, "OnKeyPress", key)
        Assert.True(key.Handled)
        key = New KeyPressEventArgs("7"c)
        Raise(txt, "OnKeyPress", key)
        Assert.False(key.Handled)
        Raise(txt, "OnKeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
        Assert.Same(Ctl(Of Button)(f, "btn_ClientSet"), f.ActiveControl)

        ' Empty is invalid, 9 and 5 do not exist, 000003 is added without a box, and 3 pads to the
        ' same code and is a duplicate, so four boxes and one row.
        AddClient(f, "")
        AddClient(f, "9")
        AddClient(f, "5")
        AddClient(f, "000003")
        AddClient(f, "3")
        Assert.Equal({"入力された顧客コードが不正です。", "入力された顧客コードは存在しません。", "入力された顧客コードは存在しません。", "顧客コード[000003]は入力済みです。"}, Texts)
        Assert.Equal(1, Ctl(Of DataGridView)(f, "dgv_ListUpClient").RowCount)
        Assert.Equal("1件", Ctl(Of Label)(f, "lbl_ClientCnt").Text)
    End Sub

    <Fact>
    Public Sub ClientCode_HundredRowsDisableInput()
        ' A recursive CTE adds customers 101 to 200 with HanbaitenID 1, ShopID 1 and name x; each
        ' code is the ID left-padded to six digits.
        Exec("INSERT INTO TblClient (ClientID, HanbaitenID, ShopID, ClientCD, ClientName) WITH RECURSIVE n(i) AS (SELECT ? UNION ALL SELECT i + 1 FROM n WHERE i < ?) SELECT i, ?, ?, LPAD(i, 6, '0'), ? FROM n", 101, 200, 1, 1, "x")
        Dim f = OpenMain()
        For code = 101 To 200
            ' One hundred adds fill the grid; the limit box appears once and code input is
            ' disabled at 100 rows.
            AddClient(f, CStr(code))
        Next
        Assert.Equal({"処理可能上限に達しました。" & vbCrLf & "これ以上、顧客の追加はできません。"}, Texts)
        Assert.Equal("100件", Ctl(Of Label)(f, "lbl_ClientCnt").Text)
        Assert.False(Ctl(Of TextBox)(f, "txt_ClientCD").Enabled)
        Assert.False(Ctl(Of Button)(f, "btn_ClientSet").Enabled)
    End Sub

    <Fact>
    Public Sub Move_RefusedWithoutTickOrShopAndOnCancel()
        Dim f = OpenMain()
        Dim run = Ctl(Of Button)(f, "Btn_Run")
        Dim grid = Ctl(Of DataGridView)(f, "dgv_ListUpClient")
        ' Refusals in turn: empty grid, the only row unticked, ticked again but no shop chosen,
        ' then a shop chosen but the confirmation cancelled; that confirmation is the fourth box,
        ' and nothing moves.
        run.PerformClick()
        AddClient(f, "1")
        ClickRow(grid, 0)
        run.PerformClick()
        ClickRow(grid, 0)
        run.PerformClick()
        Ctl(Of ComboBox)(f, "cmb_ShopSelect").SelectedIndex = 1
        Answers.Enqueue(DialogResult.Cancel)
        run.PerformClick()
        Assert.Equal({"更新を行う顧客がいません。", "更新を行う顧客がいません。", "移動先店舗が選択されていません。"}, Texts.Take(3))
        Assert.Equal(4, Texts.Count)
        Assert.Equal({1}, Shops(1))
        Assert.Equal(1, grid.RowCount)
        Assert.True(run.Enabled)
    End Sub

    <Fact>
    Public Sub RockInfo_OwnLockOtherPcLockAndUnlock()
        Dim rock As New clsRockInfo
        Dim info As New clsRockInfo.RockInfo With {.intShopID = 1, .enmProcTypeID = clsRockInfo.ProcType.Daityo, .intClientID = 1}
        Dim found As Boolean
        Dim held As New clsRockInfo.RockInfo

        gstrPCName = "PC-A"
        ' A second SetRockInfo from the same PC fails while the lock is held; GetRockInfo on one's
        ' own lock returns a holder with client ID 0.
        Assert.True(rock.SetRockInfo(info))
        rock.SearchRockInfo(info, found)
        Assert.True(found)
        Assert.False(rock.SetRockInfo(info))
        Assert.True(rock.GetRockInfo(info, held))
        Assert.Equal(0, held.intClientID)

        ' From another PC the lock is not found by SearchRockInfo, but GetRockInfo names PC-A and
        ' its process.
        gstrPCName = "PC-B"
        rock.SearchRockInfo(info, found)
        Assert.False(found)
        Assert.True(rock.GetRockInfo(info, held))
        Assert.Equal("PC-A", held.strPcName)
        Assert.Equal("台帳編集", rock.GetProcTypeName(held.enmProcTypeID))
        ' Deleting another PC's lock returns True but leaves the row; only PC-A's delete removes
        ' it.
        Assert.True(rock.DelRockInfo(info))
        Assert.Equal(1L, LockCount())

        gstrPCName = "PC-A"
        Assert.True(rock.DelRockInfo(info))
        Assert.Equal(0L, LockCount())
        ' The name for SimebiUpdate depends on KakoSansyoFLG; with it set to 1 the name is 過去参照.
        Exec("UPDATE SysSettingData SET KakoSansyoFLG = ?", 1)
        Assert.Equal("過去参照", rock.GetProcTypeName(clsRockInfo.ProcType.SimebiUpdate))

        Dim map As New clsRockInfo.RockInfo With {.enmProcTypeID = clsRockInfo.ProcType.ZnetMap}
        ' A lock from PC-C on Baihai is not reported while its HanbaitenId is 2, and is reported
        ' once it is 1.
        Exec("INSERT INTO TblRockInfo VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", 2, 9, clsRockInfo.ProcType.Baihai, 0, "", "", 0, 0, "PC-C", "x", "", 0, 0)
        Assert.True(rock.GetRockInfo(map, held))
        Assert.Equal(clsRockInfo.ProcType.None, held.enmProcTypeID)
        Exec("UPDATE TblRockInfo SET HanbaitenId = ?", 1)
        Assert.True(rock.GetRockInfo(map, held))
        Assert.Equal(clsRockInfo.ProcType.Baihai, held.enmProcTypeID)
        Assert.Empty(Texts)
    End Sub

    <Fact>
    Public Sub DB_TransactionRollbackAndCommit()
        ' Rollback restores the sum; the commit adds one per row, so before + 5 means the seeded
        ' TblClient has five rows.
        Const SUM_SQL As String = "SELECT SUM(ShopID) FROM TblClient"
        Dim before = CInt(Scalar(SUM_SQL))
        Dim db As New clsDB
        Assert.True(db.GF_DBOpen())
        db.GS_SetTransaction()
        Assert.True(db.GF_TranDBExecute("UPDATE TblClient SET ShopID = ShopID + 1"))
        db.GS_TransactionRollback()
        Assert.Equal(before, CInt(Scalar(SUM_SQL)))
        db.GS_SetTransaction()
        Assert.True(db.GF_TranDBExecute("UPDATE TblClient SET ShopID = ShopID + 1"))
        db.GS_TransactionCommit()
        db.GS_DBClose()
        Assert.Equal(before + 5, CInt(Scalar(SUM_SQL)))
    End Sub

    <Fact>
    Public Sub Dates_MonthEndAnd9999()
        ' A day past month end falls back to the last day: 2010 and 1900 give 28 February, the
        ' leap years 2004 and 2000 give the 29th, and April 31 gives the 30th.
        Assert.Equal(#2010-02-28#, GF_IntToDate(20100231))
        Assert.Equal(#2004-02-29#, GF_IntToDate(20040230))
        Assert.Equal(#2000-02-29#, GF_IntToDate(20000231))
        Assert.Equal(#1900-02-28#, GF_IntToDate(19000229))
        Assert.Equal(#2010-04-30#, GF_IntToDate(20100431))
        ' Six digits are read as year and month and give the first day; year 9999 gives 9999-12-31
        ' whatever the month and day; five digits give Date.MinValue.
        Assert.Equal(#2010-05-01#, GF_IntToDate(201005))
        Assert.Equal(#9999-12-31#, GF_IntToDate(99990101))
        Assert.Equal(Date.MinValue, GF_IntToDate(12345))
        Assert.Equal(20100531, GF_DateToInt(#2010-05-31#, enuChangeYMD.ChangeYYYYMMDD))
        Assert.Equal(201005, GF_DateToInt(#2010-05-31#, enuChangeYMD.ChangeYYYYMM))
        ' 9999-12-31 becomes all nines in either format.
        Assert.Equal(99999999, GF_DateToInt(#9999-12-31#, enuChangeYMD.ChangeYYYYMMDD))
        Assert.Equal(999999, GF_DateToInt(#9999-12-31#, enuChangeYMD.ChangeYYYYMM))
    End Sub
End Class
