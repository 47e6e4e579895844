' Moves selected customers from their current shop to another shop by rewriting the shop ID in
' every table keyed by customer. On load the form reads the login name to build database
' credentials, tests the SQL Server connection, shows shop information and fills the destination
' combo, and any failure closes the tool. The user adds customers by code into a grid, up to 100,
' ticks or unticks rows, picks a destination and runs with the button or F9. PS_Action walks the
' ticked rows top-down, locking each customer, updating all discovered tables in one transaction
' and unlocking, and stops at the first failure after dropping the rows already handled. P_intCnt
' tracks the grid's row count throughout.
Imports ShopChange_Tool.Mod_Common
Imports ShopChange_Tool.Mod_Value

Public Class frm_Main
    Private Const CELL_SETNAME_INX As Integer = 0
    Private Const CELL_SURU_INX As Integer = 5
    Private Const CELL_SHINAI_INX As Integer = 6
    ''' <summary>
    ''' LF is a full CRLF pair and separates the lines of each UPDATE statement built in
    ''' PF_UpdateShopID.
    ''' </summary>
    Private Const LF As String = vbCrLf


    ''' <summary>
    ''' PS_End sets Conn_EXIT and PF_Connect sets Conn_OK on P_intReturnResult.
    ''' </summary>
    Public Enum enu_Result As Integer
        Conn_OK = 0
        Conn_EXIT = 1
    End Enum

    Private P_intReturnResult As Integer
    ''' <summary>
    ''' P_blnConnectFlg becomes True only at the end of a fully successful load, and gates the F9
    ''' shortcut so a run cannot start before the connection and destination list are ready.
    ''' </summary>
    Private P_blnConnectFlg As Boolean = False
    ''' <summary>
    ''' P_intCnt counts the rows added to the grid and is used as the index of the row just added,
    ''' so it must stay equal to the grid's row count; PS_Action resyncs it after a stopped run and
    ''' zeroes it after a complete one.
    ''' </summary>
    Private P_intCnt As Integer = 0

    Private Sub PS_frm_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The steps run in order and each needs the one before: credentials before the connection
        ' test, the connection before the shop queries. Btn_Run is enabled only after every step
        ' succeeds.
        Call PS_ControlSetInfo()
        P_blnConnectFlg = False
        ' ユーザー名とパスワードの作成に使う、LoginNameの取得
        If Not PF_LoginNameGet() Then
            Call GS_OkOnlyCriticalMSG("StartLogin.iniの設定を読み込めませんでした。" & vbCrLf & "ツールを終了します。")
            Call PS_End()
            Exit Sub
        End If

        '接続と共通情報のセット
        If Not PF_Connect() Then
            Call GS_OkOnlyCriticalMSG("SQLServerに接続できませんでした。" & vbCrLf & "ツールを終了します。")
            Call PS_End()
            Exit Sub
        End If
        Call PS_ShopItem_Set()

        ' 移動先店舗の一覧を取得
        If Not PF_Cmbbox_ShopDataSet() Then
            Call GS_OkOnlyCriticalMSG("店舗マスタの情報が取得できませんでした。" & vbCrLf & "ツールを終了します。")
            Call PS_End()
            Exit Sub
        End If
        P_blnConnectFlg = True
        Me.Btn_Run.Enabled = True
        Me.ActiveControl = Me.txt_ClientCD
    End Sub

    'フォーム上の情報のセット
    Private Sub PS_ControlSetInfo()
        ' This is also called at the end of a complete PS_Action run to reset the title, customer
        ' count, input box and progress counters for the next batch.
        Me.Text = "店舗移動ツール[20240910]"  'パージョン

        Me.lbl_ClientCnt.Text = "0件"
        Me.txt_ClientCD.Text = ""

        '更新件数表示クリア
        Me.lbl_CntUp.Text = "0"
        Me.lbl_MaxCnt.Text = "0"
    End Sub

    ' 設定ファイルからLoginNameを読む
    Private Function PF_LoginNameGet() As Boolean
        ' The user name is the login name itself and the password is the login name followed by
        ' the SET_PASS constant; both are stored in shared globals.
        Dim strLoginName As String = ""

        ' LoginNameを読み込む
        If Not GF_LoginRedaer(strLoginName) Then Return False

        ' LoginNameからユーザー名とパスワードを作成
        gstr_UserName = strLoginName
        gstr_Pass = strLoginName & SET_PASS

        Return True
    End Function

    '接続と共通情報の取得
    Private Function PF_Connect() As Boolean
        ' The connection is opened and closed at once only to prove it works; every later query
        ' opens its own clsDB connection.
        Dim cls_Db As New clsDB
        gbln_DataSourse = False
        '接続情報
        If cls_Db.GF_DBOpen = False Then Return False
        cls_Db.GS_DBClose()
        '接続確認
        P_intReturnResult = enu_Result.Conn_OK
        Return True
    End Function


    ' 店舗名・バージョン・更新日のセット
    Private Sub PS_ShopItem_Set()
        ' Each value falls back to "不明" when its getter returns False.
        Dim strVersion As String = ""
        Dim strUpdate As String = ""
        Dim strShopName As String = ""
        '店舗名
        If GF_ShopName_Value(strShopName) Then gstr_ShopName = strShopName Else gstr_ShopName = "不明"
        'Version
        If GF_Version_Value(strVersion) Then
            gstr_Version = strVersion
            ' Dots are stripped from the version, so "1.2.3" becomes "123"; when the getter fails,
            ' gstr_ReplaceVersion keeps whatever value it already had.
            gstr_ReplaceVersion = Replace(strVersion, ".", "")
        Else
            gstr_Version = "不明"
        End If
        'Update
        If GF_Update_Value(strUpdate) Then gstr_Update = strUpdate Else gstr_Update = "不明"

        Me.lbl_ShopName.Text = "店舗名： " & gstr_ShopName
        Me.lbl_Version.Text = "　Ver： " & gstr_Version 'gstr_Version過去にあったため、比較用に作成
        Me.lbl_Update.Text = "　Update： " & gstr_Update
    End Sub

    ' 移動先店舗の一覧をコンボボックスにセット
    Private Function PF_Cmbbox_ShopDataSet() As Boolean
        Dim cls_DB As clsDB = Nothing
        Dim cls_wDB As clsDB = Nothing
        Dim odRD_Reader As Odbc.OdbcDataReader = Nothing
        Dim StrSQL As String = ""
        Dim intCnt As Integer

        Dim intShopID As Integer
        Dim strOutData As String = ""

        cls_DB = New clsDB
        cls_wDB = New clsDB


        ' Lists undeleted shops of the current gintHanbaitenId ordered by shop code; an empty
        ' result counts as failure, which closes the tool at load.
        intCnt = 0
        StrSQL = ""
        StrSQL = StrSQL & "SELECT "
        StrSQL = StrSQL & "MstShop.Shop_ID, MstShop.Shop_CD, MstShop.Shop_Name "
        StrSQL = StrSQL & "FROM MstShop  "
        StrSQL = StrSQL & "WHERE "
        StrSQL = StrSQL & "MstShop.DEL_FLG = 0 AND "
        StrSQL = StrSQL & "MstShop.HanbaitenID = " & gintHanbaitenId & " "
        StrSQL = StrSQL & "ORDER BY MstShop.Shop_CD"

        Try

            ' 接続
            If cls_DB.GF_DBOpen = False Then Return False

            ' SQL実行
            If cls_DB.GF_DBReader(StrSQL, odRD_Reader) = False Then
                cls_DB.GS_DBClose()
                Return False
            End If

            ' データ取得
            If odRD_Reader.HasRows = False Then
                cls_DB.GS_DRClose(odRD_Reader)
                cls_DB.GS_DBClose()
                Return False
            End If

            Do While odRD_Reader.Read
                intShopID = odRD_Reader("Shop_ID")
                strOutData = ""
                ' Each item shows "code|name", so shop code 003 named Main appears as "003|Main";
                ' the shop ID is stored with it in the MyList item, and PS_Action reads the
                ' destination back through ItemData.
                strOutData += odRD_Reader("Shop_CD")
                strOutData += "|"
                strOutData += odRD_Reader("Shop_Name")

                Call Me.cmb_ShopSelect.Items.Add(New MyList(strOutData, intShopID, ""))

            Loop
        Catch exp As Exception
            Call GS_OkOnlyCriticalMSG("エラー番号 " & Err.Number & ":" & Err.Description)
            Err.Clear()
            Return False

        Finally
            ' Finally runs on every exit from the Try, including the early Return statements, so
            ' the reader and connection are closed whichever way the function leaves.
            cls_DB.GS_DRClose(odRD_Reader)
            cls_DB.GS_DBClose()
        End Try

        Return True
    End Function

    '顧客コードのテキストボックス KeyScross
    Private Sub PS_txt_ClientCD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_ClientCD.KeyPress
        ' Enter moves focus to the add button, and because Enter is neither a digit nor backspace
        ' the check below also swallows it. Typed input is limited to 0-9 and backspace, and
        ' PF_Check_txtClientCD still parses the text before use.
        If e.KeyChar = Chr(Keys.Enter) Then
            Call Me.btn_ClientSet.Focus()
        End If

        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack Then
            e.Handled = True
        End If
    End Sub

    Private Sub PS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F9
                ' F9 does nothing until load has finished successfully; F12 goes through the same
                ' confirmation as the end button.
                If Not P_blnConnectFlg Then Exit Sub
                Call PS_Action()
            Case Keys.F12
                Call PS_End(True)
        End Select
    End Sub


    Private Sub PS_btn_Advice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Advice.Click
        Call GS_OkOnlyInfoMSG("◆はじめに・・・" & vbCrLf _
                        & "　◎他に宅配ソフトが利用できるパソコンがある場合、" & vbCrLf _
                        & "　　そのパソコンは利用を中止してください。" & vbCrLf _
                        & "　◎一度に移動できるのは100件までです。" & vbCrLf _
                        & vbCrLf _
                        & "◆移動した顧客について・・・" & vbCrLf _
                        & "　過去のデータも含んで移動先の店舗に変更されます。" & vbCrLf _
                        & "　これまでのデータは移動先の店舗で集計されるため" & vbCrLf _
                        & "　ご注意ください。" & vbCrLf _
                        & vbCrLf _
                        & "◆利用方法について・・・" & vbCrLf _
                        & "　①移動する顧客の顧客コードを入力・追加してください。" & vbCrLf _
                        & "　②追加後、移動しない顧客は左端のチェックを外してください。" & vbCrLf _
                        & "　③移動先店舗を選んでください。" & vbCrLf _
                        & "　④間違いが無いか確認した上で更新ボタンを押してください。" & vbCrLf _
                        & "　⑤宅配ソフトで移動先店舗のコースへ組替えてください。" & vbCrLf _
                        & vbCrLf _
                        & "◆エラーが発生した場合・・・" & vbCrLf _
                        & "　発生前までの顧客は処理が完了しています。" & vbCrLf _
                        & "　原因の顧客は復元され、以降は動作を停止します。" & vbCrLf _
                        & "　もう一度、原因の顧客以降を動かせるかお試しください。")
    End Sub

    '実行ボタン
    Private Sub PS_btn_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Run.Click
        Call PS_Action()
    End Sub

    '終了ボタン
    Private Sub PS_btn_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_End.Click
        Call PS_End(True)
    End Sub

    Private Sub PS_DgvKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgv_ListUpClient.KeyPress
        ' Space toggles the current row the same way a mouse click does.
        If e.KeyChar = " "c Then Call PS_DgvControl()
    End Sub

    Private Sub PS_DgvMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgv_ListUpClient.CellMouseClick
        ' RowIndex -1 is the column header, which has no row to toggle.
        If e.RowIndex = -1 Then Exit Sub
        Call PS_DgvControl()
    End Sub
    ''' <summary>
    ''' This toggles the tick on the current row and colours every cell of it: pink when unticked,
    ''' green when ticked. New rows start ticked but uncoloured. An empty list has no current row.
    ''' </summary>
    Private Sub PS_DgvControl()
        Dim intRowInx As Integer = 0
        Dim intColInx As Integer = 0
        Dim intRowCnt As Integer = 0

        If Me.dgv_ListUpClient.CurrentCell Is Nothing Then Exit Sub
        intRowInx = Me.dgv_ListUpClient.CurrentCell.RowIndex
        intColInx = Me.dgv_ListUpClient.CurrentCell.ColumnIndex
        intRowCnt = 0
        If Me.dgv_ListUpClient.Rows(intRowInx).Cells("col_OkFlg").Value = True Then
            Me.dgv_ListUpClient.Rows(intRowInx).Cells("col_OkFlg").Value = False
            For intRowCnt = 0 To Me.dgv_ListUpClient.ColumnCount - 1
                Me.dgv_ListUpClient.Rows(intRowInx).Cells(intRowCnt).Style.BackColor = Color.LightPink
            Next
        Else
            Me.dgv_ListUpClient.Rows(intRowInx).Cells("col_OkFlg").Value = True
            For intRowCnt = 0 To Me.dgv_ListUpClient.ColumnCount - 1
                Me.dgv_ListUpClient.Rows(intRowInx).Cells(intRowCnt).Style.BackColor = Color.LightGreen
            Next
        End If
        ' Refresh repaints at once so the colour change is visible before the next event.
        Me.Refresh()

    End Sub
    '顧客セットボタン
    Private Sub PS_btn_ClientSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ClientSet.Click
        Dim strClientCD As String = ""
        ' The code is validated as a number, looked up, then added; each failure clears the box
        ' and returns focus for the next try.
        If Not PF_Check_txtClientCD() Then
            Call GS_OkOnlyInfoMSG("入力された顧客コードが不正です。")
            Me.txt_ClientCD.Text = ""
            Me.txt_ClientCD.Focus()
            Exit Sub
        End If

        ' The code is padded to six digits, so typed "42" becomes "000042" and is searched as that
        ' string; values longer than six digits keep all their digits.
        strClientCD = Format(CInt(Me.txt_ClientCD.Text), "000000")
        If Not PF_SelectClient(strClientCD) Then
            Call GS_OkOnlyInfoMSG("入力された顧客コードは存在しません。")
            Me.txt_ClientCD.Text = ""
            Me.txt_ClientCD.Focus()
            Exit Sub
        End If

        ' The count label is refreshed after every successful lookup, including an already listed
        ' code; at 100 rows input is disabled until PS_Action re-enables it.
        Me.lbl_ClientCnt.Text = CStr(P_intCnt) & "件"
        If P_intCnt >= 100 Then
            Call GS_OkOnlyInfoMSG("処理可能上限に達しました。" & vbCrLf & "これ以上、顧客の追加はできません。")
            Me.txt_ClientCD.Enabled = False
            Me.btn_ClientSet.Enabled = False
        End If
        ' Scrolls so the newest row, at the bottom, is visible.
        Me.dgv_ListUpClient.FirstDisplayedScrollingRowIndex = Me.dgv_ListUpClient.Rows.Count - 1
        Me.txt_ClientCD.Text = ""
        Me.txt_ClientCD.Focus()
    End Sub

    Private Function PF_Check_txtClientCD() As Boolean
        Dim strClientCD As String = ""
        Try
            ' CInt throws on empty text, non-digits or values beyond the Integer range, and any
            ' such exception becomes False; the formatted result itself is discarded.
            strClientCD = Format(CInt(Me.txt_ClientCD.Text), "000000")
        Catch exp As Exception
            '数値ではないものが入力された場合はFalse
            Return False
        Finally

        End Try
        Return True

    End Function

    Private Function PF_SelectClient(ByVal in_strClientCD As String) As Boolean
        Dim StrSQL As String = ""
        Dim cls_DB As New clsDB
        Dim odRD_Reader As Odbc.OdbcDataReader = Nothing
        Dim intRowCnt As Integer = 0
        Dim intSetRow As Integer = 0

        ' Finds undeleted customers with this code whose shop is also undeleted, returning shop
        ' code, name and ID with the customer details; no match returns False and the caller
        ' reports the code as missing.
        StrSQL = ""
        StrSQL &= "SELECT "
        StrSQL &= "MstShop.Shop_CD, "
        StrSQL &= "MstShop.Shop_Name, "
        StrSQL &= "TblClient.ShopID, "
        StrSQL &= "TblClient.ClientID, "
        StrSQL &= "TblClient.ClientCD, "
        StrSQL &= "TblClient.ClientName "
        StrSQL &= "FROM TblClient "
        StrSQL &= "INNER JOIN MstShop ON "
        StrSQL &= "TblClient.ShopID = MstShop.Shop_ID "
        StrSQL &= "WHERE "
        StrSQL &= "TblClient.ClientCD = '" & Replace(in_strClientCD, "'", "''") & "' AND "
        StrSQL &= "TblClient.DEL_FLG = 0 AND "
        StrSQL &= "MstShop.DEL_FLG = 0"

        Try

            ' 接続
            If cls_DB.GF_DBOpen = False Then Return False

            ' SQL実行
            If cls_DB.GF_DBReader(StrSQL, odRD_Reader) = False Then
                cls_DB.GS_DBClose()
                Return False
            End If

            'データチェック
            If Not odRD_Reader.HasRows Then
                cls_DB.GS_DRClose(odRD_Reader)
                cls_DB.GS_DBClose()
                Return False
            End If

            'DGVの入力済み一覧で被りが無いかチェック
            For intRowCnt = 0 To Me.dgv_ListUpClient.RowCount - 1
                If Me.dgv_ListUpClient.Rows(intRowCnt).Cells("col_ClientID").Value = odRD_Reader("ClientID") Then
                    Call GS_OkOnlyInfoMSG("顧客コード[" & odRD_Reader("ClientCD") & "]は入力済みです。")
                    Return True
                End If
            Next

            ' Every matching row is appended; Rows.Add places it at index P_intCnt, which holds
            ' only because P_intCnt equals the row count, and the counter then advances.
            Do While odRD_Reader.Read
                '該当した顧客コードを入力済み一覧に追加
                Me.dgv_ListUpClient.Rows.Add()
                With dgv_ListUpClient.Rows(P_intCnt)
                    .Cells("col_OKFlg").Value = True
                    .Cells("col_ShopCD").Value = odRD_Reader("Shop_CD")
                    .Cells("col_ShopName").Value = odRD_Reader("Shop_Name")
                    .Cells("col_ShopID").Value = odRD_Reader("ShopID")
                    .Cells("col_ClientID").Value = odRD_Reader("ClientID")
                    .Cells("col_ClientCD").Value = odRD_Reader("ClientCD")
                    .Cells("col_ClientName").Value = odRD_Reader("ClientName")
                End With
                P_intCnt += 1
            Loop


        Catch exp As Exception
            Call GS_OkOnlyCriticalMSG("エラー番号 " & Err.Number & ":" & Err.Description)
            Err.Clear()
            Return False

        Finally
            cls_DB.GS_DRClose(odRD_Reader)
            cls_DB.GS_DBClose()
        End Try
        Return True
    End Function
    Private Sub PS_Action()
        Dim blnUpDateFrag As Boolean = False
        Dim intRowCnt As Integer = 0
        Dim intColCnt As Integer = 0
        Dim intItemCnt As Integer = 0
        Dim intParaShopID As Integer = 0
        Dim intClientID As Integer = 0
        Dim intBeforeShopID As Integer = 0

        Dim intTrueCnt As Integer = 0
        Dim strTable() As String = Nothing
        Dim strField() As String = Nothing
        Dim objShopItem As MyList = Nothing

        ' Both arrays start with one slot; PF_TableAndFeild_Get resizes them.
        ReDim strTable(0)
        ReDim strField(0)

        '更新チェックリストにチェックが入っているか
        If Not PF_Check_DgvListUpClient(intTrueCnt) Then
            Call GS_OkOnlyInfoMSG("更新を行う顧客がいません。")
            Exit Sub
        End If

        'コンボボックスに店舗が選択されているか
        If Not PF_Check_CmbShopSelect() Then
            Call GS_OkOnlyInfoMSG("移動先店舗が選択されていません。")
            Exit Sub
        End If

        '問い合わせメッセージ
        If GS_OkCancelInfoMSG("チェックボックスに印のある顧客を、上から順に店舗移動します。" & vbCrLf & _
            "実行しますか。" & vbCrLf & vbCrLf & "　　　対象者：" & intTrueCnt & "名" & vbCrLf & "移動する店舗：" & cmb_ShopSelect.Text) = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        'MAX件数をセット
        lbl_MaxCnt.Text = CStr(intTrueCnt)
        '処理中に更新できないようにする
        txt_ClientCD.Enabled = False
        btn_ClientSet.Enabled = False
        cmb_ShopSelect.Enabled = False
        Btn_Run.Enabled = False
        btn_End.Enabled = False

        'コンボボックスより移動先ShopIDゲット
        objShopItem = cmb_ShopSelect.Items.Item(cmb_ShopSelect.SelectedIndex)
        intParaShopID = objShopItem.ItemData
        ' The table list is fetched once per run and reused for every customer; intItemCnt is the
        ' last valid index into both arrays, not their length.
        If Not PF_TableAndFeild_Get(intItemCnt, strTable, strField) Then
            Call GS_OkOnlyCriticalMSG("対象テーブル・対象フィールドの取得に失敗しました。")
            blnUpDateFrag = False
        End If

        '更新開始
        For intRowCnt = 0 To Me.dgv_ListUpClient.RowCount - 1
            'チェックが外れている場合
            If Me.dgv_ListUpClient.Rows(intRowCnt).Cells("col_OKFlg").Value = False Then Continue For
            '更新前ShopID,自ClientIDの取得
            intBeforeShopID = Me.dgv_ListUpClient.Rows(intRowCnt).Cells("col_ShopID").Value
            intClientID = Me.dgv_ListUpClient.Rows(intRowCnt).Cells("col_ClientID").Value

            ' gstrPCName holds the machine name plus a suffix, cut to 50 Shift_JIS bytes, only
            ' while the lock call runs, and goes back to the tool name afterwards.
            gstrPCName = CutStrByteLen(My.Computer.Name & "（店舗間移動ツール利用中）", 50)
            'ロック
            If Not Lock(intBeforeShopID, intClientID) Then
                gstrPCName = "ShopChange_Tool"
                ' On a lock conflict every row above the current one is dropped by removing row 0
                ' intRowCnt times; stopping at row 3 removes rows 0 to 2, so the blocked customer
                ' becomes the first row. Counters and P_intCnt are then resynced to the rows left.
                For intColCnt = 0 To intRowCnt - 1
                    Me.dgv_ListUpClient.Rows.Remove(Me.dgv_ListUpClient.Rows(0))

                Next
                '更新件数表示クリア
                Me.lbl_ClientCnt.Text = CStr(Me.dgv_ListUpClient.RowCount) & "件"
                Me.txt_ClientCD.Text = ""
                Me.lbl_CntUp.Text = "0"
                Me.lbl_MaxCnt.Text = "0"
                P_intCnt = Me.dgv_ListUpClient.RowCount
                '更新不可解除
                Me.txt_ClientCD.Enabled = True
                Me.btn_ClientSet.Enabled = True
                Me.cmb_ShopSelect.Enabled = True
                Me.Btn_Run.Enabled = True
                Me.btn_End.Enabled = True

                Exit Sub
            End If
            gstrPCName = "ShopChange_Tool"
            ' All tables are updated for this customer in one transaction, and PF_UpdateShopID
            ' rolls back its statements when one of them fails.
            If PF_UpdateShopID(intParaShopID, intClientID, intItemCnt, strTable, strField) = False Then
                'エラーメッセージ
                Call GS_OkOnlyCriticalMSG("エラーにより更新処理が不完全に終わりました。" & vbCrLf & _
                                          "この画面のまま、株式会社さくらヴァンまで連絡をお願い致します。" & vbCrLf & _
                                          "顧客コード【 " & Me.dgv_ListUpClient.Rows(intRowCnt).Cells("col_ClientCD").Value & _
                                          " 】のデータを元に戻しました。")
                blnUpDateFrag = False
                '正常に更新できている分を削除
                For intColCnt = 0 To intRowCnt - 1
                    Me.dgv_ListUpClient.Rows.Remove(Me.dgv_ListUpClient.Rows(0))

                Next
                '更新件数表示クリア
                Me.lbl_ClientCnt.Text = CStr(Me.dgv_ListUpClient.RowCount) & "件"
                Me.txt_ClientCD.Text = ""
                Me.lbl_CntUp.Text = "0"
                Me.lbl_MaxCnt.Text = "0"
                P_intCnt = Me.dgv_ListUpClient.RowCount
                '更新不可解除
                Me.txt_ClientCD.Enabled = True
                Me.btn_ClientSet.Enabled = True
                Me.cmb_ShopSelect.Enabled = True
                Me.Btn_Run.Enabled = True
                Me.btn_End.Enabled = True

                'ロック解除
                Call UnLock(intBeforeShopID, intClientID)

                Exit Sub
            Else
                blnUpDateFrag = True
            End If

            'UP済み件数表示用処理
            Me.lbl_CntUp.Text = CStr(CInt(Me.lbl_CntUp.Text) + 1)
            Me.Refresh()

            'ロック解除
            Call UnLock(intParaShopID, intClientID)
        Next
        '更新完了ログを出すか否か
        If blnUpDateFrag Then
            Call GS_OkOnlyInfoMSG("更新が完了しました。")
        End If
        '更新不可解除
        Call PS_ControlSetInfo()
        P_intCnt = 0
        Me.dgv_ListUpClient.RowCount = 0
        Me.txt_ClientCD.Enabled = True
        Me.btn_ClientSet.Enabled = True
        Me.cmb_ShopSelect.Enabled = True
        Me.Btn_Run.Enabled = True
        Me.btn_End.Enabled = True

    End Sub

    Private Function PF_Check_DgvListUpClient(ByRef out_intTrueCnt As Integer) As Boolean
        Dim intRowCnt As Integer = 0
        Dim intTrueCnt As Integer = 0

        ' Counts ticked rows; an empty grid or no ticks returns False and leaves out_intTrueCnt
        ' untouched.
        If P_intCnt = 0 Then Return False

        For intRowCnt = 0 To Me.dgv_ListUpClient.RowCount - 1
            If Me.dgv_ListUpClient.Rows(intRowCnt).Cells("col_OKFlg").Value = True Then
                intTrueCnt = intTrueCnt + 1
            End If
        Next
        If intTrueCnt = 0 Then Return False

        out_intTrueCnt = intTrueCnt
        Return True

    End Function
    Private Function PF_Check_CmbShopSelect() As Boolean

        ' An empty combo text is taken as no destination chosen; PS_Action reads the selected
        ' index only after this passes.
        If Me.cmb_ShopSelect.Text = "" Then
            Return False
        Else
            Return True
        End If

    End Function
    Private Function PF_UpdateShopID(ByVal in_intShopID As Integer, ByVal in_intClientID As Integer, ByVal in_intItemCnt As Integer, _
                                     ByVal in_strTableName As String(), ByVal in_strFieldName As String()) As Boolean
        Dim strSQL As String = ""
        Dim cls_DB As New clsDB
        Dim cls_wDB As New clsDB
        Dim odRD_Reader As Odbc.OdbcDataReader = Nothing
        Dim intColCnt As Integer = 0
        Dim intCnt As Integer = 0
        Dim blnIsCommit As Boolean = False

        ' Success is reported only when every statement ran and the transaction was committed; any
        ' failure returns False.
        blnIsCommit = True

        Try

            'DBオープン
            If Not cls_wDB.GF_DBOpen() Then Return False

            'トランザクションの設定
            cls_wDB.GS_SetTransaction()

            ' The bound is inclusive because in_intItemCnt is the last index, so with three tables
            ' it is 2 and indices 0 to 2 run.
            For intColCnt = 0 To in_intItemCnt

                strSQL = ""
                ' Each statement moves one table to the destination for this customer, skipping
                ' rows already holding that value; TblNohin with ShopID, shop 5 and customer 120
                ' gives UPDATE TblNohin SET ShopID = 5 WHERE ClientID = 120 AND ShopID <> 5.
                strSQL &= "UPDATE " & in_strTableName(intColCnt) & LF
                strSQL &= "SET " & in_strFieldName(intColCnt) & " = " & in_intShopID & LF
                strSQL &= "WHERE ClientID = " & in_intClientID & " AND " & in_strFieldName(intColCnt) & " <> " & in_intShopID

                ' SQL実行
                If Not cls_wDB.GF_TranDBExecute(strSQL, False) Then
                    ' The first failing statement rolls back the statements already run for this
                    ' customer, leaving its shop unchanged in those tables.
                    cls_wDB.GS_TransactionRollback()
                    Return False
                End If
            Next
            'DBコミット
            cls_wDB.GS_TransactionCommit()


        Catch exp As Exception
            Call GS_OkOnlyCriticalMSG("エラー番号 " & Err.Number & ":" & Err.Description)
            Err.Clear()

            Return False
        Finally
            ' The connection closes on every exit, including the early returns inside the Try.
            cls_wDB.GS_DBClose()
        End Try

        Return True

    End Function

    Private Function PF_TableAndFeild_Get(ByRef out_intItemCnt As Integer, ByRef out_strTableName() As String, ByRef out_strFieldName() As String) As Boolean
        Dim StrSQL As String = ""
        Dim cls_DB As New clsDB
        Dim odRD_Reader As Odbc.OdbcDataReader = Nothing
        Dim intRowCnt As Integer = 0

        intRowCnt = 0

        '前回の内容をクリア
        ReDim out_strTableName(intRowCnt)
        ReDim out_strFieldName(intRowCnt)

        StrSQL = ""
        ' The query pairs every table whose name starts with Tbl and has a ClientID column with
        ' its ShopID or Shop_ID column, one row per pair, ordered by table name; CntNo is always
        ' 1.
        StrSQL &= "SELECT" & vbCrLf
        StrSQL &= "1 As CntNo,TC.TName,TC.FCName,TS.FSName" & vbCrLf
        StrSQL &= "FROM(" & vbCrLf
        StrSQL &= "SELECT TABLE_NAME As TName,COLUMN_NAME As FCName" & vbCrLf
        StrSQL &= "FROM INFORMATION_SCHEMA.COLUMNS " & vbCrLf
        StrSQL &= "WHERE COLUMN_NAME = 'ClientID' AND TABLE_NAME Like 'Tbl%') As TC" & vbCrLf
        StrSQL &= "INNER JOIN (" & vbCrLf
        StrSQL &= "SELECT TABLE_NAME As TName,COLUMN_NAME As FSName" & vbCrLf
        StrSQL &= "FROM INFORMATION_SCHEMA.COLUMNS " & vbCrLf
        StrSQL &= "WHERE (COLUMN_NAME = 'ShopID' OR COLUMN_NAME = 'Shop_ID') AND TABLE_NAME Like 'Tbl%') As TS ON" & vbCrLf
        StrSQL &= "TC.TName = TS.TName" & vbCrLf
        StrSQL &= "ORDER BY TC.TName" & vbCrLf

        Try

            ' 接続
            If cls_DB.GF_DBOpen = False Then Return False

            ' SQL実行
            If cls_DB.GF_DBReader(StrSQL, odRD_Reader) = False Then
                cls_DB.GS_DBClose()
                Return False
            End If

            'データチェック
            If Not odRD_Reader.HasRows Then
                cls_DB.GS_DRClose(odRD_Reader)
                cls_DB.GS_DBClose()
                Return False
            End If

            Do While odRD_Reader.Read
                ' Each row fills the current slot, then both arrays grow by one, so they always
                ' end with one empty slot; three rows fill indices 0 to 2, leave the arrays four
                ' long and give out_intItemCnt 2.
                out_strTableName(intRowCnt) = odRD_Reader("TName")
                out_strFieldName(intRowCnt) = odRD_Reader("FSName")
                intRowCnt += odRD_Reader("CntNo")
                ReDim Preserve out_strTableName(intRowCnt)
                ReDim Preserve out_strFieldName(intRowCnt)
            Loop


        Catch exp As Exception
            Call GS_OkOnlyCriticalMSG("エラー番号 " & Err.Number & ":" & Err.Description)
            Err.Clear()
            Return False

        Finally
            cls_DB.GS_DRClose(odRD_Reader)
            cls_DB.GS_DBClose()
        End Try
        ' Only the success path reaches here; every failure returns earlier, leaving
        ' out_intItemCnt as the caller passed it.
        out_intItemCnt = intRowCnt - 1
        Return True
    End Function

    Private Sub PS_DB_Get(ByRef out_intItemCnt As Integer, ByRef out_strTabel As String, ByRef out_strField As String, ByRef out_blnRun As Boolean)
        Dim blnRun As Boolean = False
        Dim intReturn As Integer = 0
        Dim strTable As String = ""
        Dim strField As String = ""

        blnRun = False
        ' Maps an index from 0 to 26 onto a fixed table and shop field pair and sets out_blnRun
        ' True; any other index yields empty names and False.
        intReturn = out_intItemCnt

        Select Case intReturn
            Case 0
                strTable = "TblActingDelivery"
                strField = "ShopID"
            Case 1
                strTable = "TblClient"
                strField = "ShopID"
            Case 2
                strTable = "TblClientAgreement"
                strField = "ShopID"
            Case 3
                strTable = "TblClientAgreementRireki"
                strField = "ShopID"
            Case 4
                strTable = "TblClientCollectInfoRireki"
                strField = "ShopID"
            Case 5
                strTable = "TblClientCourseRireki"
                strField = "ShopID"
            Case 6
                strTable = "TblClientDelivery"
                strField = "ShopID"
            Case 7
                strTable = "TblClientFamily"
                strField = "ShopID"
            Case 8
                strTable = "TblClientGetPoint"
                strField = "ShopID"
            Case 9
                strTable = "TblClientPointCalc"
                strField = "ShopID"
            Case 10
                strTable = "TblClientPointRireki"
                strField = "ShopID"
            Case 11
                strTable = "TblClientPointSet"
                strField = "ShopID"
            Case 12
                strTable = "TblClientSeikyuInfo"
                strField = "ShopID"
            Case 13
                strTable = "TblClientSupport"
                strField = "ShopID"
            Case 14
                strTable = "TblContract"
                strField = "ShopID"
            Case 15
                strTable = "TblContractRireki"
                strField = "ShopID"
            Case 16
                strTable = "TblClientMemo"
                strField = "ShopID"
            Case 17
                strTable = "TblMisyukin"
                strField = "Shop_ID"
            Case 18
                strTable = "TblNohin"
                strField = "ShopID"
            Case 19
                strTable = "TblNyukin"
                strField = "Shop_ID"
            Case 20
                strTable = "TblPoint"
                strField = "ShopID"
            Case 21
                strTable = "TblSeikyu"
                strField = "ShopID"
            Case 22
                strTable = "TblSeikyu_Gassan"
                strField = "Shop_ID "
            Case 23
                strTable = "TblSeikyu_KozaCreate"
                strField = "ShopID"
            Case 24
                strTable = "TblSime"
                strField = "ShopID"
            Case 25
                strTable = "TblSimeRireki"
                strField = "ShopID"
            Case 26
                strTable = "TblSpotRireki"
                strField = "ShopID"
            Case Else
                strTable = ""
                strField = ""
                out_strTabel = strTable
                out_strField = strField
                blnRun = False
                out_blnRun = blnRun
                Exit Sub

        End Select
        ' The index is written back unchanged along with the chosen names.
        out_intItemCnt = intReturn
        out_strTabel = strTable
        out_strField = strField
        blnRun = True
        out_blnRun = blnRun
    End Sub

    '終了ボタンサブ
    Private Sub PS_End(Optional ByVal Msg_On As Boolean = False)
        ' 終了メッセージがONの時
        If Msg_On Then
            ' NGが選択された時はメッセージを消すだけ
            If GS_OkCancelInfoMSG("ツールを終了します。よろしいですか？") = MsgBoxResult.Cancel Then Exit Sub
        End If
        ' Dispose closes the form. With Msg_On the user can cancel first, while load failures pass
        ' no argument and close without asking.
        P_intReturnResult = enu_Result.Conn_EXIT
        Me.Dispose()
    End Sub
    Private Function Lock(ByVal intShopID As Integer, _
                          ByVal intClientID As Integer _
                          ) As Boolean

        ' Lock answers whether this customer may be processed now, writing a lock record for it
        ' when none is held.
        Dim clsRock As New clsRockInfo

        Dim infRock As clsRockInfo.RockInfo
        With infRock

            .intShopID = intShopID
            .enmProcTypeID = clsRockInfo.ProcType.Daityo
            .intClientID = intClientID
        End With

        'ロック判断
        Dim blnRockFlg As Boolean = False
        ' When SearchRockInfo sets blnRockFlg, Lock returns True at once without writing a new
        ' lock.
        clsRock.SearchRockInfo(infRock, blnRockFlg)

        If blnRockFlg Then Return True

        'ロックしているデータの情報を取得
        Dim infRockRET As New clsRockInfo.RockInfo

        ' Otherwise any existing holder is read; a ClientID of 0 in the result means none was
        ' found, and a lock for this shop, the Daityo process type and the customer is written.
        clsRock.GetRockInfo(infRock, infRockRET)

        '検出された情報がなしならロック作成
        If infRockRET.intClientID = 0 Then
            infRock.intShopID = intShopID
            infRock.enmProcTypeID = clsRockInfo.ProcType.Daityo
            infRock.intClientID = intClientID

            clsRock.SetRockInfo(infRock)
            clsRock = Nothing
            Return True
        End If

        'ロックしている相手情報をメッセージで出力
        GS_OkOnlyInfoMSG("ＰＣ名[ " & infRockRET.strPcName & " ]" & vbLf _
                            & "機能名[" & clsRock.GetProcTypeName(infRockRET.enmProcTypeID) _
                            & "]を修正中です。" & vbLf _
                            & "処理が完了していない顧客のみ表示します。")
        clsRock = Nothing
        Return False

    End Function

    Private Sub UnLock(ByVal intShopID As Integer, _
                       ByVal intClientID As Integer _
                       )

        Dim clsRock As New clsRockInfo
        Dim infRock As clsRockInfo.RockInfo
        With infRock

            .intShopID = intShopID
            .enmProcTypeID = clsRockInfo.ProcType.Daityo
            .intClientID = intClientID

        End With

        ' The same PC name as during Lock is set while the lock is deleted, then restored to the
        ' tool name.
        gstrPCName = CutStrByteLen(My.Computer.Name & "（店舗間移動ツール利用中）", 50)

        clsRock.DelRockInfo(infRock)

        gstrPCName = "ShopChange_Tool"

        clsRock = Nothing

    End Sub

    Private Function CutStrByteLen(ByVal strInput As String, ByVal intLen As Integer) As String

        ' Cuts text to at most intLen Shift_JIS bytes, where Japanese characters mostly take two
        ' bytes; a 60-byte name with intLen 50 is decoded from its first 50 bytes.
        Dim sjis As System.Text.Encoding = _
                    System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim intByteCount As Integer = sjis.GetByteCount(strInput)

        ' A negative length or empty input gives an empty string, and text already within the
        ' limit is returned as it is.
        If intLen < 0 OrElse strInput.Length <= 0 Then
            Return ""
        ElseIf intByteCount <= intLen Then
            Return strInput
        End If

        Dim bytes As Byte() = sjis.GetBytes(strInput)

        Dim strReturn As String = sjis.GetString(bytes, 0, intLen)

        ' When the decoded text ends in a null char or "・", one byte fewer is decoded, dropping
        ' that last character.
        If strReturn.EndsWith(vbNullChar) OrElse _
           strReturn.EndsWith("・") Then
            strReturn = sjis.GetString(bytes, 0, intLen - 1)
        End If

        Return strReturn

    End Function

End Class
