' Shared helpers for the whole program: Win32 declarations for INI files, drive types and process
' handles, conversions between integer dates such as YYYYMMDD and Date, path and file lookups, an
' open-file dialog, and builders that emit SQL fragments in one of two dialects chosen by
' gbln_DataSourse. All INI reads pass through GF_Str_ReadTextFile, whose fallback text "default"
' is what the two credential readers check to detect a missing key or file. GF_IntToDate relies on
' PF_MonthEnd to clamp a day number that runs past the end of its month. The public g-prefixed
' fields hold session-wide values that any caller can read or set.
Imports System.Runtime.InteropServices

Public Module Mod_Common

    '**************************************************************************
    '*　定　数　定義
    '**************************************************************************
    '構成名
    Public Const MARK_SIGN_EQUAL As String = "="                            'イコール
    ''' <summary>
    ''' Comparison operator strings kept as constants so callers can assemble SQL conditions; the
    ''' GRATER spelling is part of the public names.
    ''' </summary>
    Public Const MARK_SIGN_NOT_EQUAL As String = "<>"                       '非等価
    Public Const MARK_SIGN_LESS As String = "<"                             '小なり
    Public Const MARK_SIGN_GRATER As String = ">"                           '大なり
    Public Const MARK_SIGN_E_LESS As String = "<="                         '小なりイコール
    Public Const MARK_SIGN_E_GRATER As String = ">="                       '大なりイコール
    ''' <summary>
    ''' No CharSet is given here, so strings are marshalled with the default ANSI setting, while the
    ''' two readers below use CharSet.Auto.
    ''' </summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="WritePrivateProfileString")>
    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    End Function
    ''' <summary>
    ''' The value read is copied into lpReturnedString up to nSize characters including the
    ''' terminating null, and lpDefault is returned when the section or key is absent.
    ''' </summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Auto)>
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    End Function
    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileInt", CharSet:=CharSet.Auto)>
    Public Function GetPrivateProfileInt(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    End Function

    '　ドライブチェック．定数
    Public Enum DRIVETYPE As Integer
        ''' <summary>
        ''' Members take the implicit values 0 to 6, which line up with the codes GetDriveType
        ''' returns, so its Integer result can be cast straight to DRIVETYPE.
        ''' </summary>
        DRIVE_UNKNOWN
        DRIVE_NO_ROOT_DIR
        DRIVE_REMOVABLE
        DRIVE_FIXED
        DRIVE_REMOTE
        DRIVE_CDROM
        DRIVE_RAMDISK
    End Enum
    <DllImport("KERNEL32.DLL", EntryPoint:="GetDriveType", CharSet:=CharSet.Auto)>
    Public Function GetDriveType(<MarshalAs(UnmanagedType.LPTStr)> ByVal nDrive As String) As Integer
    End Function

    '　SQLログイン．定数
    Public Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As IntPtr
    ''' <summary>
    ''' WaitForSingleObject blocks on a handle obtained from OpenProcess for up to dwMilliseconds,
    ''' GetExitCodeProcess writes the exit code through its ByRef argument, and CloseHandle releases
    ''' the handle afterwards.
    ''' </summary>
    Public Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Integer
    Public Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As IntPtr, ByRef lpExitCode As Integer) As Integer
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    '　Open File Dialog
    Public Enum FileExtension As Integer
        All
        Txt
        Csv
        Xls
    End Enum
    ''' <summary>
    ''' Each entry is a description and pattern pair in OpenFileDialog filter form, and its index
    ''' must match the FileExtension member of the same position, because GF_Str_OpenDialog indexes
    ''' this array with those enum values.
    ''' </summary>
    Private P_Extension As String() = {"すべてのファイル|*.*", "テキストファイル|*.Txt", "CSVファイル|*.Csv", "Xlsファイル|*.Xls"}

    '　Field Change String
    Public Enum TypeConvertEnum As Integer
        ''' <summary>
        ''' Selects the cast that GF_ChangeSQL_Type and GF_TypeChangeSQL wrap around a field
        ''' expression.
        ''' </summary>
        TypeInt
        TypeStr
        TypeLng
        TypeDate
    End Enum

    'バックアップ方式
    Public Enum BackupWay As Integer
        Daily
        Monthly
        PriceChange
        PointCalc
    End Enum

    ''' <summary>
    ''' Session-wide values with start-up defaults: store id 1 and user "System" until a caller
    ''' changes them; the host name is read once when the module is first used.
    ''' </summary>
    Public gintHanbaitenId As Integer = 1       '選択された販売店
    Public gstrUserId As String = "System"         'ログインユーザー
    Public gstrPCName As String = My.Computer.Name                 'ホスト名

    '**************************************************************************
    '*　関　数　定義
    '**************************************************************************
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　概要　：Left関数
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：指定length分の文字列
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：入力文字
    '　　　　　：取出し桁数
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_Str_Left(ByVal str_in_Value As String, ByVal lng_in_Cnt As Long) As String
        ' Uses the Visual Basic Left, which returns the whole string when the count is larger than
        ' its length and an empty string for Nothing; the Long count is narrowed to Integer on the
        ' way in.
        Return Left(str_in_Value, lng_in_Cnt)
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　概要　：Rirht関数
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：指定length分の文字列
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：入力文字
    '　　　　　：取出し桁数
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_Str_Right(ByVal str_in_Value As String, ByVal lng_in_Cnt As Long) As String
        ' Same behaviour as GF_Str_Left but counted from the end, e.g. ("201005", 2) gives "05".
        Return Right(str_in_Value, lng_in_Cnt)
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　概要　：ZERO →　空文字変換
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：str_in_Value
    '　　　（１）引数にZEROが渡されれば空文字を返却する
    '　　　（２）引数にZEROが渡されなければ元の文字を返却する
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：入力文字
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_Str_ZeroToNull(ByVal int_in_Value As Integer) As String

        ' Only an exact zero becomes empty; any other value is returned converted to text, e.g. 5
        ' gives "5".
        If int_in_Value = 0 Then
            Return ""
        Else
            Return int_in_Value
        End If

    End Function

    Public Function GF_Str_ZeroToNull(ByVal str_in_Value As String) As String

        ' The comparison is an exact string match, so "00" or " 0" pass through unchanged.
        If str_in_Value = "0" Then
            str_in_Value = ""
        End If

        Return str_in_Value
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　概要　：NULL →　　引数文字列　変換
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：str_in_Value
    '　　　（１）引数がNULLならば　引数の文字列を返却する
    '　　　（２）引数がNULLではない場合、元の文字を返却する
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：入力文字，引数の文字
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GS_NullToIIf(ByVal objCheckObj As Object, ByVal objFalsePart As Object) As Object
        ' Only DBNull is replaced; Nothing is not DBNull and is returned as it is. IIf evaluates
        ' both arguments before choosing.
        Return IIf(IsDBNull(objCheckObj), objFalsePart, objCheckObj)
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：INTTYPE→　DATETYPEへの変換＆有効チェック
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：int_in_Change As Integer　一般数値形式の整数2009002等
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　:out_dteDateType 日付がシリアライズ化されたタイプ
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　機能説明　:
    '　(1) Int型をString型に
    '　(2) 文字列のチェック。Len=6の場合、日付を『１日』としてバインドする
    '　　　　　　　　　　　　　 Len=6、8以外の場合、最小日付を返す
    '　(3)　DateへCastする
    '　(4) Castできない場合、月末へCastする。 String Type + 「月末」 + yyyy + MM + DD
    '　(5) このままの状態でMasterへSetすれば、DBのDateTypeに正確に追加できる
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_IntToDate(ByVal int_in_Change As Integer) As Date
        Dim intDay As Integer
        Dim str_wk_Change As String

        ' The integer is turned into text so its digits can be cut up, e.g. 20100507 becomes
        ' "20100507".
        str_wk_Change = int_in_Change

        ' Any value starting with 9999 stands for the open-ended maximum and maps straight to
        ' 9999/12/31 without checking the rest of the digits.
        If Left(str_wk_Change, 4) = "9999" Then
            Return CDate("9999/12/31")
        End If
        ' Six digits are read as YYYYMM and become the 1st of that month (201005 gives
        ' "2010/05/01"); eight digits are read as YYYYMMDD; any other length returns Nothing, i.e.
        ' the minimum Date.
        Select Case Len(str_wk_Change)
            Case 6
                str_wk_Change = Left(str_wk_Change, 4) & "/" & Mid(str_wk_Change, 5) & "/" & "01"
            Case 8
                str_wk_Change = Left(str_wk_Change, 4) & "/" & Mid(str_wk_Change, 5, 2) & "/" & Mid(str_wk_Change, 7)
            Case Else
                Return Nothing
        End Select
        ' A day past the month end is clamped: 20100231 builds "2010/02/31", IsDate rejects it,
        ' PF_MonthEnd("201002") gives 28, and the result is 2010/02/28. Left(…, 7) keeps "YYYY/MM"
        ' from the slash-separated text.
        If IsDate(str_wk_Change) = False Then
            intDay = PF_MonthEnd(Left(int_in_Change, 6))
            str_wk_Change = Left(str_wk_Change, 7) & "/" & intDay
        End If

        Return CDate(str_wk_Change)
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：YM　→　Month END
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：str_in_SetYM　YYYYMM　   201005
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　:日付
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Function PF_MonthEnd(ByVal str_in_SetYM As String) As Integer

        Dim int_wk_Month As Integer
        Dim int_wk_Year As Integer

        Try
            ' Year and month are taken by parsing the first of the month, so an invalid YYYYMM
            ' throws and Exit Function returns 0.
            int_wk_Month = DateAndTime.Month(CDate(Mid(str_in_SetYM, 1, 4) & "/" & Mid(str_in_SetYM, 5, 2) & "/" & "01"))
            int_wk_Year = DateAndTime.Year(CDate(Mid(str_in_SetYM, 1, 4) & "/" & Mid(str_in_SetYM, 5, 2) & "/" & "01"))
        Catch ex As Exception
            Exit Function
        End Try

        Select Case int_wk_Month
            Case 1, 3, 5, 7, 8, 10, 12
                Return 31
            Case 4, 6, 9, 11
                Return 30
            Case 2
                ' Gregorian leap rule: divisible by 4 but not by 100, unless divisible by 400,
                ' e.g. 2012 and 2000 give 29, 1900 gives 28.
                If int_wk_Year Mod 4 = 0 Then
                    If int_wk_Year Mod 100 = 0 Then
                        If int_wk_Year Mod 400 = 0 Then
                            Return 29
                        Else
                            Return 28
                        End If
                    Else
                        Return 29
                    End If
                Else
                    Return 28
                End If
        End Select
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：DATETYPE→　INTTYPEへの変換
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：dte_in_Change As Date　シリアライズ化された日付タイプ
    '　　　　　：enuYMD As enuChangeYMD　Y年単位M月単位S日単位での変換単位
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　:Int型に変換処理を行ったその結果
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_DateToInt(ByVal dte_in_Change As Date, ByVal enuYMD As enuChangeYMD) As Integer

        Dim strInt As String = ""
        Dim str_wk As String

        ' The Date is compared via its text form; the unset Date value has no date part in that
        ' text, so it comes out as just the midnight time.
        str_wk = dte_in_Change
        '0点をそのまま返す。
        If str_wk = "0:00:00" Then
            Return 0
        End If

        ' Results are built as digit strings and converted to Integer on return, e.g. 2010/05/07
        ' gives 20100507 for ChangeYYYYMMDD and 201005 for ChangeYYYYMM; year 9999 maps to all
        ' nines so it round-trips with GF_IntToDate.
        Select Case enuYMD
            Case enuChangeYMD.ChangeYYYYMM
                If DateAndTime.Year(dte_in_Change) = 9999 Then
                    Return "999999"
                End If
                strInt = DateAndTime.Year(dte_in_Change)
                ' Format with "00" pads the month to two digits so May gives "05" and the result
                ' keeps a fixed width.
                strInt &= Format(DateAndTime.DatePart(DateInterval.Month, dte_in_Change, vbSunday, vbFirstJan1), "00")
            Case enuChangeYMD.ChangeYYYYMMDD
                If DateAndTime.Year(dte_in_Change) = 9999 Then
                    Return "99999999"
                End If
                strInt = DateAndTime.Year(dte_in_Change)
                strInt &= Format(DateAndTime.DatePart(DateInterval.Month, dte_in_Change, vbSunday, vbFirstJan1), "00")
                strInt &= Format(DateAndTime.DatePart(DateInterval.Day, dte_in_Change, vbSunday, FirstWeekOfYear.Jan1), "00")
            Case enuChangeYMD.ChangeYYYY
                strInt = DateAndTime.Year(dte_in_Change)
            Case enuChangeYMD.ChangeMM
                strInt = Format(DateAndTime.DatePart(DateInterval.Month, dte_in_Change, vbSunday, vbFirstJan1), "00")
        End Select

        Return strInt

    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：数値入力 制御ロジック:KeyPress
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　:数値入力制御なら　ZEROを返す／数値以外なら　入力された文字を返す
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　:chr_in_KeyCode
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_ChkNumberOnly(ByVal chr_in_KeyCode As Char) As Char
        ' Codes 48 to 57 are the digits 0 to 9 and 8 is Backspace; these pass through unchanged
        ' and every other character is replaced by ChrW(0).
        If ((Asc(chr_in_KeyCode) < 48) Or (Asc(chr_in_KeyCode) > 57)) And (Asc(chr_in_KeyCode) <> 8) Then
            Return ChrW(0)
        Else
            Return chr_in_KeyCode
        End If
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：シングルクォート対策
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：string　変換された文字列
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：変換したい文字列
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_SingleQuato(ByVal in_text As String) As String
        '   シングルクォーテーションを変換する
        Dim out_text As String

        ' Each single quote is doubled so the text can sit inside a SQL string literal, e.g.
        ' O'Neil becomes O''Neil.
        out_text = Replace(in_text, "'", "''")

        Return out_text
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：文字書込み
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：　　　　　　　　write先Sectionの名前
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub GS_WriteTextFile(ByVal str_in_AppName As String, ByVal str_in_KeyName As String, ByVal str_in_String As String, ByVal str_in_FileName As String)
        ' Writes key=value into the given section of the INI file; the API's return value is
        ' ignored, so a failed write goes unreported.
        WritePrivateProfileString(str_in_AppName, str_in_KeyName, str_in_String, str_in_FileName)
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：PASS取得
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：　　　なし
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：フォームパス
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_GetAppPath() As String
        Dim strFile As String

        ' Takes the folder of the running assembly's file, not the current working directory.
        strFile = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        ' A trailing backslash is added only when missing, so callers can append a file name
        ' directly.
        If Right(strFile, 1) <> "\" Then
            strFile &= "\"
        End If

        Return strFile
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：システムフォルダパス取得
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：なし
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：システムフォルダパス
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_GetSystemPath() As String
        Dim strFile As String

        ' The system folder path normally has no trailing backslash, and one is added below in the
        ' same way as in GF_GetAppPath.
        strFile = Environment.GetFolderPath(Environment.SpecialFolder.System)

        If Right(strFile, 1) <> "\" Then
            strFile &= "\"
        End If

        Return strFile
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：引数①で指定されたフォルダ内にあるサブフォルダも含めて、
    '　　　　　　 　 引数②で指定された条件を満たす全ファイルを取得して、
    '　　　　　　　　引数③で指定されたArrayListに追加していく 
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：str_in_folder　指定フォルダ
    '　　　　　：str_in_searchPattern　ファイル名と一致させる検索文字列　全部抽出＝「*.*」
    '　　　　　：files 取得したファイルのフルパスを追加するための ArrayList
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：なし
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub GetAllFiles(ByVal str_in_folder As String, ByVal str_in_searchPattern As String, ByRef files As ArrayList)
        '指定されたフォルダ内のファイルを追加
        files.AddRange(System.IO.Directory.GetFiles(str_in_folder, str_in_searchPattern))
        '指定されたフォルダ内のサブフォルダを取得し、このメソッドを再帰
        For Each d As String In System.IO.Directory.GetDirectories(str_in_folder)
            ' Depth-first recursion: files of a folder are appended before those of its
            ' subfolders, all into the same list passed ByRef. An access error in any folder
            ' propagates to the caller.
            GetAllFiles(d, str_in_searchPattern, files)
        Next
    End Sub


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：FullPath_FileとFolderの分割
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：str_in_FullPath　FullPath
    '　　　　　：str_out_FolderName　FolderName
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：　なし
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub GF_FullPath_To_Folder_File(ByVal str_in_FullPath As String, ByRef str_out_FolderName As String, ByRef out_strFileName As String)
        Dim int_i As Integer
        Dim int_wk As Integer = 0
        int_i = 0

        ' When the folder part does not exist, or the path has no backslash, the sub returns
        ' without assigning either output, so callers keep whatever values they passed in.
        If Dir(System.IO.Path.GetDirectoryName(str_in_FullPath), FileAttribute.Directory) = "" Then
            Exit Sub
        End If

        If InStr(str_in_FullPath, "\") = 0 Then
            Exit Sub
        End If

        ' The scan keeps the position of the last backslash; for "C:\a\b.txt" it is 5, so the
        ' folder is "C:\a\" (with the trailing backslash) and the file is "b.txt".
        For int_i = 1 To Len(str_in_FullPath)
            If Mid(str_in_FullPath, int_i, 1) = "\" Then
                int_wk = int_i
            End If
        Next
        str_out_FolderName = Mid(str_in_FullPath, 1, int_wk)
        out_strFileName = Mid(str_in_FullPath, int_wk + 1)

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：SQLPassリーダー
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：なし
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：OK/NG
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_HostPassRedaer(ByRef str_out_HostPasstxt As String) As Boolean
        str_out_HostPasstxt = GF_Str_ReadTextFile("INFO", "HOST", "C:\SvDMC\HostPass.ini")

        ' "default" is the fallback that GF_Str_ReadTextFile supplies when the key or file is
        ' absent, so it is treated as not found and the output is cleared.
        If str_out_HostPasstxt = "default" Then
            str_out_HostPasstxt = ""
            Return False
        End If
        Return True
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：SQLPassリーダー
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：なし
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：OK/NG
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_LoginRedaer(ByRef str_out_Logintxt As String) As Boolean
        str_out_Logintxt = GF_Str_ReadTextFile("INFO", "LOGIN", "C:\SvDMC\StartLogin.ini")

        ' Same missing-key check as GF_HostPassRedaer, applied to the LOGIN key.
        If str_out_Logintxt = "default" Then
            str_out_Logintxt = ""
            Return False
        End If
        Return True
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：指定ファイル文字読込み
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　:　　read先Sectionの名前
    '              read先KeyName
    '　　         FileName
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　 戻値　：変換された文字列
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_Str_ReadTextFile(ByVal str_in_AppName As String, ByVal str_in_KeyName As String, ByVal str_in_FileName As String) As String
        ' The 255-character buffer limits the value: GetPrivateProfileString truncates longer
        ' entries to fit, leaving room for the terminating null.
        Dim strResult As New System.Text.StringBuilder(255)
        GetPrivateProfileString(str_in_AppName, str_in_KeyName, "default", strResult, strResult.Capacity, str_in_FileName)
        Return strResult.ToString
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：Open File Dialog
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：str_in_DefaultFileName　ファイル名
    '　　　　　：in_enuExtension　Extensionの指定
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_Str_OpenDialog(ByVal str_in_DefaultFileName As String, _
                                      ByVal in_enuExtension() As FileExtension) As String

        Dim ofd As New OpenFileDialog()
        Dim ReturnPath As String
        Dim int_wk_width As Integer
        Dim int_i As Integer

        ReturnPath = ""

        '「.txt」で終わっていない場合でも自動で付加する
        ofd.AddExtension = True

        '最大幅
        int_wk_width = UBound(in_enuExtension)
        For int_i = 0 To int_wk_width
            If ReturnPath = "" Then
                ' ReturnPath is reused first to build the filter, e.g. {Csv, All} gives
                ' "CSVファイル|*.Csv|すべてのファイル|*.*", and is then overwritten with the selected file
                ' name.
                ReturnPath = P_Extension(in_enuExtension(int_i))
            Else
                ReturnPath = ReturnPath & "|" & P_Extension(in_enuExtension(int_i))
            End If
        Next
        ofd.Filter = ReturnPath

        ' The dialog result is not checked; on cancel FileName stays at its default, so the caller
        ' receives that value instead of a path.
        ofd.ShowDialog()
        ReturnPath = ofd.FileName
        ofd.Dispose()

        Return ReturnPath

    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：File Check
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：str_in_FilePass
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：OK/NG true/false
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_FileCheck(ByVal str_in_FilePass As String) As Boolean
        Dim str_wk As String = ""

        ' Dir returns the first matching name or an empty string, so a pattern with wildcards also
        ' counts as found when any file matches; it also resets the state used by later
        ' argument-less Dir calls.
        str_wk = Dir(str_in_FilePass, FileAttribute.Normal)

        If str_wk = "" Then
            Return False
        End If

        Return True
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要：SQL項目結合の制御
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：なし
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    Public Function GF_ChangeSQL_FieldUnion() As String

        ' True selects the Access dialect, where & joins strings; otherwise the SQL Server +
        ' operator is returned. The surrounding spaces let callers concatenate it between field
        ' names directly.
        If gbln_DataSourse Then
            Return " & "
        Else
            Return " + "
        End If
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　処理概要：SQL現在時刻の制御
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：なし
    '　　戻値　:現在時刻を取得するSQL関数名
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    Public Function GF_ChangeSQL_DATE()
        Dim str_wk As String = ""

        ' Returns the current-time function for the active dialect; the function has no declared
        ' type, so the result comes back as Object.
        If gbln_DataSourse Then
            str_wk = "Now()"
        Else
            str_wk = "GETDATE()"
        End If

        Return str_wk
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　処理概要：キャスティング性能を上げる為　型整形
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：in_Type enumTypeConvertEnum（int、str、date、money）
    '　　　　　：str_in_FieldItem　フィールド項目名
    '　　戻値　:str_wk　string type
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    Public Function GF_ChangeSQL_Type(ByVal str_in_FieldItem As String, ByVal in_Type As TypeConvertEnum) As String

        Dim str_wk As String = ""

        ' Each branch wraps the field in a cast and adds a trailing space, e.g. ("Price", TypeInt)
        ' gives "CInt(Price) " for Access and "CONVERT(int, Price) " for SQL Server.
        If gbln_DataSourse Then
            '   Access
            Select Case in_Type
                Case TypeConvertEnum.TypeInt
                    str_wk = "CInt(" & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeStr
                    str_wk = "Cstr(" & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeLng
                    str_wk = "CLng(" & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeDate
                    ' Access date literals are delimited by #, so str_in_FieldItem must be a date
                    ' value here, not a column name; the SQL Server branch quotes it as a string
                    ' instead.
                    str_wk = "CDate(#" & str_in_FieldItem & "#) "
            End Select
        Else
            '   SQLServer Source
            Select Case in_Type
                Case TypeConvertEnum.TypeInt
                    str_wk = "CONVERT(int, " & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeStr
                    str_wk = "CONVERT(VARCHAR, " & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeLng
                    ' TypeLng maps to int on SQL Server just as TypeInt does.
                    str_wk = "CONVERT(int, " & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeDate
                    str_wk = "CONVERT(datetime,'" & str_in_FieldItem & "') "
            End Select
        End If

        Return str_wk

    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：DB　フィールドの存在チェック
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　:str_in_TableName
    '　　　　　:str_in_FieldName
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　:True→OK / False → NG
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　機能説明　:
    '　　SQL の結果エラーが取得できるならばtrue／取得できねばFalse
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function PF_FieldCheck(ByVal str_in_TableName As String, ByVal str_in_FieldName As String) As Boolean
        Dim dbCom As New clsDB
        Dim bln_wk As Boolean = True

        Try

            ' The names are concatenated directly into the statement, so they must come from code,
            ' not from user input.
            Dim str_wk_SQL As String = " SELECT " & str_in_FieldName & " FROM " & str_in_TableName
            If dbCom.GF_DBOpen = False Then
                bln_wk = False
                Exit Try
            End If

            ' The field is considered present when GF_DBCheckExecute reports that the SELECT ran;
            ' a failed open returns False without running the query.
            If dbCom.GF_DBCheckExecute(str_wk_SQL) Then
                bln_wk = True
            Else
                bln_wk = False
            End If
            dbCom.GS_DBClose()

        Catch ex As Exception
            Err.Clear()
        End Try
        Return bln_wk

    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　:DMC_プロセスチェック
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　: True:DMC_起動していない / False: DMC_起動中
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    Public Function GF_DMC_ProcessCheck() As Boolean

        Dim dmc As System.Diagnostics.Process

        ' Stops at the first process named exactly "DMC" and reports False after showing a message
        ' with its window title; the result is True only if the loop finishes without a match.
        For Each dmc In Process.GetProcesses

            If dmc.ProcessName = "DMC" Then
                MsgBox(dmc.MainWindowTitle + " が起動中です。処理を実行できません。" + vbNewLine + "続行する為には、ソフトを終了をさせて下さい。")
                GF_DMC_ProcessCheck = False
                Exit For
            Else
                GF_DMC_ProcessCheck = True
            End If

        Next

    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　処理概要：キャスティング性能を上げる為　型整形
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：in_Type enumTypeConvertEnum（int、str、date、money）
    '　　　　　：str_in_FieldItem　フィールド項目名
    '　　戻値　:str_wk　string type
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　機能説明　:
    '　　日付型のSQL結合(切捨て)
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GF_TypeChangeSQL(ByVal str_in_FieldItem As String, ByVal in_Type As TypeConvertEnum) As String
        Dim str_wk As String = ""

        ' Produces the same text as GF_ChangeSQL_Type for every dialect and type.
        If gbln_DataSourse Then
            '   Access
            Select Case in_Type
                Case TypeConvertEnum.TypeInt
                    str_wk = "CInt(" & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeStr
                    str_wk = "Cstr(" & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeLng
                    str_wk = "CLng(" & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeDate
                    str_wk = "CDate(#" & str_in_FieldItem & "#) "
            End Select
        Else
            '   SQLServer Source
            Select Case in_Type
                Case TypeConvertEnum.TypeInt
                    str_wk = "CONVERT(int, " & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeStr
                    str_wk = "CONVERT(VARCHAR, " & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeLng
                    str_wk = "CONVERT(int, " & str_in_FieldItem & ") "
                Case TypeConvertEnum.TypeDate
                    str_wk = "CONVERT(datetime,'" & str_in_FieldItem & "') "
            End Select
        End If

        Return str_wk
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　　処理概要　：製品名取得
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　引数　：str_in_FullFileName　ファイルのフルパス
    '　　　　　：str_in_ProductName　取得した製品名（取得できない場合は空文字）
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '　　戻値　：False
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GetProductName(ByVal str_in_FullFileName As String, ByRef str_in_ProductName As String) As Boolean
        Dim bln_wk As Boolean = False
        Try
            Dim productVersion As System.Diagnostics.FileVersionInfo
            productVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(str_in_FullFileName)
            ' Any failure, such as a missing file or a file without a ProductName, falls through
            ' to the Catch and leaves an empty name.
            str_in_ProductName = productVersion.ProductName.ToString()
        Catch ex As Exception
            str_in_ProductName = ""
        End Try
        ' bln_wk is never changed, so the function returns False in every case; the name is passed
        ' back only through the ByRef argument.
        Return bln_wk
    End Function

End Module
