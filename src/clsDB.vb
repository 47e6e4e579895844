''' <summary>
''' Wraps one ODBC connection and runs SQL through it. gbln_DataSourse chooses between an Access DSN
''' and a SQL Server DSN, and the SQL Server one is given gstr_UserName and gstr_Pass. GF_DBOpen
''' must run first to set conn; the reader, execute and adapter methods then build a short-lived
''' command on it, and GS_DBClose releases it. The Tran variants attach p_Transaction, which
''' GS_SetTransaction starts and GS_TransactionCommit or GS_TransactionRollback ends. Most query and
''' transaction methods catch exceptions, show them through GS_OkOnlyCriticalMSG and return False.
''' The GF_TranGetMstID family keeps per-table counters in MstNumberManagement keyed by
''' gint_HanbaitenId.
''' </summary>
Public Class clsDB

    ''' <summary>
    ''' Shared by every command method. GF_DBOpen replaces it and GS_DBClose disposes and clears it,
    ''' so commands built while it is Nothing fail.
    ''' </summary>
    Private conn As System.Data.Odbc.OdbcConnection
    ''' <summary>
    ''' Set by GS_SetTransaction and cleared on commit or rollback. The Tran methods and
    ''' GS_StartTranStoredProcedure attach whatever it holds at the time of the call.
    ''' </summary>
    Private p_Transaction As System.Data.Odbc.OdbcTransaction
    ''' <summary>
    ''' Holds the stored procedure command from GS_StartStoredProcedure or
    ''' GS_StartTranStoredProcedure until GS_EndStoredProcedure; the parameter and run methods
    ''' assume it is set.
    ''' </summary>
    Private p_cmd As System.Data.Odbc.OdbcCommand

    ' 接続方式
    Public Const CS_DATA_SOURCE_ACCESS As String = "DMC For Access"
    ''' <summary>
    ''' Used as DSN names in GF_DBOpen, so ODBC data sources with exactly these names must exist on
    ''' the machine.
    ''' </summary>
    Public Const CS_DATA_SOURCE_SQLSERVER As String = "DMC For SQLServer"

    ' コマンドタイムアウト(秒)
    Private Const SQL_TIMEOUT_COUNT As Integer = 3000

#Region "データベース接続"
    ' ======================================================================================
    ' 機能      : データベース接続
    ' 返り値    : True = 正常, False = エラー
    ' 機能説明  : データベース(SQLServer or Access)への接続を行う
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_DBOpen() As Boolean

        ' Counts failed attempts, so the connection is tried up to three times. Failures at intCnt
        ' 0 and 1 retry; the third failure, at intCnt 2, shows the message and returns False.
        Dim intCnt As Integer = 0

        ' Continue Do in the Catch goes back to the loop test, which is always True. Exit Do after
        ' the Try leaves the loop on success or after the final failure, so the condition never
        ' ends the loop by itself.
        Do

            Try

                ' 返り値
                GF_DBOpen = False

                ' Each attempt builds a new connection object. The SQL Server string carries the
                ' user name and password from the globals, while the Access string names only the
                ' DSN.
                If gbln_DataSourse = True Then
                    ' DataSourceAccess
                    conn = New System.Data.Odbc.OdbcConnection("DSN=" & CS_DATA_SOURCE_ACCESS)
                Else
                    ' DataSourceSQLServer

                    ' Access版と併せるため、ODBC版と同じ処理内容とした
                    conn = New System.Data.Odbc.OdbcConnection("DSN=" & CS_DATA_SOURCE_SQLSERVER & ";UID=" & gstr_UserName & ";PWD=" & gstr_Pass)
                End If

                ' オープン
                conn.Open()

                ' データベース接続 成功
                GF_DBOpen = True


            Catch ex As System.Exception

                ' 再トライ？
                If intCnt < 2 Then
                    ' Err is cleared before the next attempt; no delay is taken between attempts.
                    Err.Clear()
                    intCnt = intCnt + 1
                    Continue Do
                End If

                ' エラーメッセージ
                Call GS_OkOnlyCriticalMSG("ODBC接続にて接続に失敗しました。" & vbCrLf _
                                           & "エラーNo: " & Err.Number & vbCrLf _
                                           & "内容: " & Err.Description)

                ' エラークリア
                Err.Clear()

                ' データベース接続 エラー
                GF_DBOpen = False

            End Try

            Exit Do

        Loop While (True)

    End Function
#End Region

#Region "データベース切断"
    ' ======================================================================================
    ' 機能      : データベース切断
    ' 返り値    : 無し
    ' 機能説明  : データベース(SQLServer or Access)への切断を行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_DBClose()

        ' conn is set to Nothing after disposal, so a second call, or a call before GF_DBOpen,
        ' does nothing.
        Try

            ' クローズ
            If Not conn Is Nothing Then

                ' 開放
                conn.Close()
                conn.Dispose()
                conn = Nothing

            End If

        Catch ex As System.Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("データベースの切断に失敗しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)
        End Try

    End Sub
#End Region

#Region "DBReader取得"
    ' ======================================================================================
    ' 機能      : SQL読み込み用
    ' 返り値    : True = 正常, False = エラー
    ' 機能説明  : SQL読み込み実行後 , SqlDataReader にてデータを返す
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_DBReader(ByVal in_strSQL As String, _
                                ByRef SqlDataReader As System.Data.Odbc.OdbcDataReader, _
                                Optional ByVal behavior As System.Data.CommandBehavior = -1) As Boolean

        ' The command lives only for this call and is disposed in Finally. The reader handed back
        ' through the ByRef argument is the caller's to close with GS_DRClose.
        Dim DBComm As New System.Data.Odbc.OdbcCommand(in_strSQL, conn)

        Try

            ' The reader mode is set here from gbln_DataSourse. The Access source gets
            ' SequentialAccess, under which columns must be read in order; any other source gets
            ' Default.
            If gbln_DataSourse = True Then
                behavior = CommandBehavior.SequentialAccess '大きなブロブ(BLOB)があるときの大量取得に最適
            Else
                behavior = CommandBehavior.Default
            End If

            ' 返り値
            GF_DBReader = False

            ' 接続して実行する
            SqlDataReader = DBComm.ExecuteReader(behavior)

            ' On failure the assignment above never happens, so SqlDataReader keeps whatever it
            ' held before. Callers must test the Boolean result rather than the reader.
            GF_DBReader = True


        Catch ex As System.Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("SQL読み込み構文にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

            ' データ無し
            GF_DBReader = False

        Finally

            ' 開放
            DBComm.Dispose()
            DBComm = Nothing

        End Try

    End Function
#End Region

#Region "DBExecute"
    ' ======================================================================================
    ' 機能      : SQL実行用    (Overload1)
    ' 返り値    : True = 正常, False = エラー
    ' 機能説明  : SQL実行後 , レコードカウントは返さない
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_DBExecute(ByVal in_strSQL As String, _
                                  Optional ByVal blnCheck As Boolean = False) As Boolean

        ' No transaction is attached, so this is for statements run outside GS_SetTransaction;
        ' GF_TranDBExecute is the form for work inside one.
        Dim DBComm As New System.Data.Odbc.OdbcCommand(in_strSQL, conn)

        Try
            ' 返り値
            GF_DBExecute = False

            ' Only when blnCheck is True does the command get the 3000-second limit; otherwise it
            ' keeps the command's default timeout.
            If blnCheck = True Then
                ' タイムアウト設定
                DBComm.CommandTimeout = SQL_TIMEOUT_COUNT
            End If

            ' The affected-row count is discarded; use the ByRef overload when the count is
            ' needed.
            DBComm.ExecuteNonQuery()

            GF_DBExecute = True


        Catch ex As System.Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("SQL実行構文にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

            ' データ無し
            GF_DBExecute = False

        Finally

            ' 開放
            DBComm.Dispose()
            DBComm = Nothing

        End Try

    End Function

    ' ======================================================================================
    ' 機能      : SQL実行用    (Overload2)
    ' 返り値    : True = 正常, False = エラー
    ' 機能説明  : SQL実行後 , レコードカウントを返す
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_DBExecute(ByVal in_strSQL As String, _
                                 ByRef out_intRecCnt As Integer) As Boolean

        ' Unlike the Tran overload this one has no timeout option, so long statements are bound by
        ' the default command timeout.
        Dim DBComm As New System.Data.Odbc.OdbcCommand(in_strSQL, conn)

        ' out_intRecCnt receives ExecuteNonQuery's affected-row count, for example 3 for an UPDATE
        ' matching three rows. On failure it is left as the caller passed it.
        Try
            ' 返り値
            GF_DBExecute = False

            ' 処理実行
            out_intRecCnt = DBComm.ExecuteNonQuery()
            GF_DBExecute = True


        Catch ex As System.Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("SQL実行構文にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

            ' データ無し
            GF_DBExecute = False

        Finally

            ' 開放
            DBComm.Dispose()
            DBComm = Nothing

        End Try

    End Function
#End Region

#Region "DBReader Close"
    ' ======================================================================================
    ' 機能      : SQLリーダークローズ用
    ' 返り値    : なし
    ' 機能説明  : SQLリーダーのクローズを行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_DRClose(ByRef DBReader As System.Data.Odbc.OdbcDataReader)

        Try

            ' DBReader is ByRef, so the caller's variable is cleared here and later calls on the
            ' same variable do nothing; GF_TranGetMstID relies on this when it closes the same
            ' reader more than once.
            If Not (DBReader Is Nothing) Then
                DBReader.Close()
                DBReader = Nothing
            End If

        Catch ex As System.Exception
            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("データリーダクローズにてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

        End Try

    End Sub
#End Region

#Region "接続先のDBパスを取得"
    ' ======================================================================================
    ' 機能      : 接続先のDBパスを取得
    ' 返り値    : 接続先のDBパス
    ' 機能説明  : 作成された接続先のDBパスの取得を行う
    ' 備考      : 
    ' ======================================================================================

    Public Function GF_ODBC_Pass_Setting() As String

        Dim val_Directory As String = ""
        Dim Val_Source As String = ""

        GF_ODBC_Pass_Setting = ""

        ' conn must already be set by GF_DBOpen. The source name is upper-cased by StrConv, so any
        ' casing of ACCESS matches.
        Val_Source = conn.DataSource.ToString()


        If StrConv(Val_Source, VbStrConv.Uppercase) = "ACCESS" Then
            val_Directory = conn.Database.ToString()
        End If

        ' Only the all-lowercase and all-uppercase extensions are recognised; otherwise .mdb is
        ' appended, so a database named sales becomes sales.mdb. For a source other than Access
        ' val_Directory is still empty here, so the result is just .mdb.
        If val_Directory.Contains(".mdb") = False And _
            val_Directory.Contains(".MDB") = False Then
            val_Directory = val_Directory & ".mdb"
        End If

        GF_ODBC_Pass_Setting = val_Directory

    End Function

#End Region

#Region "トランザクションの設定"
    ' ======================================================================================
    ' 機能      : トランザクションの設定を行う
    ' 返り値    : 無し
    ' 機能説明  : トランザクションの設定を行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_SetTransaction()

        Try

            ' ReadCommitted isolation. The transaction lives in p_Transaction until commit or
            ' rollback, and commands join it only when it is attached to them, as the Tran methods
            ' do.
            p_Transaction = conn.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)

        Catch ex As System.Exception
            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("トランザクション設定にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)
        End Try

    End Sub

#End Region

#Region "トランザクションのコミット"
    ' ======================================================================================
    ' 機能      : トランザクションのコミットを行う
    ' 返り値    : 無し
    ' 機能説明  : トランザクションのコミットを行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_TransactionCommit()

        Try
            ' Expects a transaction from GS_SetTransaction. Any exception, including a
            ' NullReferenceException when none is pending, is shown as a message and skips the
            ' Dispose, so p_Transaction keeps its value.
            p_Transaction.Commit()
            p_Transaction.Dispose()
            p_Transaction = Nothing

        Catch ex As System.Exception
            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("トランザクションコミットにてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)
        End Try

    End Sub

#End Region

#Region "トランザクションのロールバック"
    ' ======================================================================================
    ' 機能      : トランザクションのロールバックを行う
    ' 返り値    : 無し
    ' 機能説明  : トランザクションのロールバックを行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_TransactionRollback()

        Try
            ' With nothing pending this returns quietly, so error paths can call it whether or not
            ' a transaction was started.
            If p_Transaction Is Nothing Then
                Exit Sub
            End If
            p_Transaction.Rollback()
            p_Transaction.Dispose()
            p_Transaction = Nothing

        Catch ex As System.Exception
            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("トランザクションロールバックにてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)
        End Try

    End Sub

#End Region

#Region "トランザクションあるDBReader取得"
    ' ======================================================================================
    ' 機能      : SQL読み込み用
    ' 返り値    : True = 正常, False = エラー
    ' 機能説明  : SQL読み込み実行後 , SqlDataReader にてデータを返す
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_TranDBReader(ByVal in_strSQL As String, _
                                    ByRef SqlDataReader As System.Data.Odbc.OdbcDataReader, _
                                    Optional ByVal behavior As System.Data.CommandBehavior = -1, _
                                    Optional ByVal blnCheck As Boolean = False) As Boolean

        ' Works like GF_DBReader, except that the command joins p_Transaction and can take the
        ' long timeout. Reads made inside a transaction go through this so they run on that
        ' transaction.
        Dim DBComm As New System.Data.Odbc.OdbcCommand(in_strSQL, conn)

        Try

            If gbln_DataSourse = True Then
                behavior = CommandBehavior.SequentialAccess '大きなブロブ(BLOB)があるときの大量取得に最適
            Else
                behavior = CommandBehavior.Default
            End If

            ' 返り値
            GF_TranDBReader = False
            ' If no transaction was started this is Nothing and the command runs without one.
            DBComm.Transaction = p_Transaction

            ' GF_TranGetMstID_NowID and GF_TranGetMstID_Save pass True here, so their counter
            ' lookups get the 3000-second limit.
            If blnCheck = True Then
                ' タイムアウト設定
                DBComm.CommandTimeout = SQL_TIMEOUT_COUNT
            End If

            ' 接続して実行する
            SqlDataReader = DBComm.ExecuteReader(behavior)

            GF_TranDBReader = True

        Catch ex As System.Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("SQL読み込み構文にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

            ' データ無し
            GF_TranDBReader = False

        Finally

            ' 開放
            DBComm.Dispose()
            DBComm = Nothing

        End Try

    End Function
#End Region

#Region "トランザクションあるDBExecute"
    ' ======================================================================================
    ' 機能      : SQL実行用    (Overload1)
    ' 返り値    : True = 正常, False = エラー
    ' 機能説明  : SQL実行後 , レコードカウントは返さない
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_TranDBExecute(ByVal in_strSQL As String, _
                                     Optional ByVal blnCheck As Boolean = False) As Boolean

        ' Runs inside p_Transaction, so the change stays pending until GS_TransactionCommit and is
        ' undone by GS_TransactionRollback.
        Dim DBComm As New System.Data.Odbc.OdbcCommand(in_strSQL, conn)

        Try
            ' 返り値
            GF_TranDBExecute = False
            DBComm.Transaction = p_Transaction
            If blnCheck = True Then
                ' タイムアウト設定
                DBComm.CommandTimeout = SQL_TIMEOUT_COUNT
            End If

            DBComm.ExecuteNonQuery()

            GF_TranDBExecute = True


        Catch ex As System.Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("SQL実行構文にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

            ' データ無し
            GF_TranDBExecute = False

        Finally

            ' 開放
            DBComm.Dispose()
            DBComm = Nothing

        End Try

    End Function

    ' ======================================================================================
    ' 機能      : SQL実行用    (Overload2)
    ' 返り値    : True = 正常, False = エラー
    ' 機能説明  : SQL実行後 , レコードカウントを返す
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_TranDBExecute(ByVal in_strSQL As String, _
                                     ByRef out_intRecCnt As Integer, _
                                     Optional ByVal blnCheck As Boolean = False) As Boolean

        ' Combines the transaction, the optional long timeout and the affected-row count. On
        ' failure out_intRecCnt is left unchanged.
        Dim DBComm As New System.Data.Odbc.OdbcCommand(in_strSQL, conn)

        Try
            ' 返り値
            GF_TranDBExecute = False

            DBComm.Transaction = p_Transaction

            If blnCheck = True Then
                ' タイムアウト設定
                DBComm.CommandTimeout = SQL_TIMEOUT_COUNT
            End If

            ' 処理実行
            out_intRecCnt = DBComm.ExecuteNonQuery()
            GF_TranDBExecute = True


        Catch ex As System.Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("SQL実行構文にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

            ' データ無し
            GF_TranDBExecute = False

        Finally

            ' 開放
            DBComm.Dispose()
            DBComm = Nothing

        End Try

    End Function
#End Region

#Region "管理ナンバー取得"
    ' ======================================================================================
    ' 機能      : 管理ナンバーを取得
    ' 返り値    : 管理ナンバー
    ' 機能説明  : 管理ナンバーの取得を行う
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_TranGetMstID(ByVal in_TableName As String, _
                                    ByVal in_clsDB As clsDB) As Integer

        '************************************定数/変数宣言**********************************
        Dim blnIDCheck As Boolean
        ' Issues the next number for in_TableName under gint_HanbaitenId: it reads the counter
        ' row, increments it or creates it at 1, and reads it back. If IDCount is 41, it becomes
        ' 42 and 42 is returned; with no row, a row holding 1 is inserted and 1 is returned. Every
        ' query goes through in_clsDB's transaction, so GS_SetTransaction must have been called on
        ' that instance, and a rollback there undoes the increment.
        Dim drMstNumberManagemen As System.Data.Odbc.OdbcDataReader
        Dim intID As Integer
        Dim strSQL As String

        '**************************************処理開始*************************************

        drMstNumberManagemen = Nothing

        ' 戻り値ID初期化
        GF_TranGetMstID = -1
        ' blnIDCheck records whether the counter row exists, which chooses between UPDATE and
        ' INSERT below.
        blnIDCheck = False

        ' 管理ナンバーを取得
        strSQL = "SELECT IDCount " & _
                    "FROM MstNumberManagement " & _
                    "WHERE TableName = '" & Replace(in_TableName, "'", "''") & "'"
        ' HanbaitenID is appended as a bare number. Above, each quote in the table name is
        ' doubled, so a'b is sent as 'a''b'.
        strSQL = strSQL & _
                    " AND HanbaitenID = " & gint_HanbaitenId

        ' 存在チェック
        If in_clsDB.GF_TranDBReader(strSQL, _
                                    drMstNumberManagemen, _
                                    CommandBehavior.SingleRow) = False Then
            ' Returns -1 when the read fails; GF_TranDBReader has already shown the message.
            Exit Function
        End If

        If drMstNumberManagemen.Read() Then
            ' IIf evaluates both branches. The chosen value, or the string "0" for NULL, is
            ' converted to Integer on assignment. This value only confirms that the row exists,
            ' because the result comes from the MAX query later.
            intID = IIf(IsDBNull(drMstNumberManagemen("IDCount")) = False, _
                drMstNumberManagemen("IDCount"), "0")

            ' データ取得
            blnIDCheck = True

        End If

        ' The reader is closed before the UPDATE or INSERT runs on the same connection.
        in_clsDB.GS_DRClose(drMstNumberManagemen)

        Try

            If blnIDCheck = True Then
                strSQL = "UPDATE MstNumberManagement SET "

                ' The increment is done in SQL from the stored value, not from intID. A NULL
                ' IDCount therefore stays NULL, and the MAX query below then reads it as 0.
                strSQL = strSQL & _
                        "IDCount = " & "IDCount + 1 "

                strSQL = strSQL & _
                         "WHERE TableName = '" & Replace(in_TableName, "'", "''") & "'"
                strSQL = strSQL & _
                         " AND HanbaitenID = " & gint_HanbaitenId
            Else
                strSQL = "INSERT INTO MstNumberManagement "
                strSQL = strSQL & _
                         "(HanbaitenID,TableName,IDCount) "

                ' A new counter starts at 1, which is the number returned by the first call for a
                ' table.
                strSQL = strSQL & _
                       "VALUES (" & gint_HanbaitenId & _
                       ",'" & Replace(in_TableName, "'", "''") & "',1)"
            End If

            ' 追加開始
            If in_clsDB.GF_TranDBExecute(strSQL) = False Then
                ' A failed UPDATE or INSERT returns -1 and leaves the decision to roll back to the
                ' caller.
                Exit Function
            End If

            ' 登録されたナンバーを取得
            strSQL = "SELECT MAX(IDCount) AS MAXCNT "

            strSQL = strSQL & _
                     " FROM MstNumberManagement WHERE TableName = '" & Replace(in_TableName, "'", "''") & "'"
            strSQL = strSQL & _
                     " AND HanbaitenID = " & gint_HanbaitenId

            ' データリーダーにデータをセット
            If in_clsDB.GF_TranDBReader(strSQL, _
                                        drMstNumberManagemen, _
                                        CommandBehavior.SingleRow) = False Then
                Exit Function
            End If

            ' Every returned row is read and the last value wins; a NULL MAX reads as 0.
            Do While drMstNumberManagemen.Read()
                intID = IIf(IsDBNull(drMstNumberManagemen("MAXCNT")) = False, _
                              drMstNumberManagemen("MAXCNT"), "0")
            Loop

            in_clsDB.GS_DRClose(drMstNumberManagemen)

            ' Reached only when the write and the read-back both succeed; any exception leaves the
            ' -1 set at the start.
            GF_TranGetMstID = intID

        Catch ex As Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("GF_TranGetMstID にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

            ' エラークリア
            Err.Clear()

        Finally

            ' クローズ
            in_clsDB.GS_DRClose(drMstNumberManagemen)

        End Try
        '******************************************************************************

    End Function

    Public Function GF_TranGetMstID_NowID(ByVal in_TableName As String, _
                                    ByVal in_clsDB As clsDB) As Integer

        '************************************定数/変数宣言**********************************
        Dim blnIDCheck As Boolean
        ' Returns what the next number would be without writing anything: the stored IDCount plus
        ' 1, or 1 when no row exists, so 41 gives 42. There is no Try block, so an exception from
        ' Read propagates to the caller. GF_TranGetMstID_Save is the matching write.
        Dim drMstNumberManagemen As System.Data.Odbc.OdbcDataReader

        Dim intID As Integer
        Dim strSQL As String

        '**************************************処理開始*************************************

        drMstNumberManagemen = Nothing

        ' 戻り値ID初期化
        GF_TranGetMstID_NowID = -1
        blnIDCheck = False

        ' 管理ナンバーを取得
        strSQL = "SELECT IDCount " & _
                    "FROM MstNumberManagement " & _
                    "WHERE TableName = '" & Replace(in_TableName, "'", "''") & "'"
        strSQL = strSQL & _
                    " AND HanbaitenID = " & gint_HanbaitenId

        ' 存在チェック
        If in_clsDB.GF_TranDBReader(strSQL, _
                                    drMstNumberManagemen, _
                                    CommandBehavior.SingleRow, True) = False Then
            Exit Function
        End If

        If drMstNumberManagemen.Read() Then
            ' A NULL IDCount counts as 0, giving 1.
            intID = CInt(IIf(IsDBNull(drMstNumberManagemen("IDCount")) = False, _
                drMstNumberManagemen("IDCount"), "0")) + 1

        Else
            ' データが無い場合
            ' +1して返す
            intID = 1

        End If

        in_clsDB.GS_DRClose(drMstNumberManagemen)

        GF_TranGetMstID_NowID = intID

    End Function

    ''' <summary>
    ''' Writes intMstID as the counter for in_TableName and the current outlet, updating the
    ''' existing row or inserting one. The value replaces the stored count rather than adding to it,
    ''' so saving a smaller number makes later numbers repeat. Uses the long timeout. Returns
    ''' intMstID once written, -1 on failure.
    ''' </summary>
    Public Function GF_TranGetMstID_Save(ByVal in_TableName As String, _
                                    ByVal in_clsDB As clsDB, _
                                    ByVal intMstID As Integer) As Integer

        '************************************定数/変数宣言**********************************
        Dim blnIDCheck As Boolean
        Dim drMstNumberManagemen As System.Data.Odbc.OdbcDataReader

        Dim intID As Integer
        Dim strSQL As String

        '**************************************処理開始*************************************

        drMstNumberManagemen = Nothing

        ' 戻り値ID初期化
        GF_TranGetMstID_Save = -1
        blnIDCheck = False

        ' 管理ナンバーを取得
        strSQL = "SELECT IDCount " & _
                    "FROM MstNumberManagement " & _
                    "WHERE TableName = '" & Replace(in_TableName, "'", "''") & "'"
        strSQL = strSQL & _
                    " AND HanbaitenID = " & gint_HanbaitenId

        ' 存在チェック
        If in_clsDB.GF_TranDBReader(strSQL, _
                                    drMstNumberManagemen, _
                                    CommandBehavior.SingleRow, True) = False Then
            Exit Function
        End If

        If drMstNumberManagemen.Read() Then
            ' Only the row's existence matters here; the value read takes no part in what is
            ' written.
            intID = IIf(IsDBNull(drMstNumberManagemen("IDCount")) = False, _
                drMstNumberManagemen("IDCount"), "0")

            ' データ取得
            blnIDCheck = True
        End If

        in_clsDB.GS_DRClose(drMstNumberManagemen)

        Try

            If blnIDCheck = True Then
                strSQL = "UPDATE MstNumberManagement SET "

                ' intMstID is written as given. Saving 42 stores 42, and a following
                ' GF_TranGetMstID_NowID returns 43.
                strSQL = strSQL & _
                        "IDCount = " & intMstID & " "

                strSQL = strSQL & _
                         "WHERE TableName = '" & Replace(in_TableName, "'", "''") & "'"
                strSQL = strSQL & _
                         " AND HanbaitenID = " & gint_HanbaitenId
            Else
                strSQL = "INSERT INTO MstNumberManagement "
                strSQL = strSQL & _
                         "(HanbaitenID,TableName,IDCount) "

                strSQL = strSQL & _
                       "VALUES (" & gint_HanbaitenId & _
                       ",'" & Replace(in_TableName, "'", "''") & "'," & _
                       intMstID & ")"
            End If

            ' 追加開始
            If in_clsDB.GF_TranDBExecute(strSQL, True) = False Then
                ' The Boolean overload applies the long timeout; a failed write returns -1.
                Exit Function
            End If

            in_clsDB.GS_DRClose(drMstNumberManagemen)

            GF_TranGetMstID_Save = intMstID

        Catch ex As Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("GF_TranGetMstID_Save にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

            ' エラークリア
            Err.Clear()

        Finally

            ' クローズ
            in_clsDB.GS_DRClose(drMstNumberManagemen)

        End Try
        '******************************************************************************

    End Function

#End Region

    ' ======================================================================================
    ' プロパティー     : Get  DB名
    ' ======================================================================================
    Public ReadOnly Property DBName() As String
        Get
            ' Reads the database name of the current conn, so GF_DBOpen must have set conn or this
            ' throws.
            Return conn.Database
        End Get
    End Property

#Region "StoredProcedure登録開始"
    ' ======================================================================================
    ' 機能      : StoredProcedure登録開始
    ' パラメータ: strStoerdName ... 登録名
    ' 返り値    : なし
    ' 機能説明  : 登録開始
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_StartStoredProcedure(ByVal strStoerdName As String)

        ' Starts a new p_cmd for a stored procedure call. The following GS_SetParameters and
        ' GS_SetOutParameters calls add to it, GS_RunStoredProcedure executes it, GF_GetParameters
        ' reads its outputs and GS_EndStoredProcedure releases it.
        p_cmd = New System.Data.Odbc.OdbcCommand()
        p_cmd.Connection = conn                                             ' コネクション
        p_cmd.CommandText = strStoerdName                                   ' 登録名
        p_cmd.CommandType = System.Data.CommandType.StoredProcedure        ' コマンドタイプ

    End Sub
#End Region

#Region "StoredProcedureトランザクション登録開始"
    ' ======================================================================================
    ' 機能      : StoredProcedure登録開始
    ' パラメータ: strStoerdName ... 登録名
    ' 返り値    : なし
    ' 機能説明  : 登録開始
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_StartTranStoredProcedure(ByVal strStoerdName As String)

        ' Same as GS_StartStoredProcedure, except that the command is enlisted in p_Transaction.
        ' GS_SetTransaction must come first if the call is to be part of a transaction.
        p_cmd = New System.Data.Odbc.OdbcCommand()
        p_cmd.Connection = conn                                             ' コネクション
        p_cmd.Transaction = p_Transaction
        p_cmd.CommandText = strStoerdName                                   ' 登録名
        p_cmd.CommandType = System.Data.CommandType.StoredProcedure        ' コマンドタイプ

    End Sub
#End Region

#Region "StoredProcedureパラメータ登録"
    ' ======================================================================================
    ' 機能      : StoredProcedureパラメータ登録
    ' パラメータ: strParameterName ... パラメータ名
    '           : intValue         ... 登録した値
    ' 返り値    : なし
    ' 機能説明  : INT型パラメーターの登録を行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_SetParameters(ByVal strParameterName As String, _
                               ByVal intValue As Integer)

        '************************************定数/変数宣言**********************************
        Dim prmIN As System.Data.Odbc.OdbcParameter

        '**************************************処理開始*************************************

        ' INパラメータの設定
        prmIN = New System.Data.Odbc.OdbcParameter()
        ' Parameters go into p_cmd in the order of the calls, and the ODBC provider binds them by
        ' position. The calls must therefore follow the procedure's parameter order, input and
        ' output alike.
        prmIN.ParameterName = strParameterName
        prmIN.OdbcType = Odbc.OdbcType.Int                                 ' 型に注意
        prmIN.Direction = System.Data.ParameterDirection.Input
        prmIN.Value = intValue

        ' SQLコマンドパラメータに追加
        p_cmd.Parameters.Add(prmIN)

        '******************************************************************************

    End Sub

    ' ======================================================================================
    ' 機能      : StoredProcedureパラメータ登録
    ' パラメータ: strParameterName ... パラメータ名
    '           : strValue         ... 登録した値
    '           : intSize          ... 桁数
    ' 返り値    : なし
    ' 機能説明  : String型パラメーターの登録を行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_SetParameters(ByVal strParameterName As String, _
                               ByVal strValue As String, _
                               ByVal intSize As Integer)

        '************************************定数/変数宣言**********************************
        Dim prmIN As System.Data.Odbc.OdbcParameter

        '**************************************処理開始*************************************

        ' INパラメータの設定
        prmIN = New System.Data.Odbc.OdbcParameter()
        prmIN.ParameterName = strParameterName
        prmIN.OdbcType = Odbc.OdbcType.VarChar                                ' 型に注意
        ' intSize sets the VarChar length declared for the value.
        prmIN.Size = intSize                                                  ' サイズ指定
        prmIN.Direction = System.Data.ParameterDirection.Input
        prmIN.Value = strValue

        ' SQLコマンドパラメータに追加
        p_cmd.Parameters.Add(prmIN)

        '******************************************************************************

    End Sub
#End Region

#Region "StoredProcedureパラメータOut登録"
    ' ======================================================================================
    ' 機能      : StoredProcedureパラメータ登録
    ' パラメータ: strParameterName ... パラメータ名
    ' 返り値    : なし
    ' 機能説明  : Integer型Outパラメーターの登録を行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_SetOutParameters(ByVal strParameterName As String)

        '************************************定数/変数宣言**********************************
        Dim prmOUT As System.Data.Odbc.OdbcParameter

        '**************************************処理開始*************************************

        prmOUT = New System.Data.Odbc.OdbcParameter()
        ' Output integers are declared with size 4. The value can be read through GF_GetParameters
        ' only after GS_RunStoredProcedure has run.
        prmOUT.ParameterName = strParameterName
        prmOUT.OdbcType = Odbc.OdbcType.Int                            ' 型に注意
        prmOUT.Size = 4                                                ' サイズ
        prmOUT.Direction = System.Data.ParameterDirection.Output
        p_cmd.Parameters.Add(prmOUT)

        '******************************************************************************

    End Sub

    ' ======================================================================================
    ' 機能      : StoredProcedureパラメータ登録
    ' パラメータ: strParameterName ... パラメータ名
    '           : intSize          ... 桁数
    ' 返り値    : なし
    ' 機能説明  : String型Outパラメーターの登録を行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_SetOutParameters(ByVal strParameterName As String, _
                                   ByVal intSize As Integer)

        '************************************定数/変数宣言**********************************
        Dim prmOUT As System.Data.Odbc.OdbcParameter

        '**************************************処理開始*************************************

        prmOUT = New System.Data.Odbc.OdbcParameter()
        ' intSize gives the length of the text the procedure can return in this parameter.
        prmOUT.ParameterName = strParameterName
        prmOUT.OdbcType = Odbc.OdbcType.VarChar                        ' 型に注意
        prmOUT.Size = intSize                                          ' サイズ
        prmOUT.Direction = System.Data.ParameterDirection.Output
        p_cmd.Parameters.Add(prmOUT)

        '******************************************************************************

    End Sub

#End Region

#Region "Get処理済みパラメータ"
    ' ======================================================================================
    ' 機能      : 処理済みパラメータの取得
    ' パラメータ: strParameterName ... パラメータ名
    '           : 
    ' 返り値    : パラメータの値
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_GetParameters(ByVal strParameterName As String) As Object

        '************************************定数/変数宣言**********************************

        '**************************************処理開始*************************************

        GF_GetParameters = GS_NullToIIf(p_cmd.Parameters(strParameterName).Value, Nothing)

        '******************************************************************************

    End Function

#End Region

#Region "RunStoredProcedure"
    ' ======================================================================================
    ' 機能      : RunStoredProcedure
    ' パラメータ: なし
    ' 返り値    : なし
    ' 機能説明  : StoredProcedureの実行  
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_RunStoredProcedure()

        '************************************定数/変数宣言**********************************

        '**************************************処理開始*************************************

        ' 追加処理実行
        p_cmd.ExecuteNonQuery()

        '******************************************************************************

    End Sub
#End Region

#Region "EndStoredProcedure"
    ' ======================================================================================
    ' 機能      : EndStoredProcedure
    ' パラメータ: なし
    ' 返り値    : なし
    ' 機能説明  : StoredProcedureの終了処理を行う
    ' 備考      : 
    ' ======================================================================================
    Public Sub GS_EndStoredProcedure()

        '************************************定数/変数宣言**********************************

        '**************************************処理開始*************************************

        ' 終了処理
        p_cmd.Dispose()
        ' With p_cmd cleared, any further parameter or run call needs a new start call first.
        p_cmd = Nothing

        '******************************************************************************

    End Sub
#End Region

    ' ======================================================================================
    ' 機能      : コンボボックスにデータをセット
    ' パラメータ: in_strSQL             ... SQL文
    '           : [IN]DisplayMember     ... 表示カラム
    '           : [IN]ValueMember       ... 実カラム
    '           : [IN]ValueMemberType   ... 実データのタイプ  True=String、False=Integer
    '           : [OUT]io_Combo         ... データをセットするコンボボックス
    ' 返り値    : なし
    ' 機能説明  : [IN]で指定されたデータをコンボボックスにセットする
    ' 備考      :
    ' ======================================================================================
    Public Sub GS_SetDataCombo(ByVal in_strSQL As String, _
                               ByVal in_DisplayMember As String, _
                               ByVal in_ValueMember As String, _
                               ByVal in_ValueMemberType As Boolean, _
                               ByRef io_Combo As System.Windows.Forms.ComboBox, _
                               Optional ByVal blnStartCell As Boolean = True)

        ' The table becomes the combo's DataSource. This method opens its own connection and
        ' closes it in Finally, so conn is Nothing afterwards on every path, whatever it held
        ' before.
        Dim DtCmbData As New System.Data.DataTable
        Dim DrCmb As System.Data.DataRow

        Try

            ' データベースオープン
            If GF_DBOpen() = False Then
                ' A failed open leaves the combo unchanged; GF_DBOpen has already shown its
                ' message, and the Finally still runs.
                Exit Sub
            End If

            ' データセット
            If GF_DBAdapter(in_strSQL, DtCmbData) = False Then
                Exit Sub
            End If

            ' NULL許可
            DtCmbData.Columns(0).AllowDBNull = True
            ' The query must return at least two columns, and only those two are made nullable.
            ' The blank row below can therefore hold DBNull only when the display and value
            ' columns are those two. Exceptions in this method are swallowed without a message.
            DtCmbData.Columns(1).AllowDBNull = True

            ' データ作成
            DrCmb = DtCmbData.NewRow()
            ' in_DisplayMember and in_ValueMember must name columns in the result; otherwise this
            ' throws and the combo is left unbound.
            DrCmb(in_DisplayMember) = DBNull.Value
            DrCmb(in_ValueMember) = DBNull.Value

            ' 先頭に入れる
            If blnStartCell = True Then
                ' With blnStartCell the blank row becomes item 0, giving an empty first choice;
                ' otherwise the row is built but never added.
                DtCmbData.Rows.InsertAt(DrCmb, 0)
            End If

            ' 設定
            io_Combo.DisplayMember = in_DisplayMember
            io_Combo.ValueMember = in_ValueMember
            io_Combo.DataSource = DtCmbData

        Catch ex As Exception

            ' エラークリア
            Err.Clear()

        Finally

            ' データベースクローズ
            Call GS_DBClose()

            DtCmbData = Nothing

        End Try


    End Sub
    '*********************************************************************************
    '
    '   処理名:GF_DBAdapter
    '   機能 : データベースアクセスアダプタ
    '
    '   返り値:True or False，DataTable
    '*********************************************************************************
    Public Function GF_DBAdapter(ByVal in_strSQL As String, _
                                  ByRef io_Table As System.Data.DataTable) As Boolean

        ' Fill adds the query's rows to io_Table, which the caller must create; rows already in it
        ' are kept. It runs on conn without p_Transaction, and if conn is closed Fill opens it and
        ' closes it again.
        Dim DBComm As System.Data.Odbc.OdbcCommand = Nothing
        Dim DBAdapter As System.Data.Odbc.OdbcDataAdapter = Nothing

        Try

            ' 返り値
            GF_DBAdapter = False

            ' コマンドを設定
            DBComm = New System.Data.Odbc.OdbcCommand(in_strSQL, conn)

            ' アダプタを設定
            DBAdapter = New System.Data.Odbc.OdbcDataAdapter(DBComm)

            ' アダプタをフィルする
            DBAdapter.Fill(io_Table)

            ' データ取得出来たので、正常終了
            GF_DBAdapter = True

        Catch ex As Exception

            ' エラーメッセージ
            Call GS_OkOnlyCriticalMSG("GF_DBAdapter にてエラーが発生しました。" & vbCrLf _
                                       & "エラーNo: " & Err.Number & vbCrLf _
                                       & "内容: " & Err.Description)

            ' データ無し
            GF_DBAdapter = False

        Finally

            ' 開放
            If Not (DBAdapter Is Nothing) Then
                DBAdapter.Dispose()
                DBAdapter = Nothing
            End If

            ' Either object may still be Nothing if construction failed, so each is checked before
            ' it is disposed.
            If Not (DBComm Is Nothing) Then
                DBComm.Dispose()
                DBComm = Nothing
            End If

        End Try

    End Function

#Region "DBExecute"
    ' ======================================================================================
    ' 機能      : SQL実行用
    ' 返り値    : True = 正常, False = エラー
    ' 機能説明  : 指定されたSQL実効を実行し、結果を返す
    '             利用用途としては、コントロールで存在チェックしたものを
    '             追加するときなど
    ' 備考      : 
    ' ======================================================================================
    Public Function GF_DBCheckExecute(ByVal in_strSQL As String) As Boolean

        ' Reports only success or failure, with no message and no row count. An INSERT the
        ' database rejects just returns False, and the caller decides what to show.
        Dim DBComm As New System.Data.Odbc.OdbcCommand(in_strSQL, conn)

        GF_DBCheckExecute = False

        Try

            DBComm.ExecuteNonQuery()

        Catch ex As System.Exception

            ' No Prosess

            Err.Clear()

            ' Exit Function skips the True assignment below, so the False set before the Try is
            ' returned.
            Exit Function

        Finally

            ' 開放
            DBComm.Dispose()
            DBComm = Nothing

        End Try

        GF_DBCheckExecute = True

    End Function
#End Region

End Class
