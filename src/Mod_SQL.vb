' Reads single configuration values from the database for the current dealer, one function per
' value: version and update notes from MstCommon, shop name and backup settings from MstShop, and
' the management year-month from MstCollectKind. Each function opens its own clsDB connection,
' builds a SELECT filtered by gint_HanbaitenId, reads at most the first row and copies one column
' into its ByRef argument. The Boolean result is True only when that value is non-empty; a missing
' row, a null or empty value, or a caught exception all leave it False. Each function's Finally
' block closes the reader and connection, so callers need no cleanup and no call order.
Option Strict Off
Option Explicit On

Public Module Mod_SQL
	'バージョンの取得
	Public Function GF_Version_Value(ByRef out_strVersion As String) As Boolean
		Dim strSQL As String = "" ' SQL文
        Dim objDB As New clsDB    ' DBクラス
		Dim objRecAdo As Odbc.OdbcDataReader = Nothing ' レコード取得用
        '返り値
		GF_Version_Value = False
        'バージョンの初期化
        out_strVersion = Nothing

		strSQL = "SELECT "
        strSQL = strSQL & "Note "
        strSQL = strSQL & "FROM MstCommon "
        ' The dealer ID is concatenated as text from the shared module value, so with the default
        ' of 1 the clause reads WHERE HanbaitenID = 1.
        strSQL = strSQL & "WHERE HanbaitenID = " & CStr(gint_HanbaitenId) & " "
        ' MstNo 0 with MstSubNo 0 selects the version row; GF_Update_Value queries the same table
        ' with MstSubNo 1.
        strSQL = strSQL & "AND MstNo = 0 "
        strSQL = strSQL & "AND MstSubNo = 0;"


		Try

			If objDB.GF_DBOpen Then

				' GF_DBReader fills objRecAdo through its ByRef argument, and the reader is only
				' read when that call reports success.
				If objDB.GF_DBReader(strSQL, objRecAdo) Then

					' The loop runs at most once because both paths below leave it, so only the
					' first row returned counts, and no row at all leaves the result False.
					While objRecAdo.Read

                        out_strVersion = GS_NullToIIf(objRecAdo.Item("Note"), Nothing)

                        ' In Visual Basic a Nothing string compares equal to "", so a null column,
                        ' which GS_NullToIIf maps to Nothing, also exits here with the result
                        ' still False.
                        If out_strVersion = "" Then
							Exit While
                        End If

                        GF_Version_Value = True
						Exit While

					End While

				Else
					Call objDB.GS_DRClose(objRecAdo)
				End If

			End If
        Catch ex As Exception
            ' Err is populated from the caught exception; the message is shown, the error is
            ' cleared and the function returns False without rethrowing.
            Call GS_OkOnlyCriticalMSG("エラー番号 " & CStr(Err.Number) & ":" & Err.Description)
            Call Err.Clear()
        Finally
            '終了処理
            'オブジェクトの解放
            Call objDB.GS_DRClose(objRecAdo)
            ' This runs on every path, including after the Else branch above, so the reader and
            ' connection are closed here whichever way control left the Try.
            Call objDB.GS_DBClose()
		End Try

	End Function

    'アップデートの取得
    Public Function GF_Update_Value(ByRef out_strUpdate As String) As Boolean
        Dim strSQL As String = "" ' SQL文
        Dim objDB As New clsDB    ' DBクラス
        Dim objRecAdo As Odbc.OdbcDataReader = Nothing ' レコード取得用
        '返り値
        GF_Update_Value = False
        'アップデートの初期化
        out_strUpdate = Nothing

        strSQL = "SELECT "
        strSQL = strSQL & "Note "
        strSQL = strSQL & "FROM MstCommon "
        strSQL = strSQL & "WHERE HanbaitenID = " & CStr(gint_HanbaitenId) & " "
        strSQL = strSQL & "AND MstNo = 0 "
        ' MstSubNo 1 is the only difference from the version query in GF_Version_Value.
        strSQL = strSQL & "AND MstSubNo = 1;"


        Try

            If objDB.GF_DBOpen Then

                If objDB.GF_DBReader(strSQL, objRecAdo) Then

                    While objRecAdo.Read

                        out_strUpdate = GS_NullToIIf(objRecAdo.Item("Note"), Nothing)

                        If out_strUpdate = "" Then
                            Exit While
                        End If

                        GF_Update_Value = True
                        Exit While

                    End While

                Else
                    ' Only the connection is closed here; the reader is closed in Finally along
                    ' with a second connection close.
                    Call objDB.GS_DBClose()
                End If

            End If
        Catch ex As Exception
            Call GS_OkOnlyCriticalMSG("エラー番号 " & CStr(Err.Number) & ":" & Err.Description)
            Call Err.Clear()
        Finally
            '終了処理
            'オブジェクトの解放
            Call objDB.GS_DRClose(objRecAdo)
            Call objDB.GS_DBClose()
        End Try

    End Function


    ''' <summary>
    ''' Returns the first active shop's name: DEL_FLG = 0 excludes deleted rows and ORDER BY Shop_CD
    ''' makes it the shop with the lowest code, for example '001' before '002'.
    ''' </summary>
    Public Function GF_ShopName_Value(ByRef out_strShopName As String) As Boolean
        Dim strSQL As String = "" ' SQL文
        Dim objDB As New clsDB    ' DBクラス
        Dim objRecAdo As Odbc.OdbcDataReader = Nothing ' レコード取得用
        '返り値
        GF_ShopName_Value = False
        '店名の初期化
        out_strShopName = Nothing

        strSQL = "SELECT "
        strSQL = strSQL & "Shop_Name "
        strSQL = strSQL & "FROM MstShop "
        strSQL = strSQL & "WHERE HanbaitenID = " & CStr(gint_HanbaitenId) & " "
        strSQL = strSQL & "AND DEL_FLG = 0 "
        strSQL = strSQL & "ORDER BY Shop_CD"

        Try
            If objDB.GF_DBOpen Then
                If objDB.GF_DBReader(strSQL, objRecAdo) Then
                    While objRecAdo.Read
                        out_strShopName = GS_NullToIIf(objRecAdo.Item("Shop_Name"), Nothing)
                        If out_strShopName = "" Then Exit While
                        GF_ShopName_Value = True
                        Exit While
                    End While
                Else
                    Call objDB.GS_DRClose(objRecAdo)
                End If
            End If
        Catch ex As Exception
            Call GS_OkOnlyCriticalMSG("エラー番号 " & CStr(Err.Number) & ":" & Err.Description)
            Call Err.Clear()
        Finally
            '終了処理
            'オブジェクトの解放
            Call objDB.GS_DRClose(objRecAdo)
            Call objDB.GS_DBClose()
        End Try
    End Function

    ''' <summary>
    ''' Reads the backup output drive of the shop with code '001' only; rows for other shop codes
    ''' are never consulted.
    ''' </summary>
    Public Function GF_BackUpDrive_Value(ByRef out_strBackUpPass As String) As Boolean
        Dim strSQL As String = "" ' SQL文
        Dim objDB As New clsDB    ' DBクラス
        Dim objRecAdo As Odbc.OdbcDataReader = Nothing ' レコード取得用
        '返り値
        GF_BackUpDrive_Value = False
        out_strBackUpPass = Nothing

        strSQL = "SELECT "
        strSQL = strSQL & "Shop_BackUpOutputDrive "
        strSQL = strSQL & "FROM MstShop "
        strSQL = strSQL & "WHERE HanbaitenID = " & CStr(gint_HanbaitenId) & " "
        strSQL = strSQL & "AND Shop_CD = '001' "
        strSQL = strSQL & "AND DEL_FLG = 0;"

        Try
            If objDB.GF_DBOpen Then
                If objDB.GF_DBReader(strSQL, objRecAdo) Then
                    While objRecAdo.Read
                        out_strBackUpPass = GS_NullToIIf(objRecAdo.Item("Shop_BackUpOutputDrive"), Nothing)
                        If out_strBackUpPass = "" Then Exit While
                        GF_BackUpDrive_Value = True
                        Exit While
                    End While
                Else
                    Call objDB.GS_DBClose()
                End If
            End If
        Catch ex As Exception
            Call GS_OkOnlyCriticalMSG("エラー番号 " & CStr(Err.Number) & ":" & Err.Description)
            Call Err.Clear()
        Finally
            '終了処理
            'オブジェクトの解放
            Call objDB.GS_DRClose(objRecAdo)
            Call objDB.GS_DBClose()
        End Try
    End Function


    ''' <summary>
    ''' Same row as GF_BackUpDrive_Value, returning the Shop_BackUpGene column as text instead of
    ''' the drive.
    ''' </summary>
    Public Function GF_BackUpSedai_Value(ByRef out_strBackUpSedai As String) As Boolean
        Dim strSQL As String = "" ' SQL文
        Dim objDB As New clsDB    ' DBクラス
        Dim objRecAdo As Odbc.OdbcDataReader = Nothing ' レコード取得用
        '返り値
        GF_BackUpSedai_Value = False
        out_strBackUpSedai = Nothing

        strSQL = "SELECT "
        strSQL = strSQL & "Shop_BackUpGene "
        strSQL = strSQL & "FROM MstShop "
        strSQL = strSQL & "WHERE HanbaitenID = " & CStr(gint_HanbaitenId) & " "
        strSQL = strSQL & "AND Shop_CD = '001' "
        strSQL = strSQL & "AND DEL_FLG = 0;"

        Try
            If objDB.GF_DBOpen Then
                If objDB.GF_DBReader(strSQL, objRecAdo) Then
                    While objRecAdo.Read
                        out_strBackUpSedai = GS_NullToIIf(objRecAdo.Item("Shop_BackUpGene"), Nothing)
                        If out_strBackUpSedai = "" Then Exit While
                        GF_BackUpSedai_Value = True
                        Exit While
                    End While
                Else
                    Call objDB.GS_DBClose()
                End If
            End If
        Catch ex As Exception
            Call GS_OkOnlyCriticalMSG("エラー番号 " & CStr(Err.Number) & ":" & Err.Description)
            Call Err.Clear()
        Finally
            '終了処理
            'オブジェクトの解放
            Call objDB.GS_DRClose(objRecAdo)
            Call objDB.GS_DBClose()
        End Try
    End Function

    ''' <summary>
    ''' out_strValue receives the year-month as text.
    ''' </summary>
    Public Function GF_ManegementYM_Value(ByRef out_strValue As String) As Boolean
        Dim strSQL As String = "" ' SQL文
        Dim objDB As New clsDB    ' DBクラス
        Dim objRecAdo As Odbc.OdbcDataReader = Nothing ' レコード取得用
        '返り値
        GF_ManegementYM_Value = False
        out_strValue = Nothing

        ' DISTINCT collapses a year-month repeated across active rows, but with no ORDER BY, when
        ' several values differ only the one the database returns first is kept.
        strSQL = "SELECT DISTINCT "
        strSQL = strSQL & "ManegementYM "
        strSQL = strSQL & "FROM MstCollectKind "
        strSQL = strSQL & "WHERE HanbaitenID = " & CStr(gint_HanbaitenId) & " "
        strSQL = strSQL & "AND DEL_FLG = 0;"

        Try
            If objDB.GF_DBOpen Then
                If objDB.GF_DBReader(strSQL, objRecAdo) Then
                    While objRecAdo.Read
                        out_strValue = GS_NullToIIf(objRecAdo.Item("ManegementYM"), Nothing)
                        If out_strValue = "" Then Exit While
                        GF_ManegementYM_Value = True
                        Exit While
                    End While
                Else
                    Call objDB.GS_DBClose()
                End If
            End If
        Catch ex As Exception
            Call GS_OkOnlyCriticalMSG("エラー番号 " & CStr(Err.Number) & ":" & Err.Description)
            Call Err.Clear()
        Finally
            '終了処理
            'オブジェクトの解放
            Call objDB.GS_DRClose(objRecAdo)
            Call objDB.GS_DBClose()
        End Try
    End Function


End Module
