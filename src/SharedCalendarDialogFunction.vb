''' <summary>
''' Wraps a lazily created CalendarDialogFunction instance and adds two helpers that maintain a
''' holiday-parameter worksheet. Each FP_ function first calls FP_InitAboutCalendar and returns
''' False without doing any work if the holiday parameters could not be built; otherwise it
''' delegates and returns True. The GP_ calendar routines skip that check, so an FP_ call must
''' succeed before them. GP_SortHoliParameter orders the sheet rows by column A and a computed key.
''' GP_ResetFormatConditions rebuilds the sheet's conditional borders.
''' </summary>
Friend Class SharedCalendarDialogFunction
    '------------------------------------------------------------------------------
    '　日付ライブラリ
    '------------------------------------------------------------------------------
    '
    '===================================================================================================================
    '  ＊＊　共通セクション　＊＊
    '-------------------------------------------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    '         大域変数宣言(Dpublic)
    '------------------------------------------------------------------------------

    Friend Structure G_typAboutCalendar2    'カレンダー構成要素
        Friend Hiduke As Date       '日付
        Friend Yobi As Integer      '曜日 Sun=0 Mon=1 Tue=2 Wed=3 Thr=4 Fri=5 Sat=6
        Friend Syusu As Integer     '週数 日付に掛ける

        Friend HmSyusu As Integer   '週数（法定休日月別集計用）
        Friend Syuku As Integer     '祝=1 休=2 特=7
        Friend SyukuNm As String    '祝日名称
        Friend FurikaeKbn As Integer     '0:通常　1:振替休日
    End Structure

    '------------------------------------------------------------------------------
    '         大域変数宣言(Private)
    '------------------------------------------------------------------------------
    Friend Shared g_clsAboutCalendar As CalendarDialogFunction
    ''' <summary>
    ''' Set only from MakeHoliParamater's result, so a failed build leaves it False and the next
    ''' call retries with a new instance.
    ''' </summary>
    Private Shared g_blnInitAboutCalendar As Boolean

    Friend Shared Function FP_InitAboutCalendar(Optional blnOmitCheck As Boolean = False) As Boolean
        If Not g_blnInitAboutCalendar Then
            g_clsAboutCalendar = New CalendarDialogFunction
            ' blnOmitCheck only has an effect on the call that actually performs initialization;
            ' once this succeeds, later values are ignored.
            g_blnInitAboutCalendar = g_clsAboutCalendar.MakeHoliParamater(blnOmitCheck)
        End If
        Return g_blnInitAboutCalendar
    End Function
    ''' <summary>
    ''' The message is shown only when the culture language is Japanese; in every other case nothing
    ''' is displayed.
    ''' </summary>
    Friend Shared Sub MsgBoxJP(msgstr As String, msgstyle As Integer, capstr As String)

        If SharedInitializationClass.CultureLang = SharedInitializationClass.Lang_ja Then
            SharedCommonClass.MessageOut(msgstr, MessageBoxButtons.OK, capstr, MessageBoxIcon.Error)
        End If

    End Sub

    Friend Shared Function FP_GetCalendarTable1(lngY As Integer, lngM As Integer, ByRef tblCalendar() As G_typAboutCalendar2,
                                                Optional blnOmitCheck As Boolean = False) As Boolean

        '初期化チェック
        If Not FP_InitAboutCalendar(blnOmitCheck) Then Return False

        ' tblCalendar is passed ByRef, so the callee can fill or replace the caller's array.
        g_clsAboutCalendar.GetCalendarTable1(lngY, lngM, tblCalendar)

        Return True
    End Function

    ''' <summary>
    ''' Uses g_clsAboutCalendar directly, so it is Nothing until an FP_ call has initialized it.
    ''' </summary>
    Friend Shared Sub GP_GetCalendarTable1(lngY As Integer, lngM As Integer, ByRef tblCalendar() As G_typAboutCalendar2)

        '※初期化チェック省略
        g_clsAboutCalendar.GetCalendarTable1(lngY, lngM, tblCalendar)

    End Sub


    Friend Shared Function FP_GetCalendarTable3(lngYear As Integer, lngMonth As Integer, ByRef tblCalendar() As G_typAboutCalendar2,
                                        Optional ByRef lngCurrStartIx As Integer = -1, Optional ByRef lngCurrEndIx As Integer = -1,
                                        Optional blnOmitCheck As Boolean = False) As Boolean

        '初期化チェック
        If Not FP_InitAboutCalendar(blnOmitCheck) Then Return False

        ' Called on the class rather than the shared instance; initialization here only guarantees
        ' the holiday parameters exist. The two indexes are ByRef outputs that default to -1.
        CalendarDialogFunction.GetCalendarTable3(lngYear, lngMonth, tblCalendar, lngCurrStartIx, lngCurrEndIx)

        Return True
    End Function

    Friend Shared Sub GP_GetCalendarTable3(lngYear As Integer, lngMonth As Integer, ByRef tblCalendar() As G_typAboutCalendar2,
                                           Optional ByRef lngCurrStartIx As Integer = -1, Optional ByRef lngCurrEndIx As Integer = -1)
        '※MakeHoliParamaterのチェック省略

        CalendarDialogFunction.GetCalendarTable3(lngYear, lngMonth, tblCalendar, lngCurrStartIx, lngCurrEndIx)

    End Sub

    Friend Shared Function FP_SumEigyoNissu(dteDateF As Date, dteDateT As Date, ByRef lngCntEigyo As Integer,
                                    Optional ByRef lngCntReki As Integer = 0, Optional blnOmitCheck As Boolean = False) As Boolean

        '初期化チェック
        If Not FP_InitAboutCalendar(blnOmitCheck) Then Return False

        ' Both counts come back through the ByRef arguments; the Boolean result reports only
        ' whether initialization succeeded.
        g_clsAboutCalendar.SumEigyoNissu(dteDateF, dteDateT, lngCntEigyo, lngCntReki)
        Return True
    End Function

    Friend Shared Function FP_SumEigyoBi(dteDateF As Date, lngCntKeika As Integer, ByRef dteDateT As Date,
                                          Optional blnOmitCheck As Boolean = False) As Boolean

        '初期化チェック
        If Not FP_InitAboutCalendar(blnOmitCheck) Then Return False

        ' Works out the end date from the start date and the elapsed-day count and returns it in
        ' dteDateT.
        g_clsAboutCalendar.SumEigyoBi(dteDateF, lngCntKeika, dteDateT)
        Return True
    End Function

    Friend Shared Sub GP_SortHoliParameter(ByRef objParaSheet As NetOffice.ExcelApi.Worksheet)

        Dim lngIx As Integer, lngRow As Integer

        With objParaSheet
            ' Clears any filter so that End(xlUp) and the sort cover hidden rows too.
            If .FilterMode Then .ShowAllData()
            ' Finds the last used row in column A by jumping up from the bottom of the sheet.
            lngRow = .Range("$A$" & CStr(.Rows.Count)).End(NetOffice.ExcelApi.Enums.XlDirection.xlUp _
                                                     ).Row

            ' Column K is a scratch sort key, cleared before it is filled and again after the
            ' sort.
            .Columns("$K").ClearContents()

            ' Data starts at row 3.
            For lngIx = 3 To lngRow
                ' Column B selects how the key is built. For 0 or 2, column C is copied. For 1,
                ' column E is multiplied by 7, so E=2 gives 14. For any other value the key is 20
                ' when column A is 3, otherwise 23.
                Select Case CInt(.Cells(lngIx, 2).Value)
                    Case 0, 2
                        .Cells(lngIx, 11).Value = .Cells(lngIx, 3).Value
                    Case 1
                        .Cells(lngIx, 11).Value = CInt(.Cells(lngIx, 5).Value) * 7
                    Case Else
                        If CInt(.Cells(lngIx, 1).Value) = 3 Then
                            .Cells(lngIx, 11).Value = 20
                        Else
                            .Cells(lngIx, 11).Value = 23
                        End If
                End Select
            Next

            ' Sorts rows 3 to the last row by column A, then by the key in K, both ascending. No
            ' header row is used, and the sort runs top to bottom.
            .Range("$A$3:$K$" & CStr(lngRow)).Sort(.Range("$A$3"), NetOffice.ExcelApi.Enums.XlSortOrder.xlAscending _
                                                 , .Range("$K$3"), Nothing, NetOffice.ExcelApi.Enums.XlSortOrder.xlAscending _
                                                 , Nothing, Nothing, NetOffice.ExcelApi.Enums.XlYesNoGuess.xlNo _
                                                 , Nothing, Nothing _
                                                 , NetOffice.ExcelApi.Enums.Constants.xlTopToBottom _
                                                 , NetOffice.ExcelApi.Enums.XlSortMethodOld.xlCodePage)

            .Columns("$K").ClearContents()
        End With

    End Sub

    Friend Shared Sub GP_ResetFormatConditions(ByRef objParaSheet As NetOffice.ExcelApi.Worksheet)

        Dim eRefStyle As NetOffice.ExcelApi.Enums.XlReferenceStyle

        ' The current reference style is saved so it can be restored at the end.
        eRefStyle = SharedCommonClass.MyApp.ReferenceStyle
        ' The condition formula uses R1C1 notation (RC1, R[-1]C1), so it must be added while the
        ' application is in R1C1 style.
        SharedCommonClass.MyApp.ReferenceStyle = NetOffice.ExcelApi.Enums.XlReferenceStyle.xlR1C1

        With objParaSheet
            If .FilterMode Then .ShowAllData()
            .Cells.FormatConditions.Delete()

            '毎日繰り返しが月別に交互にならないように、先頭行の罫線を実線に設定
            With .Columns("A:J")

                ' True for rows after 3 whose column A differs from the row above, so a top border
                ' marks each change of group in column A.
                .FormatConditions.Add(NetOffice.ExcelApi.Enums.XlFormatConditionType.xlExpression _
                                        , Nothing, "=AND(ROW()>3,RC1<>R[-1]C1)")
                With .FormatConditions(.FormatConditions.Count)
                    With .Borders(NetOffice.ExcelApi.Enums.XlBordersIndex.xlEdgeTop)
                        .LineStyle = NetOffice.ExcelApi.Enums.XlLineStyle.xlContinuous
                        .ColorIndex = NetOffice.ExcelApi.Enums.Constants.xlAutomatic
                        .TintAndShade = 0
                        .Weight = NetOffice.ExcelApi.Enums.XlBorderWeight.xlThin
                    End With

                    ' Stops evaluating later conditions on a cell once this one applies.
                    .StopIfTrue = True

                End With

            End With

        End With

        With SharedCommonClass.MyApp
            ' Restores the saved style, writing it only if it differs.
            If .ReferenceStyle <> eRefStyle Then .ReferenceStyle = eRefStyle
        End With

    End Sub


End Class
