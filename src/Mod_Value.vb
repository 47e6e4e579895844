' Holds shared module-level values; gint_HanbaitenId, default 1, is the dealer ID every Mod_SQL
' query filters on, and gstr_PCName takes the machine name when the module initializes.
Option Strict Off
Option Explicit On

Public Module Mod_Value

    'データソースフラグ(下記以外はTrue:テストDB)
    Public gbln_DataSourse As Boolean

    'ユーザ名
	Public gstr_UserName As String = ""
	'パスワード
	Public gstr_Pass As String = ""

	' 販売店ID
	Public gint_HanbaitenId As Integer = 1

	'ユーザーID
    Public gstr_UserId As String = "Tool"

    'PC名取得
    Public gstr_PCName As String = My.Computer.Name
    '対象店名
    Public gstr_ShopName As String


	'ユーザーID及びPW(沖縄)
	Public gstr_IDNameReader As String = ""


	'2024.06.18バージョン情報
    Public gstr_Version As String
    Public gstr_Update As String
    Public gstr_ReplaceVersion As String

End Module
