''' <summary>
''' Records and checks exclusive locks in TblRockInfo, so that batch jobs and per-client or
''' per-course editing on different PCs do not work on the same data at once. SetRockInfo asks
''' SearchRockInfo whether this PC already holds an identical row, and inserts one only if it does
''' not. GetRockInfo builds a WHERE clause chosen by the requested ProcType to find a conflicting
''' row and copies that row into NowRockInfo; DelRockInfo removes this PC's rows. Every query is
''' scoped to the dealer in gintHanbaitenId, and each method opens its own clsDB connection and
''' closes it in Finally. Private helpers turn a client code into an id and back, and read a
''' client's delivery and collect ids, so a RockInfo with intClientID -2 is first resolved from
''' strClientCD.
''' </summary>
Public Class clsRockInfo

    ''' <summary>
    ''' The numeric values are what the ProcType_ID column holds and what GetRockInfo splices into
    ''' its SQL. Renumbering a member therefore changes the meaning of rows already stored. The
    ''' values 2 and 3 are not assigned.
    ''' </summary>
    Public Enum ProcType
        None = 0                        'デフォルト
        Daityo = 1                      '台帳編集
        Baihai = 4                      '倍配登録
        Kyuhai = 5                      '休配登録
        SpotRenzoku = 6                 'スポット連続登録
        KokyakuCollectKindChange = 7    '顧客回収種別変更・修正
        MemoRenzoku = 8                 '連続メモ登録
        NyukinEntry = 9                 '入金登録
        MisyukinEntry = 10              '未入金登録
        SimebiUpdate = 11               '締日更新
        GetPointEdit = 12               '獲得ポイント調整
        UsePointEdit = 13               '使用ポイント登録・訂正
        ZanPointEdit = 14               '前残ポイント調整
        PointCalc = 15                  'ポイント再計算
        HaitatsuCourseChange_Org = 16   '配達コース組替(元)
        HaitatsuCourseChange_For = 17   '配達コース組替(先)
        SyukinCourseChange_Org = 18     '集金コース組替(元)
        SyukinCourseChange_For = 19     '集金コース組替(先)
        ChangeDeliveryJun = 20          '配達順変更(再計算)
        KozaMakeData = 21               '口座振替データ作成
        KozakeTakeData = 22             'クレカ引落結果取込
        ConveniNyukin = 23              'コンビニ収納取込
        LastYearComparison_ReCalc = 24  '前年対比表用データ再計算
        Tpoint_MakeData = 25            'Tポイント付与データ作成
        ZnetMap = 26                    '地図画面処理
        SeikyuReCalc = 27               '請求再計算
        MKS_DataOutput = 28             'MKS取込データ作成
    End Enum

    ''' <summary>
    ''' Serves both as the request passed to SetRockInfo, GetRockInfo and DelRockInfo and as the row
    ''' that GetRockInfo hands back. intClientID carries sentinels: 0 makes SetRockInfo and
    ''' DelRockInfo do nothing, and -2 means the id is looked up from strClientCD. Other negative
    ''' values drop the ClientID filter in DelRockInfo and in the client-level check of GetRockInfo.
    ''' An intShopID of -1 is treated specially by the Tpoint_MakeData query.
    ''' </summary>
    Public Structure RockInfo
        Dim intShopID As Integer
        Dim enmProcTypeID As ProcType
        Dim intClientID As Integer
        Dim strClientCD As String
        Dim strClientName As String
        Dim intDeliveryID As Integer
        Dim intCollectID As Integer
        Dim strPcName As String
        Dim strUserName As String
        ''' <summary>
        ''' Filled from the ADDDATE text column, which SetRockInfo writes with Format(Now, "G"), so
        ''' its layout follows the writing machine's regional date settings.
        ''' </summary>
        Dim strAddDate As String
        Dim intAuthorityID As Integer
        ''' <summary>
        ''' SetRockInfo stores 0 here and in AuthorityID. The default branch of GetRockInfo treats a
        ''' Daityo row as blocking only when UpdateJudge is nonzero, so a Daityo row as inserted by
        ''' this class does not meet that term.
        ''' </summary>
        Dim intUpdateJudge As Integer
    End Structure


    '===============================================================================
    '   機能      ：ロック情報ファイルセット関数
    '   構文      ：SetRockInfo() bool
    '   i    Info         :   RockInfo     :ロック情報
    '   戻り値    ： True:OK False:NG
    '   機能説明  ：指定されたロック情報をセットする
    '   備考      ：
    '-------------------------------------------------------------------------------
    Function SetRockInfo(ByVal Info As RockInfo) As Boolean
        ' Returns True after inserting a row, and also when there is nothing to insert
        ' (intClientID 0, or a delivery-course change with intDeliveryID -1). Returns False when
        ' this PC already holds the same lock or when any lookup, open or execute fails. Info is
        ' passed ByVal, so resolving the client id below changes only this local copy.
        Dim SQLStr As String = ""
        Dim wFld As String = ""
        Dim wVal As String = ""
        Dim clsDB As New clsDB
        Dim NowRockInfo As New RockInfo
        Dim blnResult As Boolean

        Try
            ' A client id of 0 skips the whole body, so no row is written and the method still
            ' returns True.
            If Info.intClientID <> 0 Then
                ' GetClientCDtoID returns True even when no client has that code; intClientID then
                ' stays -2 and goes on to the search and the insert.
                If Info.intClientID = -2 Then
                    blnResult = GetClientCDtoID(Info)
                    If blnResult = False Then
                        Return False
                    End If
                End If

                ' Both halves of a delivery-course change with intDeliveryID -1 end here with True
                ' and no row written.
                If (Info.enmProcTypeID = ProcType.HaitatsuCourseChange_Org) _
                    Or (Info.enmProcTypeID = ProcType.HaitatsuCourseChange_For) Then
                    If Info.intDeliveryID = -1 Then
                        Return True
                    End If
                End If

                '既存の排他設定を確認する
                SearchRockInfo(Info, blnResult)

                ' blnResult True means SearchRockInfo found a row on this PC with the same type,
                ' client, delivery and collect ids, so a second identical insert is refused with
                ' False instead of being duplicated.
                If blnResult = True Then
                    '他の排他設定あり
                    Return False
                End If

                ' wFld and wVal are built in step, with each column name paired with its value at
                ' the same position. Adding, removing or reordering one side without the other
                ' shifts every later value into the wrong column.
                wFld &= "HanbaitenId"
                wVal &= "" & gintHanbaitenId & ""

                wFld &= ",ShopID"
                wVal &= "," & Info.intShopID & ""

                wFld &= ",ProcType_ID"
                wVal &= "," & Info.enmProcTypeID & ""

                wFld &= ",ClientID"
                wVal &= "," & Info.intClientID & ""

                wFld &= ",ClientCD"
                ' ClientCD is quoted by doubling its single quotes, so a code such as A'1 goes
                ' into the statement as 'A''1'.
                wVal &= ",'" & Replace(Info.strClientCD, "'", "''") & "'"

                wFld &= ",ClientName"
                wVal &= ",'" & GF_SingleQuato(Info.strClientName) & "'"

                ' For a real client (id above 0), DeliveryId and CollectId come from the client
                ' tables and the ids in Info are ignored. Otherwise the caller's ids are stored as
                ' given; for example, client -1 with delivery 12 stores DeliveryId 12 and the
                ' caller's collect id.
                If Info.intClientID > 0 Then
                    '配達IDを取得する
                    Dim intDeliveryID As Integer = 0
                    ' A client with no TblClientDelivery row makes PF_GetDeliveryInfo fail, so no
                    ' lock can be written for that client.
                    If PF_GetDeliveryInfo(Info.intClientID, intDeliveryID) = False Then
                        Return False
                    End If

                    wFld &= ",DeliveryId"
                    wVal &= "," & intDeliveryID & ""

                    '集金IDを取得する
                    Dim intCollectID As Integer = 0
                    If PF_GetCollectInfo(Info.intClientID, intCollectID) = False Then
                        Return False
                    End If

                    wFld &= ",CollectId"
                    wVal &= "," & intCollectID & ""
                Else
                    wFld &= ",DeliveryId"
                    wVal &= "," & Info.intDeliveryID & ""
                    wFld &= ",CollectId"
                    wVal &= "," & Info.intCollectID & ""
                End If

                wFld &= ",PCNAME"
                ' PCNAME comes from gstrPCName, which SearchRockInfo, DelRockInfo and the
                ' client-level check in GetRockInfo compare against. The type-level conditions in
                ' GetRockInfo compare with Environment.MachineName instead. A PC recognises its
                ' own rows in both places only if these two hold the same text.
                wVal &= ",'" & gstrPCName & "'"

                wFld &= ",USERNAME"
                wVal &= ",'" & gstrUserId & "'"

                wFld &= ",ADDDATE"
                ' The "G" format gives the current culture's short date plus long time, and it is
                ' stored as text rather than as a date value.
                wVal &= ",'" & Microsoft.VisualBasic.Format(Now, "G") & "'"

                wFld &= ",AuthorityID"
                ' AuthorityID and UpdateJudge always start at 0 for rows written here.
                wVal &= ",0"

                wFld &= ",UpdateJudge"
                wVal &= ",0"

                SQLStr = "Insert Into TblRockInfo (" & wFld & ") Values (" & wVal & ")"

                ' The connection is opened only once the statement is complete. The Finally block
                ' calls GS_DBClose on every exit, including the early returns taken before the
                ' connection was opened.
                If clsDB.GF_DBOpen = False Then
                    Return False
                End If

                If clsDB.GF_DBExecute(SQLStr) = False Then
                    Return False
                End If
            End If

        Catch ex As Exception
            'ClientCD,PCNAMEも表示する
            Mod_MSG.GS_OkOnlyCriticalMSG("SetRockInfo()関数フェーズ1でエラーが発生しました" & vbCrLf & _
                               " ClientCD:" & Info.strClientCD & " " & "PCNAME:" & gstrPCName & vbCrLf & _
                               " ShopID:" & Info.intShopID & vbCrLf & _
                               "エラーNo:" & Err.Number & vbCrLf & _
                               "内容: " & Err.Description)

            ' Any exception is reported through Mod_MSG with the client code, PC name and shop,
            ' and is turned into False.
            Return False

        Finally
            clsDB.GS_DBClose()

        End Try

        ' Reached both after a successful insert and when intClientID was 0.
        Return True
    End Function
    '===============================================================================
    '   機能      ：ロック情報ファイル取得関数
    '   構文      ：GetRockInfo()
    '   返り値    ： True:OK False:NG
    '   機能説明  ：指定されたロック情報を取得する
    '   備考      ：
    '-------------------------------------------------------------------------------
    Function GetRockInfo(ByVal Info As RockInfo, ByRef NowRockInfo As RockInfo) As Boolean

        ' Works in two phases. The first query looks for a row whose type conflicts with
        ' Info.enmProcTypeID, using conditions chosen by type below; the first match is copied and
        ' the method returns at once. A second, client-level query runs only for Daityo,
        ' SpotRenzoku, KokyakuCollectKindChange and NyukinEntry. True means the queries ran, not
        ' that a conflict exists: a caller tells the two apart through NowRockInfo, which stays at
        ' its reset defaults when nothing matched.
        Dim strSQL As String = ""       '連結SQL文字列
        Dim clsDB As New clsDB          'DBクラス
        Dim Reader As Data.Odbc.OdbcDataReader = Nothing
        Dim blnResult As Boolean

        Try
            ' The reset matters because NowRockInfo is ByRef; without it, values left in the
            ' caller's variable from an earlier call would look like a current conflict.
            NowRockInfo.intShopID = 0
            NowRockInfo.enmProcTypeID = ProcType.None
            NowRockInfo.intClientID = 0
            NowRockInfo.strClientCD = ""
            NowRockInfo.strClientName = ""
            NowRockInfo.intDeliveryID = 0
            NowRockInfo.intCollectID = 0
            NowRockInfo.strPcName = ""
            NowRockInfo.strUserName = ""
            NowRockInfo.strAddDate = ""
            NowRockInfo.intAuthorityID = 0
            NowRockInfo.intUpdateJudge = 0

            ' Info is ByVal, so the id resolved from strClientCD is used only within this call.
            If Info.intClientID = -2 Then
                blnResult = GetClientCDtoID(Info)
                If blnResult = False Then
                    Return False
                End If
            End If

            ' The query takes the shape HanbaitenId = n And (1 = 1 ...conditions...), and the
            ' group is closed after the branches. A type that adds nothing leaves (1 = 1 ), which
            ' matches every lock row of the dealer.
            strSQL = "Select * From TblRockInfo "
            ' Every type's conditions below go inside this group, so their ORs stay under the dealer.
            strSQL &= "Where HanbaitenId = " & gintHanbaitenId & " And (1 = 1 "

            ' For these types the group stays (1 = 1 ) unless the shop test below adds terms. So
            ' for SimebiUpdate, SeikyuReCalc and MKS_DataOutput, and for Baihai or Kyuhai with a
            ' shop of 0 or less, any existing row for the dealer is a conflict.
            If Info.enmProcTypeID = ProcType.Baihai _
            Or Info.enmProcTypeID = ProcType.Kyuhai _
            Or Info.enmProcTypeID = ProcType.SimebiUpdate _
            Or Info.enmProcTypeID = ProcType.SeikyuReCalc _
            Or Info.enmProcTypeID = ProcType.MKS_DataOutput Then

                ' With a positive shop the group reads 1 = 1 AND ProcType_ID
                ' IN(24,11,21,22,23,27,28) OR (ShopID = s). Because AND binds first, a row
                ' conflicts if it is one of those dealer-wide types, or if it belongs to shop s
                ' with any type.
                If Info.intShopID > 0 And (Info.enmProcTypeID = ProcType.Baihai _
                                             Or Info.enmProcTypeID = ProcType.Kyuhai) Then
                    strSQL += " AND ProcType_ID IN(" & ProcType.LastYearComparison_ReCalc _
                                                     & "," & ProcType.SimebiUpdate _
                                                     & "," & ProcType.KozaMakeData _
                                                     & "," & ProcType.KozakeTakeData _
                                                     & "," & ProcType.ConveniNyukin _
                                                     & "," & ProcType.SeikyuReCalc _
                                                     & "," & ProcType.MKS_DataOutput _
                                                     & ") " & vbCrLf

                    strSQL &= " OR (ShopID = " & Info.intShopID & ") "
                End If

            ElseIf (Info.enmProcTypeID = ProcType.KozakeTakeData) _
                Or (Info.enmProcTypeID = ProcType.KozaMakeData) Then
                ' For these two types every row except Daityo rows conflicts, whatever its shop or
                ' client. ConveniNyukin below gets the same condition.
                strSQL &= "AND (ProcType_ID <> " & ProcType.Daityo & ")"
            ElseIf Info.enmProcTypeID = ProcType.ConveniNyukin Then
                strSQL &= "AND (ProcType_ID <> " & ProcType.Daityo & ")"

            ElseIf (Info.enmProcTypeID = ProcType.HaitatsuCourseChange_Org) _
                Or (Info.enmProcTypeID = ProcType.HaitatsuCourseChange_For) _
                Or (Info.enmProcTypeID = ProcType.ChangeDeliveryJun) Then
                ' The first term makes every row of the dealer-wide batch types a conflict. Baihai
                ' and Kyuhai then block only in the same shop, and the per-course types only on
                ' the same delivery and shop. Org and For rows block only when another machine
                ' wrote them, so one PC can hold both halves of a change on the same course.
                ' ChangeDeliveryJun, Daityo and the other per-course rows block regardless of
                ' machine.
                strSQL &= " AND (ProcType_ID = " & ProcType.SimebiUpdate
                strSQL &= "      OR ProcType_ID = " & ProcType.KozakeTakeData
                strSQL &= "      OR ProcType_ID = " & ProcType.KozaMakeData
                strSQL &= "      OR ProcType_ID = " & ProcType.ConveniNyukin
                strSQL &= "      OR ProcType_ID = " & ProcType.SeikyuReCalc
                strSQL &= "      OR ProcType_ID = " & ProcType.MKS_DataOutput
                strSQL &= "      ) " & vbCrLf

                strSQL &= "OR (ProcType_ID = " & ProcType.Baihai
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.Kyuhai
                strSQL &= " AND ShopID = " & Info.intShopID & ") "

                strSQL &= "OR (ProcType_ID = " & ProcType.HaitatsuCourseChange_Org
                ' Uses the caller's intDeliveryID directly; unlike the default branch, no lookup
                ' from the client is done here.
                strSQL &= " AND DeliveryId = " & Info.intDeliveryID
                strSQL &= " AND ShopID = " & Info.intShopID
                strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "
                strSQL &= "OR (ProcType_ID = " & ProcType.HaitatsuCourseChange_For
                strSQL &= " AND DeliveryId = " & Info.intDeliveryID
                strSQL &= " AND ShopID = " & Info.intShopID
                strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "
                strSQL &= "OR (ProcType_ID = " & ProcType.ChangeDeliveryJun
                strSQL &= " AND DeliveryId = " & Info.intDeliveryID
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.Daityo
                strSQL &= " AND DeliveryId = " & Info.intDeliveryID
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.SpotRenzoku
                strSQL &= " AND DeliveryId = " & Info.intDeliveryID
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.NyukinEntry
                strSQL &= "  AND DeliveryId = " & Info.intDeliveryID
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.KokyakuCollectKindChange
                strSQL &= " AND DeliveryId = " & Info.intDeliveryID
                strSQL &= " AND ShopID = " & Info.intShopID & ") "

                '別PCの地図画面処理とのロック
                strSQL &= "OR ((DeliveryID = " & Info.intDeliveryID
                ' A ZnetMap row on the same delivery from another machine blocks whatever its
                ' shop, since this term has no ShopID test.
                strSQL &= " ) AND (PCNAME <> '" & Environment.MachineName & "') AND (ProcType_ID = " & ProcType.ZnetMap & ")) "
            ElseIf (Info.enmProcTypeID = ProcType.SyukinCourseChange_Org) _
                Or (Info.enmProcTypeID = ProcType.SyukinCourseChange_For) Then
                ' Mirrors the delivery-course branch but matches on CollectID. Here NyukinEntry
                ' and KokyakuCollectKindChange rows block across the whole shop, not just on the
                ' same collect id.
                strSQL &= " AND (ProcType_ID = " & ProcType.SimebiUpdate
                strSQL &= "      OR ProcType_ID = " & ProcType.KozakeTakeData
                strSQL &= "      OR ProcType_ID = " & ProcType.KozaMakeData
                strSQL &= "      OR ProcType_ID = " & ProcType.ConveniNyukin
                strSQL &= "      OR ProcType_ID = " & ProcType.SeikyuReCalc
                strSQL &= "      OR ProcType_ID = " & ProcType.MKS_DataOutput
                strSQL &= "      ) " & vbCrLf

                strSQL &= "OR (ProcType_ID = " & ProcType.Baihai
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.Kyuhai
                strSQL &= " AND ShopID = " & Info.intShopID & ") "

                strSQL &= "OR (ProcType_ID = " & ProcType.SyukinCourseChange_Org
                strSQL &= " AND CollectID = " & Info.intCollectID
                strSQL &= " AND ShopID = " & Info.intShopID
                strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "
                strSQL &= "OR (ProcType_ID = " & ProcType.SyukinCourseChange_For
                strSQL &= " AND CollectID = " & Info.intCollectID
                strSQL &= " AND ShopID = " & Info.intShopID
                strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "
                strSQL &= "OR (ProcType_ID = " & ProcType.Daityo
                strSQL &= " AND CollectID = " & Info.intCollectID
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.SpotRenzoku
                strSQL &= " AND CollectID = " & Info.intCollectID
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.NyukinEntry
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.KokyakuCollectKindChange
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.ConveniNyukin
                strSQL &= " AND CollectID = " & Info.intCollectID
                strSQL &= " AND ShopID = " & Info.intShopID & ") "

                '別PCの地図画面処理とのロック
                strSQL &= "OR ((CollectID = " & Info.intCollectID
                strSQL &= " ) AND (PCNAME <> '" & Environment.MachineName & "') AND (ProcType_ID = " & ProcType.ZnetMap & ")) "
            ElseIf Info.enmProcTypeID = ProcType.LastYearComparison_ReCalc Then

                ' Only rows of these five types block, across every shop and client; per-client
                ' and per-course locks never stop this recalculation.
                strSQL += "AND ProcType_ID IN(" & ProcType.SimebiUpdate _
                                                & "," & ProcType.Baihai _
                                                & "," & ProcType.Kyuhai _
                                                & "," & ProcType.LastYearComparison_ReCalc _
                                                & "," & ProcType.SeikyuReCalc _
                                                & ") "

            ElseIf Info.enmProcTypeID = ProcType.Tpoint_MakeData Then
                strSQL += "AND ProcType_ID IN(" & ProcType.SimebiUpdate _
                                                 & "," & ProcType.Baihai _
                                                 & "," & ProcType.Kyuhai _
                                                 & "," & ProcType.SeikyuReCalc _
                                                 & "," & ProcType.MKS_DataOutput _
                                                 & ") " & vbCrLf

                ' Shop -1 stands for the whole dealer, so any Tpoint_MakeData row blocks it. A
                ' single shop is blocked only by a Tpoint_MakeData row for shop -1 or for itself;
                ' for shop 5, a row with ShopID 3 does not match, while one with ShopID -1 or 5
                ' does.
                If Info.intShopID = -1 Then
                    strSQL &= "OR (ProcType_ID = " & ProcType.Tpoint_MakeData & ")"
                Else
                    strSQL &= "OR (ProcType_ID = " & ProcType.Tpoint_MakeData _
                               & " And ShopID In (-1," & Info.intShopID & "))"
                End If

            ElseIf Info.enmProcTypeID = ProcType.ZnetMap Then
                '地図画面処理
                strSQL &= " AND (ProcType_ID = " & ProcType.SimebiUpdate
                strSQL &= "      OR ProcType_ID = " & ProcType.KozakeTakeData
                strSQL &= "      OR ProcType_ID = " & ProcType.KozaMakeData
                strSQL &= "      OR ProcType_ID = " & ProcType.ConveniNyukin
                strSQL &= "      OR ProcType_ID = " & ProcType.SeikyuReCalc
                strSQL &= "      OR ProcType_ID = " & ProcType.MKS_DataOutput
                strSQL &= "      ) " & vbCrLf

                '倍配登録とのロック
                strSQL &= "OR (ProcType_ID = " & ProcType.Baihai & ") "

                '休配登録とのロック
                strSQL &= "OR (ProcType_ID = " & ProcType.Kyuhai & ") "

                ' After the dealer-wide group and any Baihai or Kyuhai row in any shop, the course
                ' terms come from intDeliveryID when it is above 0, otherwise from intCollectID
                ' when that is above 0. With neither set, only the first three terms apply. None
                ' of these terms test ShopID.
                If Info.intDeliveryID > 0 Then
                    '配達コースへのロック
                    strSQL &= "OR (ProcType_ID = " & ProcType.HaitatsuCourseChange_Org
                    strSQL &= " AND DeliveryId = " & Info.intDeliveryID
                    strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "
                    strSQL &= "OR (ProcType_ID = " & ProcType.HaitatsuCourseChange_For
                    strSQL &= " AND DeliveryId = " & Info.intDeliveryID
                    strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "

                    strSQL &= "OR (ProcType_ID = " & ProcType.ChangeDeliveryJun
                    strSQL &= " AND DeliveryId = " & Info.intDeliveryID & ") "

                    strSQL &= "OR (ProcType_ID = " & ProcType.Daityo
                    strSQL &= " AND DeliveryId = " & Info.intDeliveryID & ") "

                    strSQL &= "OR (ProcType_ID = " & ProcType.SpotRenzoku
                    strSQL &= " AND DeliveryId = " & Info.intDeliveryID & ") "

                    strSQL &= "OR (ProcType_ID = " & ProcType.NyukinEntry
                    strSQL &= "  AND DeliveryId = " & Info.intDeliveryID & ") "

                    strSQL &= "OR (ProcType_ID = " & ProcType.KokyakuCollectKindChange
                    strSQL &= " AND DeliveryId = " & Info.intDeliveryID & ") "

                    '別PCの地図画面処理とのロック
                    strSQL &= "OR ((DeliveryID = " & Info.intDeliveryID
                    strSQL &= " ) AND (PCNAME <> '" & Environment.MachineName & "') AND (ProcType_ID = " & ProcType.ZnetMap & ")) "
                ElseIf Info.intCollectID > 0 Then
                    '集金コースへのロック
                    strSQL &= "OR (ProcType_ID = " & ProcType.SyukinCourseChange_Org
                    strSQL &= " AND CollectID = " & Info.intCollectID
                    strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "
                    strSQL &= "OR (ProcType_ID = " & ProcType.SyukinCourseChange_For
                    strSQL &= " AND CollectID = " & Info.intCollectID
                    strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "

                    strSQL &= "OR (ProcType_ID = " & ProcType.Daityo
                    strSQL &= " AND CollectID = " & Info.intCollectID & ") "
                    strSQL &= "OR (ProcType_ID = " & ProcType.SpotRenzoku
                    strSQL &= " AND CollectID = " & Info.intCollectID & ") "
                    ' In the collect case, NyukinEntry and KokyakuCollectKindChange rows block for
                    ' the whole dealer, with no collect or shop test.
                    strSQL &= "OR (ProcType_ID = " & ProcType.NyukinEntry & ") "
                    strSQL &= "OR (ProcType_ID = " & ProcType.KokyakuCollectKindChange & ") "
                    strSQL &= "OR (ProcType_ID = " & ProcType.ConveniNyukin
                    strSQL &= " AND CollectID = " & Info.intCollectID & ") "

                    '別PCの地図画面処理とのロック
                    strSQL &= "OR ((CollectID = " & Info.intCollectID
                    strSQL &= " ) AND (PCNAME <> '" & Environment.MachineName & "') AND (ProcType_ID = " & ProcType.ZnetMap & ")) "

                End If

            ElseIf Info.enmProcTypeID = ProcType.MKS_DataOutput Then

                '2015.03.04 LINEユーザー情報取込後にデータ破損してデータ出力を行わないように制限
                strSQL += "AND ProcType_ID IN(" & ProcType.SimebiUpdate _
                                                & "," & ProcType.Baihai _
                                                & "," & ProcType.Kyuhai _
                                                & "," & ProcType.SeikyuReCalc _
                                                & "," & ProcType.MKS_DataOutput _
                                                & ") "

            Else

                ' Reached by the per-client types such as Daityo, SpotRenzoku,
                ' KokyakuCollectKindChange, NyukinEntry, MemoRenzoku and the point edits, and by
                ' None. Dealer-wide batch rows always block; Baihai and Kyuhai block only in the
                ' same shop.
                strSQL &= " AND (ProcType_ID = " & ProcType.SimebiUpdate
                strSQL &= "      OR ProcType_ID = " & ProcType.KozakeTakeData
                strSQL &= "      OR ProcType_ID = " & ProcType.KozaMakeData
                strSQL &= "      OR ProcType_ID = " & ProcType.ConveniNyukin
                strSQL &= "      OR ProcType_ID = " & ProcType.SeikyuReCalc
                strSQL &= "      OR ProcType_ID = " & ProcType.MKS_DataOutput
                strSQL &= ") "

                strSQL &= "OR (ProcType_ID = " & ProcType.Baihai
                strSQL &= " AND ShopID = " & Info.intShopID & ") "
                strSQL &= "OR (ProcType_ID = " & ProcType.Kyuhai
                strSQL &= " AND ShopID = " & Info.intShopID & ") "

                ' A Daityo row for the same client and shop blocks only when its UpdateJudge is
                ' nonzero.
                strSQL &= "OR ((ProcType_ID = " & ProcType.Daityo
                strSQL &= ") AND (UpdateJudge <> 0) AND (ClientID = " & Info.intClientID
                strSQL &= ") AND (ShopID = " & Info.intShopID & ")) "

                ' The client's delivery id is looked up rather than taken from Info. When the
                ' client has no TblClientDelivery row, the lookup fails and this call returns
                ' False before any query runs.
                Dim intDeliveryID As Integer = 0
                If PF_GetDeliveryInfo(Info.intClientID, intDeliveryID) = False Then
                    Return False
                End If

                ' Course-change and reorder rows on the client's delivery course in the same shop
                ' block only when another machine wrote them.
                strSQL &= "OR ((DeliveryID = " & intDeliveryID
                strSQL &= " ) AND (ShopID = " & Info.intShopID
                strSQL &= ")  AND (PCNAME <> '" & Environment.MachineName
                strSQL &= "') AND (ProcType_ID In ("
                strSQL &= ProcType.HaitatsuCourseChange_Org & ","
                strSQL &= ProcType.HaitatsuCourseChange_For & ","
                strSQL &= ProcType.ChangeDeliveryJun & "))) "

                ' Another machine's KokyakuCollectKindChange or NyukinEntry row for this client
                ' and shop blocks; this machine's own rows of those types do not.
                strSQL &= " OR (ProcType_ID = " & ProcType.KokyakuCollectKindChange
                strSQL &= " AND ShopID = " & Info.intShopID
                strSQL &= " AND ClientID = " & Info.intClientID
                strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "

                strSQL &= " OR (ProcType_ID = " & ProcType.NyukinEntry
                strSQL &= " AND ShopID = " & Info.intShopID
                strSQL &= " AND ClientID = " & Info.intClientID
                strSQL &= " AND PCNAME <> '" & Environment.MachineName & "') "

                ' The collect id also comes from the client tables, and a failed lookup returns
                ' False before the query is run.
                Dim intCollectID As Integer = 0
                If PF_GetCollectInfo(Info.intClientID, intCollectID) = False Then
                    Return False
                End If

                strSQL &= "OR ((CollectID = " & intCollectID
                strSQL &= " ) AND (ShopID = " & Info.intShopID
                strSQL &= ")  AND (PCNAME <> '" & Environment.MachineName
                strSQL &= "') AND (ProcType_ID In ("
                strSQL &= ProcType.SyukinCourseChange_Org & ","
                strSQL &= ProcType.SyukinCourseChange_For & "))) "

                ' ZnetMap rows on the client's delivery from another machine block in any shop.
                strSQL &= "OR ((DeliveryID = " & intDeliveryID
                strSQL &= " ) AND (PCNAME <> '" & Environment.MachineName
                strSQL &= "') AND (ProcType_ID = " & ProcType.ZnetMap & ")) "

            End If
            ' Closes the group opened after HanbaitenId. Each branch above must leave its own
            ' parentheses balanced; otherwise the statement fails and the exception path returns
            ' False.
            strSQL &= ") "

            If clsDB.GF_DBOpen = False Then
                Return False
            End If

            ' GF_DBReader fills Reader through its ByRef argument; when it returns False nothing
            ' was read and the method returns False.
            If clsDB.GF_DBReader(strSQL, Reader) = False Then
                Return False
            End If

            ' Only the first matching row is copied. ClientCD, ClientName, DeliveryId and
            ' CollectId are not read in this phase and stay at their reset values. Returning from
            ' inside Try still runs Finally, which closes the reader and the connection.
            While Reader.Read
                NowRockInfo.intShopID = CInt(Reader("ShopID"))
                NowRockInfo.enmProcTypeID = CInt(Reader("ProcType_ID"))
                NowRockInfo.intClientID = CInt(Reader("ClientID"))
                NowRockInfo.strPcName = CStr(Reader("PCNAME"))
                NowRockInfo.strUserName = CStr(Reader("USERNAME"))
                NowRockInfo.strAddDate = CStr(Reader("ADDDATE"))
                NowRockInfo.intAuthorityID = CInt(Reader("AuthorityID"))
                NowRockInfo.intUpdateJudge = CInt(Reader("UpdateJudge"))
                Return True
            End While

            ' The reader and connection are closed here because the same clsDB object and Reader
            ' variable are reused for the client-level query; Finally closes them again at the
            ' end.
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()

            ' Every other type stops here with NowRockInfo still at its defaults, meaning no
            ' conflict was found.
            If (Info.enmProcTypeID = ProcType.Daityo) _
                Or (Info.enmProcTypeID = ProcType.SpotRenzoku) _
                Or (Info.enmProcTypeID = ProcType.KokyakuCollectKindChange) _
                Or (Info.enmProcTypeID = ProcType.NyukinEntry) Then
                '顧客単位の排他を確認する
            Else
                Return True
            End If

            strSQL = "Select * From TblRockInfo "
            strSQL &= "Where HanbaitenId = " & gintHanbaitenId & " "
            ' A negative client id drops the ClientID filter, so a row for any client of the
            ' dealer can match.
            If Info.intClientID >= 0 Then
                strSQL &= "And ClientID = " & Info.intClientID & " "
            End If
            '排他タイプが異なる場合
            '＊注意：PCNameの前後に絶対に空白を入れてはいけない
            strSQL &= "And ((PCNAME = '" & gstrPCName & "' And ProcType_ID <> " & Info.enmProcTypeID & "  ) "
            strSQL &= "Or (PCNAME <> '" & gstrPCName & "')) "
            If clsDB.GF_DBOpen = False Then
                Return False
            End If

            If clsDB.GF_DBReader(strSQL, Reader) = False Then
                Return False
            End If

            While Reader.Read
                NowRockInfo.intShopID = CInt(Reader("ShopID"))
                NowRockInfo.enmProcTypeID = CInt(Reader("ProcType_ID"))
                NowRockInfo.intClientID = CInt(Reader("ClientID"))
                NowRockInfo.strClientCD = CStr(Reader("ClientCD"))
                NowRockInfo.strClientName = CStr(Reader("ClientName"))
                NowRockInfo.intDeliveryID = CInt(Reader("DeliveryId"))
                NowRockInfo.intCollectID = CInt(Reader("CollectId"))
                NowRockInfo.strPcName = CStr(Reader("PCNAME"))
                NowRockInfo.strUserName = CStr(Reader("USERNAME"))
                NowRockInfo.strAddDate = CStr(Reader("ADDDATE"))
                NowRockInfo.intAuthorityID = CInt(Reader("AuthorityID"))
                NowRockInfo.intUpdateJudge = CInt(Reader("UpdateJudge"))

                ' When the stored row has no client code, the code and name are looked up with the
                ' requested Info.intClientID. That id equals the row's ClientID whenever the
                ' ClientID filter above was applied.
                If Trim(NowRockInfo.strClientCD) = "" Then
                    blnResult = GetClientIDtoCD(Info)
                    If blnResult = False Then
                        Return False
                    End If
                    NowRockInfo.strClientCD = Info.strClientCD
                    NowRockInfo.strClientName = Info.strClientName
                End If

                ' Only the first matching row is reported.
                Exit While
            End While

        Catch ex As Exception
            Mod_MSG.GS_OkOnlyCriticalMSG("GetRockInfo()関数フェーズ1でエラーが発生しました" & vbCrLf & _
                               "エラーNo:" & Err.Number & vbCrLf & _
                               "内容: " & Err.Description)
            Return False

        Finally
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()

        End Try

        ' True is returned whether or not a row matched.
        Return True
    End Function

    '===============================================================================
    '   機能      ：ロック情報ファイル検索関数
    '   構文      ：SearchRockInfo() bool
    '   i    Info         :   RockInfo     :ロック情報
    '   戻り値    ： True:OK False:NG
    '   機能説明  ：指定されたロック情報が存在するか検索する
    '   備考      ：
    '-------------------------------------------------------------------------------
    Function SearchRockInfo(ByVal Info As RockInfo, ByRef blnResult As Boolean) As Boolean
        ' Tests whether this PC (gstrPCName) already holds a row with exactly the same type,
        ' client id, delivery id and collect id; the shop is not compared. For a client above 0,
        ' the delivery and collect ids are looked up the same way SetRockInfo does before
        ' inserting, so the search matches the row SetRockInfo would write. The answer goes to
        ' blnResult, while the return value reports whether the query could run.
        Dim SQLStr As String = ""
        Dim clsDB As New clsDB
        Dim Reader As Data.Odbc.OdbcDataReader = Nothing

        Try
            SQLStr = "Select * From TblRockInfo "
            SQLStr &= "Where HanbaitenId = " & gintHanbaitenId & " "
            SQLStr &= "And ProcType_ID = " & Info.enmProcTypeID & " "
            SQLStr &= "And ClientID = " & Info.intClientID & " "

            If Info.intClientID > 0 Then
                Dim intDeliveryID As Integer = 0
                If PF_GetDeliveryInfo(Info.intClientID, intDeliveryID) = False Then
                    Return False
                End If
                SQLStr &= "And DeliveryID = " & intDeliveryID & " "
                Dim intCollectID As Integer = 0
                If PF_GetCollectInfo(Info.intClientID, intCollectID) = False Then
                    Return False
                End If
                SQLStr &= "And CollectID = " & intCollectID & " "
            Else
                SQLStr &= "And DeliveryID = " & Info.intDeliveryID & " "
                SQLStr &= "And CollectID = " & Info.intCollectID & " "
            End If

            SQLStr &= "And PCNAME = '" & gstrPCName & "' "

            If clsDB.GF_DBOpen = False Then
                Return False
            End If

            If clsDB.GF_DBReader(SQLStr, Reader) = False Then
                Return False
            End If

            ' Exit Function leaves without reaching Return True, so when a row is found the
            ' function's own result is the Boolean default False, and only blnResult carries the
            ' answer. Finally still closes the reader and the connection.
            While Reader.Read
                blnResult = True
                Exit Function
            End While

            ' When a lookup or the query fails earlier, blnResult is not written at all and keeps
            ' whatever value the caller passed in.
            blnResult = False

        Catch ex As Exception
            Mod_MSG.GS_OkOnlyCriticalMSG("SearchRockInfo()関数フェーズ1でエラーが発生しました" & vbCrLf & _
                              " ShopID:" & Info.intShopID & " " & _
                              "ClientID:" & Info.intClientID & " " & _
                              "PCNAME:" & gstrPCName & vbCrLf & _
                              "エラーNo:" & Err.Number & vbCrLf & _
                              "内容: " & Err.Description)
            Return False

        Finally
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()

        End Try

        Return True
    End Function

    '===============================================================================
    '   機能      ：ロック情報ファイル削除関数
    '   構文      ：DelRockInfo() bool
    '   i    Info         :   RockInfo     :ロック情報
    '   戻り値    ： True:OK False:NG
    '   機能説明  ：指定されたロック情報をPKとしてデータを削除する
    '   備考      ：
    '-------------------------------------------------------------------------------
    Function DelRockInfo(ByVal Info As RockInfo) As Boolean
        ' Deletes only rows written by this PC for the dealer. Each further filter is added only
        ' when its field is set: shop above 0, client 0 or above, delivery above 0, and type other
        ' than None. For example, client -1 with shop 0, delivery 0 and type None leaves only the
        ' dealer and PC filters, so every lock this PC holds is removed.
        Dim SQLStr As String = ""
        Dim clsDB As New clsDB
        Dim blnResult As Boolean

        Try
            ' A client id of 0 deletes nothing and returns True.
            If Info.intClientID <> 0 Then
                If Info.intClientID = -2 Then
                    blnResult = GetClientCDtoID(Info)
                    If blnResult = False Then
                        Return False
                    End If
                End If

                SQLStr = "Delete From TblRockInfo "
                SQLStr &= "Where HanbaitenId = " & gintHanbaitenId & " "
                SQLStr &= "And PCNAME = '" & gstrPCName & "' "

                If Info.intShopID > 0 Then
                    SQLStr &= "And ShopID = " & Info.intShopID & " "
                End If
                If Info.intClientID >= 0 Then
                    SQLStr &= "And ClientID = " & Info.intClientID & " "
                End If
                ' The collect filter is considered only when a delivery id above 0 is given. With
                ' a client above 0, both ids come from the client tables, and the looked-up
                ' collect id is applied only if the caller's intCollectID is above 0. For example,
                ' client 10 with delivery 1 and collect 0 filters on the client's delivery id
                ' only.
                If Info.intDeliveryID > 0 Then
                    If Info.intClientID > 0 Then
                        Dim intDeliveryID As Integer = 0
                        If PF_GetDeliveryInfo(Info.intClientID, intDeliveryID) = False Then
                            Return False
                        End If
                        SQLStr &= "And DeliveryID = " & intDeliveryID & " "
                        'ClientIDがある場合にCollectIDを取得する
                        Dim intCollecID As Integer = 0
                        If PF_GetCollectInfo(Info.intClientID, intCollecID) = False Then
                            Return False
                        End If
                        If Info.intCollectID > 0 Then
                            SQLStr &= "And CollectID = " & intCollecID & " "
                        End If
                    Else
                        SQLStr &= "And DeliveryID = " & Info.intDeliveryID & " "
                        If Info.intCollectID > 0 Then
                            SQLStr &= "And CollectID = " & Info.intCollectID & " "
                        End If
                    End If
                End If
                ' With None, rows of every type that match the other filters are deleted.
                If Info.enmProcTypeID <> ProcType.None Then
                    SQLStr &= "And ProcType_ID = " & Info.enmProcTypeID & " "
                End If

                If clsDB.GF_DBOpen = False Then
                    Return False
                End If

                If clsDB.GF_DBExecute(SQLStr) = False Then
                    Return False
                End If

            End If

        Catch ex As Exception
            Mod_MSG.GS_OkOnlyCriticalMSG("DelRockInfo()関数フェーズ1でエラーが発生しました" & vbCrLf & _
                              " PCNAME:" & gstrPCName & " " & _
                              "ClientID:" & Info.intShopID & " " & _
                              "DeliveryID:" & Info.intClientID & " " & _
                              "CollectID:" & Info.intCollectID & vbCrLf & _
                              "エラーNo:" & Err.Number & vbCrLf & _
                              "内容: " & Err.Description)
            ' Any exception is reported through Mod_MSG and returned as False.
            Return False

        Finally
            ' No reader is used here, so only the connection needs closing.
            clsDB.GS_DBClose()

        End Try

        Return True
    End Function
    '===============================================================================
    '   機能      ：得意先ID取得関数
    '   構文      ：GetClientCDtoID(ByRef Info As RockInfo) bool
    '   返り値    ：True:OK False:NG
    '   機能説明  ：
    '   備考      ：
    '-------------------------------------------------------------------------------
    Private Function GetClientCDtoID(ByRef Info As RockInfo) As Boolean

        ' Looks up ClientID in TblClient by dealer and client code, and writes the first match
        ' into Info, which is ByRef so the caller's copy changes. When no client has the code,
        ' Info is left as it was and the function still returns True.
        Dim strSQL As String = ""       '連結SQL文字列
        Dim clsDB As New clsDB          'DBクラス
        Dim Reader As Data.Odbc.OdbcDataReader = Nothing

        Try
            strSQL = "Select ClientID From TblClient "
            strSQL &= "Where HanbaitenId = " & gintHanbaitenId & " "
            strSQL &= "And ClientCD = '" & Replace(Info.strClientCD, "'", "''") & "' "

            If clsDB.GF_DBOpen = False Then
                Return False
            End If

            If clsDB.GF_DBReader(strSQL, Reader) = False Then
                Return False
            End If

            While Reader.Read
                Info.intClientID = CInt(Reader("ClientID"))
                Exit While
            End While

        Catch ex As Exception
            Mod_MSG.GS_OkOnlyCriticalMSG("GetClientCDtoID()関数フェーズ1でエラーが発生しました" & vbCrLf & _
                                " ClientCD:" & Info.strClientCD & _
                              "エラーNo:" & Err.Number & vbCrLf & _
                              "内容: " & Err.Description)
            Return False

        Finally
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()

        End Try

        Return True
    End Function

    Private Function GetClientIDtoCD(ByRef Info As RockInfo) As Boolean

        ' Works the other way from GetClientCDtoID: fills strClientCD and strClientName in the
        ' ByRef Info from the client with intClientID in this dealer. When no row matches, those
        ' fields are left untouched and the function returns True.
        Dim strSQL As String = ""       '連結SQL文字列
        Dim clsDB As New clsDB          'DBクラス
        Dim Reader As Data.Odbc.OdbcDataReader = Nothing

        Try
            strSQL = "Select ClientCD,ClientName From TblClient "
            strSQL &= "Where HanbaitenId = " & gintHanbaitenId & " "
            strSQL &= "And ClientID = " & Info.intClientID & " "

            If clsDB.GF_DBOpen = False Then
                Return False
            End If

            If clsDB.GF_DBReader(strSQL, Reader) = False Then
                Return False
            End If

            While Reader.Read
                Info.strClientCD = CStr(Reader("ClientCD"))
                Info.strClientName = CStr(Reader("ClientName"))
                Exit While
            End While

        Catch ex As Exception
            Mod_MSG.GS_OkOnlyCriticalMSG("GetClientIDtoCD()関数フェーズ1でエラーが発生しました" & vbCrLf & _
                                " ClientID:" & Info.intClientID & _
                              "エラーNo:" & Err.Number & vbCrLf & _
                              "内容: " & Err.Description)
            Return False

        Finally
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Maps a ProcType to the label shown for it; a value with no case here, such as 2 or 3, yields
    ''' an empty string.
    ''' </summary>
    Public Function GetProcTypeName(ByVal Info As ProcType) As String
        Dim strProcTypeName As String = ""

        Select Case Info
            Case ProcType.None
                strProcTypeName = "（未対象）"
            Case ProcType.Daityo
                strProcTypeName = "台帳編集"
            ' Both halves of a course change share one label.
            Case ProcType.HaitatsuCourseChange_Org, ProcType.HaitatsuCourseChange_For
                strProcTypeName = "配達コース組替"
            Case ProcType.SyukinCourseChange_Org, ProcType.SyukinCourseChange_For
                strProcTypeName = "集金コース組替"
            Case ProcType.Baihai
                strProcTypeName = "倍配登録"
            Case ProcType.Kyuhai
                strProcTypeName = "休配登録"
            Case ProcType.SpotRenzoku
                strProcTypeName = "スポット連続登録"
            Case ProcType.KokyakuCollectKindChange
                strProcTypeName = "顧客回収種別変更・修正"
            Case ProcType.MemoRenzoku
                strProcTypeName = "連続メモ登録"
            Case ProcType.NyukinEntry
                strProcTypeName = "入金登録"
            Case ProcType.MisyukinEntry
                strProcTypeName = "未収金登録"
            Case ProcType.SimebiUpdate
                strProcTypeName = "締日更新"
                '過去参照FLG対応
                Dim blnKakoSansyoFLG As Boolean = False
                GetKakoSansyoFLG(blnKakoSansyoFLG)
                If blnKakoSansyoFLG Then
                    strProcTypeName = "過去参照"
                End If
            Case ProcType.GetPointEdit
                strProcTypeName = "獲得ポイント調整"
            Case ProcType.UsePointEdit
                strProcTypeName = "使用ポイント登録・訂正"
            Case ProcType.ZanPointEdit
                strProcTypeName = "前残ポイント調整"
            Case ProcType.PointCalc
                strProcTypeName = "ポイント再計算"
            Case ProcType.ChangeDeliveryJun
                strProcTypeName = "配達順変更"
            Case ProcType.KozaMakeData
                strProcTypeName = "口座引落依頼作成"
            Case ProcType.KozakeTakeData
                strProcTypeName = "口座引落結果取込"
            Case ProcType.ConveniNyukin
                strProcTypeName = "コンビニ収納取込"
            Case ProcType.LastYearComparison_ReCalc
                strProcTypeName = "前年対比表用データ再計算"
            Case ProcType.Tpoint_MakeData
                strProcTypeName = "Tポイント付与データ作成"
            Case ProcType.ZnetMap
                strProcTypeName = "地図画面処理"
            Case ProcType.SeikyuReCalc
                strProcTypeName = "請求再計算"
            Case ProcType.MKS_DataOutput
                strProcTypeName = "LINEアプリ連携データ出力"
        End Select

        Return strProcTypeName

    End Function

    '===============================================================================
    '   機能      ：配達ID取得関数
    '   理由      ：必要もない関数実行によるシステム負荷を軽減しＤＢの件数を抑える為
    '-------------------------------------------------------------------------------
    Private Function PF_GetDeliveryInfo(ByVal intClientID As Integer, _
     ByRef intDeliveryID As Integer) As Boolean

        ' Reads the client's DeliveryId from TblClientDelivery; this query has no dealer filter,
        ' and only the first row is used.
        Dim strSQL As String
        Dim clsDB As New clsDB
        Dim Reader As Data.Odbc.OdbcDataReader = Nothing

        strSQL = ""
        ' Preset to 0 so that every failure path leaves 0 in the ByRef result.
        intDeliveryID = 0

        'SQL文の作成
        strSQL = "SELECT DeliveryId FROM TblClientDelivery "
        strSQL = strSQL & "WHERE ClientID = " & intClientID

        'DB接続
        If clsDB.GF_DBOpen = False Then
            Return False
        End If


        Try
            If clsDB.GF_DBReader(strSQL, Reader) = False Then
                clsDB.GS_DBClose()
                Return False
            End If

            'データ設定
            Reader.Read()
            ' The result of Read is not checked. When the client has no row, reading the column
            ' throws, the Catch returns False, and callers such as SetRockInfo then fail as well.
            intDeliveryID = GS_NullToIIf(Reader("DeliveryId"), 0)
            ' Exit Try jumps to Finally and then on to Return True.
            Exit Try

        Catch ex As Exception
            ' Errors here are cleared without a message, so the caller sees only False.
            Err.Clear()
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()
            Return False
        Finally
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()
        End Try

        Return True
    End Function

    '===============================================================================
    '   機能      ：集金ID取得関数
    '-------------------------------------------------------------------------------
    Private Function PF_GetCollectInfo(ByVal intClientID As Integer, _
         ByRef intCollectID As Integer) As Boolean

        ' Reads CollectId from TblClient for the client, skipping rows whose DEL_FLG is not 0. No
        ' dealer filter applies. A deleted or missing client makes the unchecked read of the
        ' column throw, and the function returns False.
        Dim strSQL As String
        Dim clsDB As New clsDB
        Dim Reader As Data.Odbc.OdbcDataReader = Nothing

        strSQL = ""
        intCollectID = 0

        'SQL文の作成
        strSQL = "SELECT CollectId FROM TblClient "
        strSQL = strSQL & "WHERE ClientID = " & intClientID & " "
        strSQL = strSQL & "AND DEL_FLG = 0"

        'DB接続
        If clsDB.GF_DBOpen = False Then
            Return False
        End If


        Try
            If clsDB.GF_DBReader(strSQL, Reader) = False Then
                clsDB.GS_DBClose()
                Return False
            End If

            'データ設定
            Reader.Read()
            intCollectID = GS_NullToIIf(Reader("CollectId"), 0)
            Exit Try

        Catch ex As Exception
            Err.Clear()
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()
            Return False
        Finally
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()
        End Try

        Return True
    End Function

    '===============================================================================
    '   機能      ：過去対応日付参照FLG取得処理
    '   構文      ：GetKakoSansyoFLG()
    '               引数説明
    '   返り値    ：True      ： 処理成功
    '                  False     ： 処理失敗
    '   機能説明  ：
    '   備考      ：
    '-------------------------------------------------------------------------------
    Private Function GetKakoSansyoFLG(ByRef blnKakoSansyoFLG As Boolean) As Boolean

        ' Reads KakoSansyoFLG for the current dealer from SysSettingData. Only a first-row value
        ' of "1" sets the flag; "0", any other value, or no row at all leaves it False.
        Dim clsDB As New clsDB
        Dim Reader As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""

        Dim strKakoSansyoFlg As String = "0"

        Try
            ' Set before any database work so that every failure path, including a failed open,
            ' leaves False.
            blnKakoSansyoFLG = False

            'SQL文の作成
            strSQL = "SELECT KakoSansyoFLG FROM SysSettingData WHERE HanbaitenID = " & gintHanbaitenId

            If clsDB.GF_DBOpen = False Then
                Return False
            End If

            If clsDB.GF_DBReader(strSQL, Reader) = False Then
                Return False
            End If

            While Reader.Read
                'データ設定
                strKakoSansyoFlg = Reader("KakoSansyoFLG")
                Exit While
            End While

            If strKakoSansyoFlg = "1" Then
                blnKakoSansyoFLG = True
            Else
                blnKakoSansyoFLG = False
            End If

        Catch ex As Exception
            Mod_MSG.GS_OkOnlyCriticalMSG("GetKakoSansyoFLG関数でエラーが発生しました" & vbCrLf & _
                            "エラーNo:" & Err.Number & vbCrLf & _
                            "内容: " & Err.Description)
            Return False
        Finally
            clsDB.GS_DRClose(Reader)
            clsDB.GS_DBClose()

        End Try

        Return True
    End Function
End Class
