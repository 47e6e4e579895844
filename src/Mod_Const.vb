''' <summary>
''' Fixed values shared across the program: product series names, backup folder and file names,
''' prefixes for backup kinds, INI file name and connection settings, plus the enum that picks the
''' SQL dialect and the date-format enum that GF_DateToInt switches on.
''' </summary>
Public Module Mod_Const

    'PC(シリーズ)
    Public Const PC_RASHINBAN_LIGHT As String = "宅配羅針盤Light"
    Public Const PC_RAKURAKU_GYUNYUYASAN_V3 As String = "らくらくぎゅうにゅう屋さんV3"

    'RakurakuBackup
    Public Const BACKUP_PASS_NAME As String = "C:\DMCBackUp"
    Public Const BACKUP_FILE_NAME As String = "DMC_DB.mdb"
    Public Const BACKUP_FILE_SQL_NAME As String = "DMC.bak"

    'BackupWay
    Public Const BACKUP_PRICE_CHANGE As String = "PRICE_"
    Public Const BACKUP_POINT_CALC As String = "POINT_"


    'SQL Server
    '   ルータ―が使用不可の場合、DNS+SQLPortで接続する。
    Public Const SQL_SERVER_NAME As String = "dmc_dev"
    '   StartLOGIN INI FILE
    Public Const START_LOGIN_INI As String = "StartLogin.ini"
    Public Const SET_PASS As String = "0123"

    'SQLの参照先の制御
    Public Enum enu_Association As Integer
        Access
        SQLServer
    End Enum

    '年月日変換
    Public Enum enuChangeYMD As Integer
        ''' <summary>
        ''' GF_DateToInt handles ChangeYYYYMMDD, ChangeYYYYMM, ChangeYYYY and ChangeMM.
        ''' </summary>
        ChangeYYYYMMDD
        ChangeYYYYMM
        ChangeYYMMDD
        ChangeYYMM
        ChangeYYYY
        ChangeMM
    End Enum

End Module
