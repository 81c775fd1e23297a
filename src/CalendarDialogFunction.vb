''' <summary>
''' Builds month-by-month calendar tables with holidays, substitute holidays and in-between holidays
''' marked, using rules kept on a holiday-settings worksheet, and uses them to count business days
''' or to step a date by business days. MakeHoliParamater must run first: it validates the sheet
''' rows from row 3 on, copies them into the shared rule table grouped by month, and records each
''' month's slice in the month-position table. GP_GetCalendarSub is the common path for one month:
''' it appends the month's days, applies the month's rules whose year range covers the year while
''' queuing candidates for linked holidays, and then resolves those candidates. GetCalendarTable1,
''' GetCalendarTable3, SumEigyoNissu and SumEigyoBi all build their tables through it, so the rule
''' tables are state shared by every instance. Saturdays, Sundays and any day whose Syuku is nonzero
''' are treated as non-business days.
''' </summary>
Friend Class CalendarDialogFunction

    '------------------------------------------
    '   祝日判定処理
    '   Version 1.71
    '       2003/07/18 10:04:05 差替
    '       Version 1.70
    '       2003/07/14 20:38:57 クラス化
    '------------------------------------------
    Private Const g_cnsCalendarVersion As String = "1.71" '  処理Version
    Private Const g_cnsCalendarVerUpdDate As Date = #12/22/2019# '  処理Up日
    ''' <summary>
    ''' Caption for every message box that the validation and loading code shows.
    ''' </summary>
    Private Const g_cnsTitle As String = "祝日判定処理"
    ''' <summary>
    ''' Name written onto a day that GP_UpdateFuriKokuminKyu turns into a substitute holiday with
    ''' Syuku 2.
    ''' </summary>
    Private Const g_cnsFuri As String = "(振替休日)"
    ''' <summary>
    ''' Name written onto a day that lies between two holidays; the Sunday-based walk in
    ''' GP_UpdateFuriKokuminKyu stops without marking anything when it meets a day carrying this
    ''' name.
    ''' </summary>
    Private Const g_cnsKyu2 As String = "国民の休日"

    '------------------------------------------
    '   Machine Dependent Const
    '   なし
    '------------------------------------------

    '------------------------------------------
    '   Machine Dependent Datastructure
    '------------------------------------------
    Private Structure G_typFuriDIx  '  振替休日インデックス
        ''' <summary>
        ''' Index into the calendar table being built, not a day of the month; it can point into an
        ''' earlier month when the table holds several months.
        ''' </summary>
        Friend CalIx As Integer   '  カレンダーインデックス
        ''' <summary>
        ''' With 0 the substitute goes to the first later day, up to the table's end, whose Syuku is
        ''' 0 or 3; with 1 the single day right after CalIx becomes 国民の休日.
        ''' </summary>
        Friend Syubetsu As Integer    '  種別    0:日曜日ベース  1:祝日ベース
    End Structure

    ''' <summary>
    ''' One per month, indexed 1 to 12; StrIx and EndIx are inclusive positions in g_tblParamater,
    ''' and both are -1 when the sheet has no rows for that month.
    ''' </summary>
    Private Structure G_typParamMMPos   '  パラメータ月の位置
        Friend StrIx As Integer   '  開始Index
        Friend EndIx As Integer   '  終了Index
    End Structure

    ''' <summary>
    ''' One entry per sheet row from row 3 on; the fields take columns 1 to 9 in order.
    ''' </summary>
    Private Structure G_typParamater    '  外部データベース
        Friend Getsu As Integer   '  月
        ''' <summary>
        ''' GP_UpdateHolidayToCalendar handles the values 0, 1, 2 (a fixed date written with Syuku
        ''' 3) and 9 (an equinox calculation in March or September).
        ''' </summary>
        Friend SyoriKbn As Integer    '  処理区分   0:固定値   1:曜日ベース
        Friend Hiduke As Integer  '  日付
        ''' <summary>
        ''' A value of 1 stops GP_UpdateHolidaySUB1 from queuing any linked-holiday candidate for
        ''' this rule, and a marked day carrying 1 is also ignored as the far end of a sandwich.
        ''' </summary>
        Friend FurikaeKbn As Integer  '  振替区分   0:対象   1:対象外
        ''' <summary>
        ''' Matched against the calendar's HmSyusu, which counts the Mondays up to and including the
        ''' day.
        ''' </summary>
        Friend HmSyusu As Integer  '  第週数
        ''' <summary>
        ''' 0 is Sunday through 6 for Saturday, the same numbering as the calendar's Yobi.
        ''' </summary>
        Friend HmYobi As Integer  '  第曜日
        Friend SyukuNm As String    '  祝日名
        Friend StrYear As Integer '  開始年 
        Friend EndYear As Integer '  終了年 
    End Structure

    '------------------------------------------
    '   Machine Dependent Var.
    '------------------------------------------
    Private g_blnParaReaded As Boolean
    ''' <summary>
    ''' Cleared at the start of FP_GetHoliParameter and set only after a successful load; because
    ''' the clearing comes first, blnOmitCheck alone decides whether that load validates the sheet.
    ''' </summary>
    Private g_blnParaChecked As Boolean
    ''' <summary>
    ''' Shared, so the rules loaded by one instance are what every instance and the shared
    ''' GetCalendarTable3 see; index 0 holds sheet row 3.
    ''' </summary>
    Private Shared g_tblParamater() As G_typParamater
    ''' <summary>
    ''' Thirteen elements so that months 1 to 12 index it directly; element 0 is not used.
    ''' </summary>
    Private Shared g_tblParamMMPos(12) As G_typParamMMPos

    '------------------------------------------
    '   処理Version
    '------------------------------------------
    Friend ReadOnly Property Version() As String    '  処理Version
        Get
            Version = g_cnsCalendarVersion
        End Get
    End Property

    '------------------------------------------
    '   処理Up日
    '------------------------------------------
    Friend ReadOnly Property VerUpdDate() As Date  '  処理Up日
        Get
            VerUpdDate = g_cnsCalendarVerUpdDate
        End Get
    End Property

    '------------------------------------------
    '   パラメータシート格納読取ずみフラグ
    '------------------------------------------
    Friend ReadOnly Property ParaReaded() As Boolean
        Get
            ' True only after FP_GetHoliParameter has filled the rule tables; it is reset at the
            ' start of each load.
            ParaReaded = g_blnParaReaded
        End Get
    End Property

    '------------------------------------------
    '   パラメータシートを配列に格納
    '------------------------------------------
    Friend Function MakeHoliParamater(ByVal blnOmitCheck As Boolean) As Boolean
        ' Returns False when calendar setting is switched off, the sheet cannot be found, or
        ' validation fails; every month position is reset to -1 before these exits, so calendars
        ' built afterwards carry no holidays. Pass True to skip validation.
        MakeHoliParamater = FP_GetHoliParameter(blnOmitCheck)
    End Function

    ''' <summary>
    ''' Builds a table holding only the given month, with index 0 for day 1; the rule tables must
    ''' already be loaded by MakeHoliParamater. With no earlier month in the table, a sandwiched day
    ''' cannot be detected across the month's start.
    ''' </summary>
    Friend Sub GetCalendarTable1(ByVal lngY As Integer, ByVal lngM As Integer, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2)
        ReDim tblCalendar(0)
        ' One element and a maximum of -1 stand for an empty table; GP_MakeCalendarTable grows the
        ' array to exactly the month's length.
        Dim lngCalIxMax As Integer = -1 '    G_typAboutCalendar2インデックス最終  初期=-1
        GP_GetCalendarSub(lngY, lngM, lngCalIxMax, tblCalendar)
    End Sub

    ''' <summary>
    ''' Builds the previous, given and following month into one table; lngCurrStartIx and
    ''' lngCurrEndIx return the inclusive index range of the given month. Example for March 2024:
    ''' February fills 0 to 28, so the range is 29 to 59, and April takes 60 to 89.
    ''' </summary>
    Friend Shared Sub GetCalendarTable3(ByVal lngYear As Integer, ByVal lngMonth As Integer, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2, Optional ByRef lngCurrStartIx As Integer = -1, Optional ByRef lngCurrEndIx As Integer = -1)
        ReDim tblCalendar(0)
        Dim lngCalIxMax As Integer = -1 '    G_typAboutCalendar2インデックス最終  初期=-1
        Dim lngIxY As Integer, lngIxM As Integer

        '   前月
        If lngMonth = 1 Then
            lngIxY = lngYear - 1
            lngIxM = 12
        Else
            lngIxY = lngYear
            lngIxM = lngMonth - 1
        End If
        ' Months are added in date order because the sandwich look-back in GP_UpdateHolidaySUB1
        ' reads earlier table entries, so the given month's rules can see the previous month's
        ' holidays, and the following month's rules can mark entries of the given month.
        GP_GetCalendarSub(lngIxY, lngIxM, lngCalIxMax, tblCalendar)
        ' The given month starts one past the previous month's last entry.
        lngCurrStartIx = lngCalIxMax + 1

        '   当月
        GP_GetCalendarSub(lngYear, lngMonth, lngCalIxMax, tblCalendar)
        lngCurrEndIx = lngCalIxMax

        '   翌月
        If lngMonth = 12 Then
            lngIxY = lngYear + 1
            lngIxM = 1
        Else
            lngIxY = lngYear
            lngIxM = lngMonth + 1
        End If
        GP_GetCalendarSub(lngIxY, lngIxM, lngCalIxMax, tblCalendar)
    End Sub

    ''' <summary>
    ''' Counts calendar days and business days from dteDateF to dteDateT, both ends included; a
    ''' business day is Monday to Friday with Syuku 0. Example: Friday to the following Monday with
    ''' no holidays gives lngCntReki 4 and lngCntEigyo 2.
    ''' </summary>
    Friend Sub SumEigyoNissu(ByVal dteDateF As Date, ByVal dteDateT As Date, ByRef lngCntEigyo As Integer, Optional ByRef lngCntReki As Integer = 0)
        lngCntEigyo = 0
        lngCntReki = 0
        ' DateSerial drops any time part, so each visited date can equal the time-free Hiduke of
        ' its calendar entry.
        dteDateF = DateSerial(dteDateF.Year, dteDateF.Month, dteDateF.Day)
        dteDateT = DateSerial(dteDateT.Year, dteDateT.Month, dteDateT.Day)
        If dteDateF > dteDateF Then Exit Sub

        Dim dteSelect As Date = dteDateF
        Dim lngCurrY As Integer = dteSelect.Year
        Dim lngCurrM As Integer = dteSelect.Month

        ' When the start is after the end this loop never runs and both counts stay zero; each
        ' pass builds a table for dteSelect's month only.
        Do While dteSelect <= dteDateT
            Dim lngIxS As Integer = 0
            Dim lngIxY As Integer = lngCurrY
            Dim lngIxM As Integer = lngCurrM
            Dim lngCalIxMax As Integer = -1
            Dim tblCalendar(0) As SharedCalendarDialogFunction.G_typAboutCalendar2
            GP_GetCalendarSub(lngIxY, lngIxM, lngCalIxMax, tblCalendar)
            ' Stays within the built month; once AddDays moves into the next month the inner loop
            ' ends and the outer loop builds that month's table.
            Do While dteSelect <= dteDateT And
            lngCurrY = lngIxY And
            lngCurrM = lngIxM

                Dim blnSyuku As Boolean = False
                lngCntReki = lngCntReki + 1

                ' The search resumes from the previous match because days are visited in ascending
                ' order, so each month is scanned once.
                Do While lngIxS <= lngCalIxMax
                    If tblCalendar(lngIxS).Hiduke = dteSelect Then
                        blnSyuku = (tblCalendar(lngIxS).Syuku <> 0)
                        Exit Do
                    End If
                    lngIxS = lngIxS + 1
                Loop

                ' WeekDay with vbSunday numbers Sunday 1 through Saturday 7; any nonzero Syuku
                ' counts as a non-business day.
                If WeekDay(dteSelect, vbSunday) <> vbSunday And
                WeekDay(dteSelect, vbSunday) <> vbSaturday And
                blnSyuku = False Then
                    lngCntEigyo = lngCntEigyo + 1
                End If

                dteSelect = dteSelect.AddDays(1)
                lngCurrY = dteSelect.Year
                lngCurrM = dteSelect.Month
            Loop
        Loop
    End Sub

    ''' <summary>
    ''' Moves lngCntKeika business days from dteDateF, forward when positive and backward when
    ''' negative, and returns the day reached; dteDateF itself is never counted, and zero returns it
    ''' unchanged. Example: a Friday with 1 and no holidays gives the next Monday, and with -1 the
    ''' Thursday before.
    ''' </summary>
    Friend Sub SumEigyoBi(ByVal dteDateF As Date, ByVal lngCntKeika As Integer, ByRef dteDateT As Date)
        dteDateT = dteDateF
        If lngCntKeika = 0 Then Exit Sub

        Dim lngAdd As Integer
        Dim dteSelect As Date = dteDateF
        If lngCntKeika > 0 Then
            lngAdd = 1
            ' Stepping once before the loop is what leaves the start date out of the count.
            dteSelect = dteSelect.AddDays(1)
        Else
            lngAdd = -1
            dteSelect = dteSelect.AddDays(-1)
        End If
        ' Absolute step count, so one comparison serves both directions.
        Dim lngCntKeikaPM As Integer = lngCntKeika * lngAdd
        Dim lngCurrY As Integer = dteSelect.Year
        Dim lngCurrM As Integer = dteSelect.Month

        Dim lngIxY, lngIxM As Integer
        Dim lngCnt As Integer = 0
        ' Each pass builds the table for dteSelect's month; crossing a month boundary in either
        ' direction ends the inner loop, and the next pass builds the new month.
        Do While lngCnt < lngCntKeikaPM
            lngIxY = lngCurrY
            lngIxM = lngCurrM
            Dim lngCalIxMax As Integer = -1
            Dim tblCalendar(0) As SharedCalendarDialogFunction.G_typAboutCalendar2
            GP_GetCalendarSub(lngIxY, lngIxM, lngCalIxMax, tblCalendar)

            If lngCntKeika > 0 Then
                ' The forward walk searches upward from the table's start, resuming from the
                ' previous match.
                Dim lngIxS As Integer = 0
                Do While lngCnt < lngCntKeikaPM And
                lngCurrY = lngIxY And
                lngCurrM = lngIxM

                    Dim blnSyuku As Boolean = False
                    Do While lngIxS <= lngCalIxMax
                        If tblCalendar(lngIxS).Hiduke = dteSelect Then
                            blnSyuku = (tblCalendar(lngIxS).Syuku <> 0)
                            Exit Do
                        End If
                        lngIxS = lngIxS + 1
                    Loop

                    If WeekDay(dteSelect, vbSunday) <> vbSunday And
                    WeekDay(dteSelect, vbSunday) <> vbSaturday And
                    blnSyuku = False Then

                        lngCnt = lngCnt + 1
                        ' Holds the latest business day counted; when the count is reached, this
                        ' is the answer.
                        dteDateT = dteSelect
                    End If

                    dteSelect = dteSelect.AddDays(1)
                    lngCurrY = dteSelect.Year
                    lngCurrM = dteSelect.Month
                Loop

            Else
                ' The backward walk starts from the month's last entry and searches downward,
                ' matching days visited in descending order.
                Dim lngIxS As Integer = lngCalIxMax
                Do While lngCnt < lngCntKeikaPM And
                lngCurrY = lngIxY And
                lngCurrM = lngIxM

                    Dim blnSyuku As Boolean = False
                    Do While lngIxS >= 0
                        If tblCalendar(lngIxS).Hiduke = dteSelect Then
                            blnSyuku = (tblCalendar(lngIxS).Syuku <> 0)
                            Exit Do
                        End If
                        lngIxS = lngIxS - 1
                    Loop

                    If WeekDay(dteSelect, vbSunday) <> vbSunday And
                    WeekDay(dteSelect, vbSunday) <> vbSaturday And
                    blnSyuku = False Then

                        lngCnt = lngCnt + 1
                        dteDateT = dteSelect
                    End If

                    dteSelect = dteSelect.AddDays(-1)
                    lngCurrY = dteSelect.Year
                    lngCurrM = dteSelect.Month
                Loop
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Validates the holiday sheet and returns True only when nothing is wrong; all problems are
    ''' gathered into one message that is shown once. Through lngParaRowMax it also returns the last
    ''' used row of column A, which FP_GetHoliParameter uses to size the rule table.
    ''' </summary>
    Friend Function FP_CheckSyukuParameter(ByRef objParaSheet As NetOffice.ExcelApi.Worksheet, Optional ByRef lngParaRowMax As Integer = 0) As Boolean
        FP_CheckSyukuParameter = False

        Dim lngIxS As Integer = 3
        Dim lngRowPR As Integer '   次行
        Dim lngYG1, lngYG2 As Integer
        Dim lngPrevM As Integer '   前行の月

        Dim strMSG As String = ""
        With objParaSheet
            ' The sheet is unprotected for the check and protected again on each exit path out of
            ' the With block.
            SharedCommonClass.UnProtectSheet(SharedCommonClass.HolidaySettingSheet)
            ' Any filter is cleared first so that all rows are visible while they are read.
            If .FilterMode Then .ShowAllData()
            ' Last nonblank cell in column A, searched upward from the sheet's bottom row; rows 1
            ' and 2 hold no rules, so a result under 3 means there are no rules.
            lngParaRowMax = .Range("$A$" & .Rows.Count).End(NetOffice.ExcelApi.Enums.XlDirection.xlUp).Row
            If lngParaRowMax < 3 Then
                strMSG = "「" & SharedCommonClass.HolidaySettingSheet & "」シートに有効内容が登録されていません。"
                SharedCommonClass.ProtectSheet(SharedCommonClass.HolidaySettingSheet)
                SharedCalendarDialogFunction.MsgBoxJP(strMSG, 16, g_cnsTitle)
                Exit Function
            End If

            ' The row checks run first, and the overlap pass below runs only if no row check
            ' failed, so its CInt conversions see validated values.
            Do While lngIxS <= lngParaRowMax
                GP_CheckSyukuParameterSUB(objParaSheet, lngIxS, lngPrevM, strMSG)
                lngIxS = lngIxS + 1
            Loop

            If strMSG <> "" Then
                SharedCommonClass.ProtectSheet(SharedCommonClass.HolidaySettingSheet)
                SharedCalendarDialogFunction.MsgBoxJP(strMSG, 16, g_cnsTitle)
                Exit Function
            End If

            lngIxS = 3
            Do While lngIxS <= lngParaRowMax
                lngRowPR = lngIxS + 1
                ' For two adjacent rows of the same month that both give a fixed day (kind 0 or 2)
                ' with the same day, the later row must start after the earlier row ends: an end
                ' of 2018 followed by a start of 2019 passes, and a start of 2018 fails. The last
                ' row is compared with the empty row below it, whose month reads as 0 and matches
                ' nothing.
                If CInt(.Cells(lngRowPR, 1).Value) = CInt(.Cells(lngIxS, 1).Value) Then
                    If (CInt(.Cells(lngRowPR, 2).Value) = 0 Or CInt(.Cells(lngRowPR, 2).Value) = 2) And
                    (CInt(.Cells(lngIxS, 2).Value) = 0 Or CInt(.Cells(lngIxS, 2).Value) = 2) And
                    CInt(.Cells(lngRowPR, 3).Value) = CInt(.Cells(lngIxS, 3).Value) Then
                        lngYG1 = .Cells(lngIxS, 9).Value  '    終了年
                        lngYG2 = .Cells(lngRowPR, 8).Value    '   開始年

                        If lngYG2 <= lngYG1 Then
                            Dim strMSGW As String = lngRowPR & "行目："
                            strMSGW = strMSGW & "「有効年期間」が前行と重複しています。"
                            GP_AppendMessage(strMSGW, strMSG)
                        End If
                    End If
                End If
                lngIxS = lngIxS + 1
            Loop

            SharedCommonClass.ProtectSheet(SharedCommonClass.HolidaySettingSheet)
        End With

        If strMSG <> "" Then
            SharedCalendarDialogFunction.MsgBoxJP(strMSG, 16, g_cnsTitle)
            Exit Function
        End If

        FP_CheckSyukuParameter = True
    End Function

    ''' <summary>
    ''' Appends one month to tblCalendar and applies its holidays; lngCalIxMax is the last used
    ''' index both on entry and on return. The candidate list is local, so linked holidays are
    ''' resolved per month and only within the table built so far.
    ''' </summary>
    Private Shared Sub GP_GetCalendarSub(ByVal lngY As Integer, ByVal lngM As Integer, ByRef lngCalIxMax As Integer, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2)
        ' First index the new month will occupy; holiday rules address days relative to it.
        Dim lngCalStrIx As Integer = lngCalIxMax + 1 ' 初期 + 0
        GP_MakeCalendarTable(lngY, lngM, lngCalIxMax, tblCalendar)
        ' A month with no rule rows gets its days but no holidays.
        If g_tblParamMMPos(lngM).EndIx < 0 Then Exit Sub

        Dim lngFuriDIxMax As Integer = -1   ' 初期 + 0
        Dim tblFuriDIx(0) As G_typFuriDIx
        GP_UpdateHolidayToCalendar(lngY, lngM, lngCalStrIx, lngFuriDIxMax, tblFuriDIx, tblCalendar)

        ' Nothing to resolve when no rule queued a candidate; tblFuriDIx then still holds its
        ' single unused element.
        If lngFuriDIxMax < 0 Then Exit Sub
        GP_UpdateFuriKokuminKyu(tblFuriDIx, tblCalendar)
    End Sub

    ''' <summary>
    ''' Appends the month's days after lngCalIxMax. DateSerial with day 0 of the next month gives
    ''' the month's last day; for example, DateSerial(2024, 3, 0) is 29 February 2024, so the array
    ''' grows by exactly 29.
    ''' </summary>
    Private Shared Sub GP_MakeCalendarTable(ByVal lngY As Integer, ByVal lngM As Integer, ByRef lngCalIxMax As Integer, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2)
        Dim dteS As Date = DateSerial(lngY, lngM, 1)
        Dim dteE As Date = DateSerial(lngY, lngM + 1, 0)

        Dim lngShuSu, lngHmShuSu As Integer
        Dim lngAddMax As Integer = lngCalIxMax + dteE.Day
        ReDim Preserve tblCalendar(lngAddMax)

        Dim dteSelect As Date = dteS
        ' Syusu numbers the Sunday-start week rows: it starts at 1 unless the 1st is a Sunday, in
        ' which case the Sunday increment raises it to 1.
        If WeekDay(dteS, vbSunday) = vbSunday Then
            lngShuSu = 0
        Else
            lngShuSu = 1
        End If

        Do While dteSelect <= dteE
            lngCalIxMax = lngCalIxMax + 1
            With tblCalendar(lngCalIxMax)
                .Hiduke = dteSelect
                ' Yobi is 0 for Sunday through 6 for Saturday.
                .Yobi = WeekDay(dteSelect, vbSunday) - 1
                If .Yobi = 0 Then lngShuSu = lngShuSu + 1 ' 初期 + 1 = 1
                ' HmSyusu counts the Mondays up to and including the day, so a Monday's value is
                ' its ordinal: when the 1st is a Monday, the 8th gets 2. lngHmShuSu starts at 0 on
                ' each call.
                If .Yobi = 1 Then lngHmShuSu = lngHmShuSu + 1 ' 初期 + 1
                .Syusu = lngShuSu
                .HmSyusu = lngHmShuSu
            End With
            dteSelect = dteSelect.AddDays(1)
        Loop
    End Sub

    ''' <summary>
    ''' Applies the month's rules whose StrYear to EndYear range includes lngY, in sheet order. The
    ''' order matters because candidate detection and the kind-2 skip look at days already marked by
    ''' earlier rules.
    ''' </summary>
    Private Shared Sub GP_UpdateHolidayToCalendar(ByVal lngY As Integer, ByVal lngM As Integer, ByVal lngCalStrIx As Integer, ByRef lngFuriDIxMax As Integer, ByRef tblFuriDIx() As G_typFuriDIx, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2)
        Dim lngParaIxS As Integer = g_tblParamMMPos(lngM).StrIx
        Dim lngParaIxE As Integer = g_tblParamMMPos(lngM).EndIx
        If lngParaIxE < 0 Then Exit Sub

        Dim lngIx As Integer
        For lngIx = lngParaIxS To lngParaIxE
            With g_tblParamater(lngIx)
                If .StrYear <= lngY And .EndYear >= lngY Then
                    ' Kinds other than 0, 1, 2 and 9 are ignored, and kind 9 does nothing outside
                    ' March and September.
                    Select Case .SyoriKbn
                        Case 0  '  固定値
                            GP_UpdateHolidaySUB1(.Hiduke, .SyukuNm, 1, .FurikaeKbn, lngCalStrIx, lngIx, lngFuriDIxMax, tblFuriDIx, tblCalendar)
                        Case 1  '   曜日ベース
                            GP_UpdateHolidaySUB2(.HmSyusu, .HmYobi, .SyukuNm, 1, .FurikaeKbn, lngCalStrIx, lngIx, lngFuriDIxMax, tblFuriDIx, tblCalendar)
                        Case 2  '   不定休日
                            GP_UpdateHolidaySUB1(.Hiduke, .SyukuNm, 3, .FurikaeKbn, lngCalStrIx, lngIx, lngFuriDIxMax, tblFuriDIx, tblCalendar)
                        Case 9  '   特殊
                            If lngM = 3 Then    '   春分の日
                                GP_GetSyunbun(lngY, lngCalStrIx, lngIx, lngFuriDIxMax, tblFuriDIx, tblCalendar)
                            ElseIf lngM = 9 Then    '  秋分の日
                                GP_GetSyuubun(lngY, lngCalStrIx, lngIx, lngFuriDIxMax, tblFuriDIx, tblCalendar)
                            Else    '   なし
                            End If
                    End Select
                End If
            End With
        Next lngIx
    End Sub

    ''' <summary>
    ''' Marks day lngDay of the month that starts at lngCalStrIx and queues at most one
    ''' linked-holiday candidate for it; lngSyuku becomes the day's Syuku, 1 for holidays and 3 for
    ''' kind-2 days. Example: with the month starting at index 29, day 20 is index 48.
    ''' </summary>
    Private Shared Sub GP_UpdateHolidaySUB1(ByVal lngDay As Integer, ByVal strName As String, ByVal lngSyuku As Integer, ByVal lngFurikaeKbn As Integer, ByVal lngCalStrIx As Integer, ByVal lngIxSyuku As Integer, ByRef lngFuriDIxMax As Integer, ByRef tblFuriDIx() As G_typFuriDIx, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2)
        Dim lngCalIx As Integer = (lngCalStrIx + lngDay) - 1
        ' The upper bound is the last day of the month being processed, because that month was
        ' appended last.
        Dim lngCalIxMax As Integer = UBound(tblCalendar)
        If lngSyuku = 3 And tblCalendar(lngCalIx).Syuku <> 0 Then Exit Sub ' 不定休日で既に祝日は処理しない

        Dim lngIxNEXT1 As Integer = lngCalIx + 1
        Dim lngIxNEXT2 As Integer = lngCalIx + 2
        Dim lngIxPREV1 As Integer = lngCalIx - 1
        Dim lngIxPREV2 As Integer = lngCalIx - 2

        ' The day is marked before the checks below, so later rules in the month can see it.
        With tblCalendar(lngCalIx)
            .Syuku = lngSyuku
            .SyukuNm = strName
            .FurikaeKbn = lngFurikaeKbn
        End With

        If lngFurikaeKbn = 1 Then '    連動する休日を取得しない
            Exit Sub
        End If

        ' A Sunday holiday queues a kind-0 candidate; GP_UpdateFuriKokuminKyu picks the substitute
        ' day after all rules have been applied.
        If tblCalendar(lngCalIx).Yobi = 0 Then
            '    振替休日候補
            '    日曜日は処理せず日曜日ベースのテーブルに格納

            lngFuriDIxMax = lngFuriDIxMax + 1
            ReDim Preserve tblFuriDIx(lngFuriDIxMax)
            tblFuriDIx(lngFuriDIxMax).CalIx = lngCalIx
            tblFuriDIx(lngFuriDIxMax).Syubetsu = 0
        Else
            '   不定休日・振替休日候補
            '   振替休日と当日の間に休日が存在するなら振替休日とする
            '   連続する3つのうち真ん中が祝日なら振替休日とする
            '   連動する休日を取得しない祝日は不定休日・振替休日候補から除く

            If lngIxPREV2 >= 0 Then
                ' A holiday two days before, a plain day one day before, and linking allowed on
                ' that earlier holiday: the queued candidate makes the day between them 国民の休日.
                ' Because the bound is 0 rather than lngCalStrIx, this can look into a previous
                ' month held in the same table.
                If tblCalendar(lngIxPREV2).Syuku <> 0 And tblCalendar(lngIxPREV1).Syuku = 0 And tblCalendar(lngIxPREV2).FurikaeKbn = 0 Then
                    lngFuriDIxMax = lngFuriDIxMax + 1
                    ReDim Preserve tblFuriDIx(lngFuriDIxMax)
                    tblFuriDIx(lngFuriDIxMax).CalIx = lngIxPREV2
                    tblFuriDIx(lngFuriDIxMax).Syubetsu = 1
                    Exit Sub
                End If
            End If

            If lngIxNEXT2 <= lngCalIxMax Then
                ' The same pattern looking ahead, with this day as the candidate, so the day after
                ' it gets marked. Only holidays marked by earlier rules are seen here; when a
                ' later rule forms the far end, its own look-back catches the gap.
                If tblCalendar(lngIxNEXT2).Syuku <> 0 And tblCalendar(lngIxNEXT1).Syuku = 0 And tblCalendar(lngIxNEXT2).FurikaeKbn = 0 Then
                    lngFuriDIxMax = lngFuriDIxMax + 1
                    ReDim Preserve tblFuriDIx(lngFuriDIxMax)
                    tblFuriDIx(lngFuriDIxMax).CalIx = lngCalIx
                    tblFuriDIx(lngFuriDIxMax).Syubetsu = 1
                    Exit Sub
                End If
            End If

            '    当月の最終日の前日なら以後の処理
            If lngCalIx = lngCalIxMax - 1 Then
                '   翌月の1DayParameter
                Dim lngParaIx As Integer = (lngIxSyuku + 1) Mod (UBound(g_tblParamater) + 1)
                ' Only the row right after this rule in the table is examined; after the last row,
                ' the first row, where January's rules start. It counts only if it is a day-1 rule
                ' for the next month that allows linking and covers the next month's year.
                If g_tblParamater(lngParaIx).Hiduke = 1 And
                g_tblParamater(lngParaIx).FurikaeKbn = 0 Then
                    ' The year and month that follow this day's month, with December rolling over
                    ' to January of the next year.
                    Dim lngNextY As Integer = Year(tblCalendar(lngCalIx).Hiduke)
                    Dim lngNextM As Integer = Month(tblCalendar(lngCalIx).Hiduke) + 1
                    If lngNextM > 12 Then
                        lngNextY = lngNextY + 1
                        lngNextM = 1
                    End If
                    With g_tblParamater(lngParaIx)
                        '   翌月1日が祝日なら振替休日とする
                        If .Getsu = lngNextM And .StrYear <= lngNextY And .EndYear >= lngNextY Then
                            lngFuriDIxMax = lngFuriDIxMax + 1
                            ReDim Preserve tblFuriDIx(lngFuriDIxMax)
                            tblFuriDIx(lngFuriDIxMax).CalIx = lngCalIx
                            tblFuriDIx(lngFuriDIxMax).Syubetsu = 1
                        Else
                            '   連動する休日を取得しないため振替休日は取得せず
                        End If
                    End With
                Else
                    '   連動する休日を取得しないため振替休日は取得せず
                End If
            Else
                '   連動する休日を取得しないため振替休日は取得せず
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds the first day in the month whose Yobi and HmSyusu both match the rule and marks it
    ''' through GP_UpdateHolidaySUB1; when no day matches, nothing is marked. Example: week 2 and
    ''' weekday 1 in a month that starts on a Monday picks the 8th.
    ''' </summary>
    Private Shared Sub GP_UpdateHolidaySUB2(ByVal lngSyusu As Integer, ByVal lngYobi As Integer, ByVal strName As String, ByVal lngHoli As Integer, ByVal lngFurikaeKbn As Integer, ByVal lngCalStrIx As Integer, ByVal lngIxSyuku As Integer, ByRef lngFuriDIxMax As Integer, ByRef tblFuriDIx() As G_typFuriDIx, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2)
        For lngIxD As Integer = lngCalStrIx To UBound(tblCalendar)
            If tblCalendar(lngIxD).HmSyusu = lngSyusu And
            tblCalendar(lngIxD).Yobi = lngYobi Then
                GP_UpdateHolidaySUB1(tblCalendar(lngIxD).Hiduke.Day, strName, lngHoli, lngFurikaeKbn, lngCalStrIx, lngIxSyuku, lngFuriDIxMax, tblFuriDIx, tblCalendar)
                Exit For
            End If
        Next lngIxD
    End Sub

    ''' <summary>
    ''' Computes the March day from a year formula; Int floors, including negative values before
    ''' 1980. For 2024: 20.8431 + 0.242194 × 44 − 11 = 20.4996, so the 20th. The day is marked with
    ''' FurikaeKbn 0 whatever the rule row holds.
    ''' </summary>
    Private Shared Sub GP_GetSyunbun(ByVal lngY As Integer, ByVal lngCalStrIx As Integer, ByVal lngIxSyuku As Integer, ByRef lngFuriDIxMax As Integer, ByRef tblFuriDIx() As G_typFuriDIx, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2)
        Dim lngYearFrom1980 As Integer = lngY - 1980
        Dim lngDay As Integer

        Select Case lngY
            Case Is <= 1979
                lngDay = Int(20.8357 + 0.242194 * lngYearFrom1980 - Int(lngYearFrom1980 / 4))
            Case Is <= 2099
                lngDay = Int(20.8431 + 0.242194 * lngYearFrom1980 - Int(lngYearFrom1980 / 4))
            Case Else
                lngDay = Int(21.851 + 0.242194 * lngYearFrom1980 - Int(lngYearFrom1980 / 4))
        End Select

        GP_UpdateHolidaySUB1(lngDay, "春分の日", 1, 0, lngCalStrIx, lngIxSyuku, lngFuriDIxMax, tblFuriDIx, tblCalendar)
    End Sub

    ''' <summary>
    ''' The same calculation for September: for 2024, 23.2488 + 10.6565 − 11 = 22.9053, so the 22nd.
    ''' </summary>
    Private Shared Sub GP_GetSyuubun(ByVal lngY As Integer, ByVal lngCalStrIx As Integer, ByVal lngIxSyuku As Integer, ByRef lngFuriDIxMax As Integer, ByRef tblFuriDIx() As G_typFuriDIx, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2)
        Dim lngYearFrom1980 As Integer = lngY - 1980
        Dim lngDay As Integer

        Select Case lngY
            Case Is <= 1979
                lngDay = Int(23.2588 + 0.242194 * lngYearFrom1980 - Int(lngYearFrom1980 / 4))
            Case Is <= 2099
                lngDay = Int(23.2488 + 0.242194 * lngYearFrom1980 - Int(lngYearFrom1980 / 4))
            Case Else
                lngDay = Int(24.2488 + 0.242194 * lngYearFrom1980 - Int(lngYearFrom1980 / 4))
        End Select

        GP_UpdateHolidaySUB1(lngDay, "秋分の日", 1, 0, lngCalStrIx, lngIxSyuku, lngFuriDIxMax, tblFuriDIx, tblCalendar)
    End Sub

    ''' <summary>
    ''' Resolves the queued candidates in queue order within the table as it stands. Kind 0 walks
    ''' forward from the day after the Sunday, skipping marked holidays, and gives (振替休日) with Syuku
    ''' 2 to the first day whose Syuku is 0 or 3; it assigns nothing if it meets 国民の休日 or runs past
    ''' the table's end. Kind 1 marks the day after CalIx.
    ''' </summary>
    Private Shared Sub GP_UpdateFuriKokuminKyu(ByVal tblFuriDIx() As G_typFuriDIx, ByRef tblCalendar() As SharedCalendarDialogFunction.G_typAboutCalendar2)
        Dim lngIxF As Integer
        Dim lngIxD As Integer
        Dim lngFuriDIxMax As Integer = UBound(tblFuriDIx)
        Dim lngCalIxMax As Integer = UBound(tblCalendar)

        For lngIxF = 0 To lngFuriDIxMax
            '  lngIxD 振替候補休日の翌日からとし、
            '        翌日が平日の場合、その平日から設定する
            '        翌日が予定されている休日の場合、その休日から設定する
            lngIxD = tblFuriDIx(lngIxF).CalIx + 1  '  lngIxD 振替候補休日の翌日からとする

            If tblFuriDIx(lngIxF).Syubetsu = 0 Then '  日曜日ベース
                Do While lngIxD <= lngCalIxMax

                    ' A kind-2 day (Syuku 3) is overwritten and so can become the substitute; the
                    ' day's weekday is not checked, so a Saturday can take it.
                    If tblCalendar(lngIxD).Syuku = 0 Or
                    tblCalendar(lngIxD).Syuku = 3 Then
                        '       空休日 または 不定休日の場合、設定を行う
                        tblCalendar(lngIxD).Syuku = 2 '  2:振替休日
                        tblCalendar(lngIxD).SyukuNm = g_cnsFuri
                        Exit Do
                    ElseIf tblCalendar(lngIxD).SyukuNm = g_cnsKyu2 Then
                        '       国民の休日なら何もせず抜ける
                        Exit Do
                    End If

                    lngIxD = lngIxD + 1
                Loop

            Else    '    祝日ベース
                ' Overwrites whatever the day held, setting Syuku 1.
                tblCalendar(lngIxD).Syuku = 1
                tblCalendar(lngIxD).SyukuNm = g_cnsKyu2
            End If
        Next lngIxF
    End Sub

    '------------------------------------------
    '   パラメータ取得
    '   パラメータシート読込、突合チェック、月位置情報、データ格納
    '------------------------------------------
    Private Function FP_GetHoliParameter(Optional ByVal blnOmitCheck As Boolean = False) As Boolean
        FP_GetHoliParameter = False
        g_blnParaReaded = False
        g_blnParaChecked = False

        '  --- 月位置情報テーブル初期化
        Dim lngIxA As Integer = 1
        Do
            With g_tblParamMMPos(lngIxA)
                .StrIx = -1
                .EndIx = -1
            End With
            lngIxA = lngIxA + 1
        Loop While lngIxA <= 12
        ' When SharedCommonClass.DoNotSetCalendar is 1, returns False with every month empty, so
        ' calendars are built without holidays.
        If SharedCommonClass.DoNotSetCalendar = 1 Then Exit Function

        '  --- パラメータシート ["$A$" & Rows.Count] 有効行 最大数取得
        On Error Resume Next
        ' On Error Resume Next turns a missing sheet into a message box and a False result.
        Dim objParaSheet As NetOffice.ExcelApi.Worksheet = SharedCommonClass.MyBook.Worksheets(SharedCommonClass.HolidaySettingSheet)
        If Err.Number <> 0 Then
            SharedCalendarDialogFunction.MsgBoxJP("「" & SharedCommonClass.HolidaySettingSheet & "」シートが参照できません。", 16, g_cnsTitle)
            On Error GoTo 0
            Exit Function
        End If
        On Error GoTo 0

        Dim lngParaRowMax As Integer
        If g_blnParaChecked = False And blnOmitCheck = False Then
            If FP_CheckSyukuParameter(objParaSheet, lngParaRowMax) = False Then Exit Function
        Else
            With objParaSheet
                lngParaRowMax = .Range("$A$" & .Rows.Count).End(NetOffice.ExcelApi.Enums.XlDirection.xlUp).Row
            End With
        End If

        '  --- パラメータ格納配列 初期
        ReDim g_tblParamater(lngParaRowMax - 3)

        '  --- パラメータシートをテーブルに格納
        Dim lngCalIxA As Integer = 0
        Dim lngRowParaIx As Integer = 3

        With objParaSheet
            Dim lngMMX As Integer = .Cells(lngRowParaIx, 1).Value
            Do While lngRowParaIx <= lngParaRowMax

                '--- パラメータ月位置情報格納
                Dim lngMM As Integer = lngMMX
                ' Each run of equal month values becomes one slice, so a month's rows must be
                ' contiguous on the sheet.
                g_tblParamMMPos(lngMM).StrIx = lngCalIxA

                Do While lngMMX = lngMM
                    '  パラメータ格納
                    With g_tblParamater(lngCalIxA)
                        .Getsu = lngMM
                        .SyoriKbn = objParaSheet.Cells(lngRowParaIx, 2).Value
                        .Hiduke = objParaSheet.Cells(lngRowParaIx, 3).Value
                        .FurikaeKbn = objParaSheet.Cells(lngRowParaIx, 4).Value
                        .HmSyusu = objParaSheet.Cells(lngRowParaIx, 5).Value
                        .HmYobi = objParaSheet.Cells(lngRowParaIx, 6).Value
                        .SyukuNm = Trim(objParaSheet.Cells(lngRowParaIx, 7).Value)
                        .StrYear = objParaSheet.Cells(lngRowParaIx, 8).Value
                        .EndYear = objParaSheet.Cells(lngRowParaIx, 9).Value
                    End With

                    lngCalIxA = lngCalIxA + 1
                    lngRowParaIx = lngRowParaIx + 1
                    If lngRowParaIx <= lngParaRowMax Then
                        lngMMX = .Cells(lngRowParaIx, 1).Value
                    Else
                        ' 99 matches no month, which ends both loops after the last row.
                        lngMMX = 99 ' 次月がない月を最終月と仮定する
                    End If
                Loop

                ' Inclusive end index of the month's slice.
                g_tblParamMMPos(lngMM).EndIx = lngCalIxA - 1

            Loop
        End With

        g_blnParaReaded = True
        g_blnParaChecked = True
        FP_GetHoliParameter = True
    End Function

    ''' <summary>
    ''' Checks one sheet row and appends one message line per problem to strMSG, each prefixed with
    ''' the row number. lngPrevM carries the last valid month from row to row to enforce ascending
    ''' order. Blank number cells read as 0 through FP_CheckNumber, so a blank is rejected only
    ''' where 0 is out of range.
    ''' </summary>
    Private Sub GP_CheckSyukuParameterSUB(ByRef objParaSheet As NetOffice.ExcelApi.Worksheet, ByVal lngRow As Integer, ByRef lngPrevM As Integer, ByRef strMSG As String)
        Dim blnError As Boolean
        Dim lngTemp1, lngTemp2, lngTemp3, lngTemp4, lngTemp5 As Integer
        Dim strPRE As String = lngRow & "行目："

        With objParaSheet

            ' 月  1~12 整数 昇順
            If FP_CheckNumber(.Cells(lngRow, 1).Value, lngTemp1) = False Then
                blnError = True
                GP_AppendMessage(strPRE & "「月」が数値ではありません。", strMSG)
            ElseIf lngTemp1 < 1 Or lngTemp1 > 12 Then
                blnError = True
                GP_AppendMessage(strPRE & "「月」の値が有効範囲外です。", strMSG)
            ElseIf lngTemp1 < lngPrevM Then
                blnError = True
                GP_AppendMessage(strPRE & "「月」が昇順ではありません。", strMSG)
            Else
                lngPrevM = lngTemp1
            End If
            ' 処理区分  0~2 or 9 整数
            If FP_CheckNumber(.Cells(lngRow, 2).Value, lngTemp2) = False Then
                blnError = True
                GP_AppendMessage(strPRE & "「処理区分」が数値ではありません。", strMSG)
            ElseIf (lngTemp2 < 0 Or lngTemp2 > 2) And
            lngTemp2 <> 9 Then
                blnError = True
                GP_AppendMessage(strPRE & "「処理区分」の値が有効範囲外です。", strMSG)
            End If

            ' The kind-specific column rules run only when month and kind have both passed; kind 9
            ' rows have no further column rules.
            If blnError = False Then
                If lngTemp2 = 0 Or lngTemp2 = 2 Then
                    '  [固定値]日  1~31 整数
                    If FP_CheckNumber(.Cells(lngRow, 3).Value, lngTemp3) = False Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[固定値]日」が数値ではありません。", strMSG)
                    ElseIf lngTemp3 < 1 Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[固定値]日」の値が有効範囲外です。", strMSG)
                    Else
                        ' February allows at most 28, so a fixed 29 February cannot be entered.
                        Select Case lngTemp1
                            Case 2
                                If lngTemp3 > 28 Then
                                    blnError = True
                                    GP_AppendMessage(strPRE & "「[固定値]日」の値が有効範囲外です。", strMSG)
                                End If
                            Case 4, 6, 9, 11
                                If lngTemp3 > 30 Then
                                    blnError = True
                                    GP_AppendMessage(strPRE & "「[固定値]日」の値が有効範囲外です。", strMSG)
                                End If
                            Case Else
                                If lngTemp3 > 31 Then
                                    blnError = True
                                    GP_AppendMessage(strPRE & "「[固定値]日」の値が有効範囲外です。", strMSG)
                                End If
                        End Select
                    End If

                    '  [固定値]振替  0~1 整数
                    If FP_CheckNumber(.Cells(lngRow, 4).Value, lngTemp3) = False Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[固定値]振替」が数値ではありません。", strMSG)
                    ElseIf lngTemp3 < 0 Or lngTemp3 > 1 Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[固定値]振替」の値が有効範囲外です。", strMSG)
                    End If

                    '  [HM]週数  空白
                    If CStr(.Cells(lngRow, 5).Value) <> "" Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[HM]週数」は入力不要です。", strMSG)
                    End If

                    '  [HM]曜日  空白
                    If CStr(.Cells(lngRow, 6).Value) <> "" Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[HM]曜日」は入力不要です。", strMSG)
                    End If

                ElseIf lngTemp2 = 1 Then
                    '  [HM]週数  1~5 整数
                    If FP_CheckNumber(.Cells(lngRow, 5).Value, lngTemp3) = False Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[HM]週数」が数値ではありません。", strMSG)
                    ElseIf lngTemp3 < 1 Or lngTemp3 > 5 Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[HM]週数」の値が有効範囲外です。", strMSG)
                    End If

                    '  [HM]曜日  0~6 整数
                    If FP_CheckNumber(.Cells(lngRow, 6).Value, lngTemp3) = False Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[HM]曜日」が数値ではありません。", strMSG)
                    ElseIf lngTemp3 < 0 Or lngTemp3 > 6 Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[HM]曜日」の値が有効範囲外です。", strMSG)
                    End If

                    '  [固定値]日  空白
                    If CStr(.Cells(lngRow, 3).Value) <> "" Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[固定値]日」は入力不要です。", strMSG)
                    End If

                    '  [固定値]振替  空白
                    If CStr(.Cells(lngRow, 4).Value) <> "" Then
                        blnError = True
                        GP_AppendMessage(strPRE & "「[固定値]振替」は入力不要です。", strMSG)
                    End If

                End If

            End If

            '  祝日名
            If Trim(.Cells(lngRow, 7).Value) = "" Then
                blnError = True
                GP_AppendMessage(strPRE & "「祝日名」が入力されていません。", strMSG)
            End If

            ' 開始年  0~{今年+3} 整数
            If FP_CheckNumber(.Cells(lngRow, 8).Value, lngTemp4) = False Then
                blnError = True
                GP_AppendMessage(strPRE & "「開始年」が数値ではありません。", strMSG)
            ElseIf lngTemp4 < 0 Or lngTemp4 > Today.Year + 3 Then
                blnError = True
                GP_AppendMessage(strPRE & "「開始年」の値が有効範囲外です。", strMSG)
            End If
            ' 終了年  1948~9999 整数
            If FP_CheckNumber(.Cells(lngRow, 9).Value, lngTemp5) = False Then
                blnError = True
                GP_AppendMessage(strPRE & "「終了年」が数値ではありません。", strMSG)
            ElseIf lngTemp5 < 1948 Or lngTemp5 > 9999 Then
                blnError = True
                GP_AppendMessage(strPRE & "「終了年」の値が有効範囲外です。", strMSG)
            End If

            ' The order check runs only when every earlier check passed, so both years hold valid
            ' numbers.
            If blnError = False Then
                If lngTemp5 < lngTemp4 Then
                    blnError = True
                    GP_AppendMessage(strPRE & "「有効年期間」が逆転しています。", strMSG)
                End If
            End If
        End With
    End Sub

    Private Function FP_GetNumber(ByRef objValue As Integer) As Integer
        Dim strTemp As String
        Dim strNum As String

        If IsNumeric(objValue) Then
            strTemp = objValue
            strNum = Trim(strTemp)
            If strNum = "" Then strNum = "0"
        Else
            strNum = "0"
        End If
        FP_GetNumber = strNum
    End Function

    ''' <summary>
    ''' Returns True when the value is blank, setting lngValue to 0, or when it converts to Integer;
    ''' a failed conversion returns False. The string-to-Integer assignment uses VB's rounding
    ''' conversion, so text such as "1.4" passes as 1.
    ''' </summary>
    Private Function FP_CheckNumber(ByVal objValue As Object, Optional ByRef lngValue As Integer = -1) As Boolean
        FP_CheckNumber = False

        ' An empty cell's Nothing becomes an empty string after Trim, so it counts as blank.
        Dim strGET As String = objValue
        Dim strTemp As String = Trim(strGET)
        If strTemp = "" Then
            lngValue = 0 '  Optional lngValue
            FP_CheckNumber = True
            Exit Function
        End If

        On Error Resume Next
        lngValue = strTemp
        If Err.Number = 0 Then
            FP_CheckNumber = True
        Else
            FP_CheckNumber = False
        End If
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Separates entries with a new line and puts none before the first.
    ''' </summary>
    Private Sub GP_AppendMessage(ByVal strAddMSG As String, ByRef strMSG As String)
        If strMSG <> "" Then strMSG = strMSG & vbNewLine
        strMSG = strMSG & strAddMSG
    End Sub

End Class
