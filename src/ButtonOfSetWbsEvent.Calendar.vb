' Keeps the Gantt calendar area of the WBS sheet in step with the project start and end dates in
' the first WBS row. SetCalendarCell drives the work: CheckCalDiff compares the sheet with the
' dates and holiday flags stored in SharedCommonClass and returns a code through its ByRef
' argument: -2 for an error, -1 for a full rebuild, 0 for no change and 1 for changed holiday
' marks. On -1, SetCalData rebuilds the day-number and holiday arrays and the reporting-week
' figures from the stored dates before the daily calendar is redrawn. The WBS sheet is unprotected
' for the whole run and protected again at the end.
Partial Friend Class ButtonOfSetWbsEvent

    ''' <summary>
    ''' Returns False only when the date cells are not dates or CheckCalDiff reports -2. EvmHeader
    ''' still runs after a -2 from CheckCalDiff, because that branch tests only CalTotalDays.
    ''' </summary>
    Private Function SetCalendarCell() As Boolean

        SharedCommonClass.StartSpeedup(0)

        Dim ret As Boolean = True

        Dim same As Integer = 0
        SharedCommonClass.UnProtectSheet(SharedCommonClass.WbsSheet)
        Dim wbsSht As NetOffice.ExcelApi.Worksheet = SharedCommonClass.MyBook.Sheets(SharedCommonClass.WbsSheet)
        With wbsSht
            If Not IsDate(.Cells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsSt).Value) Or (Not IsDate(.Cells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsEd).Value)) Then
                same = -2
                ret = False
                SharedCommonClass.MessageOut(My.Resources.MsgCalendarHandler_1, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
            Else
                CheckCalDiff(same)
                If same = -2 Then
                    ret = False
                ElseIf same = -1 Then
                    ' SetCalData must come first, since it sizes the arrays from CalTotalDays.
                    ' WbsGntEd then spans CalTotalDays + 1 columns, so WbsGntSt 10 with 30 total
                    ' days gives columns 10 to 40.
                    SetCalData()
                    Dim vMax As Integer
                    SharedCommonClass.SetUsedRange(wbsSht, 0, SharedCommonClass.WbsGntSt - 1, SharedCommonClass.WbsRowMax, vMax)
                    SharedCommonClass.WbsGntEd = SharedCommonClass.WbsGntSt + SharedCommonClass.CalTotalDays
                    SetDailyCalendar()
                    SharedCommonClass.MessageOut(My.Resources.MsgCalendarHandler_2_1 & vbNewLine & vbNewLine & My.Resources.MsgCalendarHandler_2_2, MessageBoxButtons.OK, "Info", MessageBoxIcon.Exclamation)
                ElseIf same = 1 Then
                    ' Only holiday marks changed, so the arrays and column span stay and the
                    ' calendar is just redrawn.
                    SetDailyCalendar()
                End If
                If SharedCommonClass.CalTotalDays >= 0 Then
                    EvmHeader()
                End If
            End If
        End With
        wbsSht.Dispose()
        SharedCommonClass.ProtectSheet(SharedCommonClass.WbsSheet)

        SharedCommonClass.EndSpeedup()

        Return ret

    End Function

    ''' <summary>
    ''' A span from GetProjectDuration that differs from the stored dates gives -1, or -2 when it
    ''' exceeds MaxDays. Otherwise the Gantt header's layout and first date are checked, and holiday
    ''' marks are compared only if both still match.
    ''' </summary>
    Private Sub CheckCalDiff(ByRef same As Integer)

        Dim wbsSht As NetOffice.ExcelApi.Worksheet = SharedCommonClass.MyBook.Sheets(SharedCommonClass.WbsSheet)
        With wbsSht

            Dim vBgn As Date
            Dim vEnd As Date
            Dim vDays As Integer

            Dim RngCalendar As NetOffice.ExcelApi.Range
            Dim vArray(,) As Object
            Dim wrk_Day As Date
            Dim r As Integer
            Dim gtChk As Boolean
            Dim wk As Object
            Dim vStr As String
            Dim wrk_Max As Integer
            Dim wrkInt As Integer

            SharedInitializationClass.GetProjectDuration(.Cells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsSt), .Cells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsEd), vBgn, vEnd, vDays)

            If (vBgn <> SharedCommonClass.CalFirstDate Or vEnd <> SharedCommonClass.CalFinishDate Or vDays <> SharedCommonClass.CalTotalDays) Then
                same = -1

                gtChk = True
                SharedCommonClass.CalType = 1
                ' Days are indexed 0 to vDays, so vDays + 1 is the column count. On -2 the stored
                ' dates keep their old values.
                If (vDays + 1 > SharedCommonClass.MaxDays) Then
                    same = -2
                    SharedCommonClass.MessageOut(My.Resources.MsgCalendarHandler_3_1 & SharedCommonClass.MaxDays & My.Resources.MsgCalendarHandler_3_2 & My.Resources.MsgCalendarHandler_3_3, MessageBoxButtons.OK, "Error", MessageBoxIcon.Exclamation)
                Else
                    SharedCommonClass.CalFirstDate = vBgn
                    SharedCommonClass.CalFinishDate = vEnd
                    SharedCommonClass.CalTotalDays = vDays
                    SharedCommonClass.CalTanaka = SharedCommonClass.CalFirstDate
                    SharedCommonClass.CalFirstWeekDay = Weekday(SharedCommonClass.CalFirstDate)
                    .Range(SharedCommonClass.RngNmPreSt).Value = SharedCommonClass.CalFirstDate
                    .Range(SharedCommonClass.RngNmPreEd).Value = SharedCommonClass.CalFinishDate
                End If

            Else
                same = 0
                ' This row holds one holiday mark per Gantt column, from WbsGntSt to WbsGntEd.
                RngCalendar = .Range(.Cells(SharedCommonClass.WbsRowSt - 4, SharedCommonClass.WbsGntSt), .Cells(SharedCommonClass.WbsRowSt - 4, SharedCommonClass.WbsGntEd))
                If RngCalendar.Count = 1 Then
                    ' A one-day project gives a single cell, whose value is no array.
                    vArray = Array.CreateInstance(GetType(Object), {1, 1}, {1, 1})
                    vArray(1, 1) = RngCalendar.Value
                Else
                    vArray = RngCalendar.Value
                End If
                ' A different element span from CalHolidayArray means the columns no longer match
                ' the stored calendar.
                If (UBound(vArray, 2) - LBound(vArray, 2) <> UBound(SharedCommonClass.CalHolidayArray) - LBound(SharedCommonClass.CalHolidayArray)) Then
                    same = -1
                    gtChk = True
                Else
                    same = 0
                    If (SharedCommonClass.WbsGntEd >= SharedCommonClass.WbsGntSt) Then
                        wk = .Cells(SharedCommonClass.WbsRowSt - 3, SharedCommonClass.WbsGntSt).Value
                        If (IsDBNull(wk) Or (wk Is Nothing)) Then
                            same = -1
                            gtChk = True
                        Else
                            ' Apostrophes are stripped so IsDate can parse the header. Adding the
                            ' first column's day value minus one gives that column's date: a
                            ' header parsing as March 1 with 5 below gives March 5, which must
                            ' equal vBgn.
                            vStr = Replace(Trim(wk), "'", "")
                            If (IsDate(vStr)) Then
                                wrk_Day = CDate(vStr)
                                wrkInt = CInt(.Cells(SharedCommonClass.WbsRowSt - 1, SharedCommonClass.WbsGntSt).Value) - 1
                                wrk_Day = DateAdd("d", wrkInt, wrk_Day)
                                If (wrk_Day <> vBgn) Then
                                    same = -1
                                    gtChk = True
                                End If
                            Else
                                same = -1
                                gtChk = True
                            End If
                        End If
                    Else
                        same = -1
                        gtChk = True
                    End If
                End If

                If (same = 0) Then
                    wrk_Max = -1
                    ' Non-blank text becomes 1, and blank or empty becomes Nothing, which CInt
                    ' reads as 0. Range arrays are 1-based and CalHolidayArray is 0-based, hence r
                    ' - 1. wrk_Max keeps the index of the first changed day.
                    For r = LBound(vArray, 2) To UBound(vArray, 2)
                        wk = vArray(1, r)
                        If (IsDBNull(wk) Or wk Is Nothing) Then
                            vArray(1, r) = Nothing
                        Else
                            vStr = Trim(wk)
                            If (vStr <> "") Then
                                vArray(1, r) = 1
                            Else
                                vArray(1, r) = Nothing
                            End If
                        End If
                        If (CInt(vArray(1, r)) <> SharedCommonClass.CalHolidayArray(r - 1)) Then
                            same = 1
                            If (wrk_Max = -1) Then
                                wrk_Max = r - 1
                            End If
                        End If
                        SharedCommonClass.CalHolidayArray(r - 1) = vArray(1, r)
                    Next

                    ' Writing back turns every non-blank mark into 1 and clears blank-looking
                    ' cells.
                    RngCalendar.Value = vArray
                    vArray = Nothing
                    Dim UpFlg As Boolean = False
                    ' D2 of EvmSheet2 is cleared when its date falls on or after the first changed
                    ' day. With wrk_Max 4 and a start on the 1st, a date on the 5th is cleared and
                    ' one on the 4th is kept.
                    If (wrk_Max >= 0) Then
                        same = 1
                        UpFlg = True
                        SharedCommonClass.UnProtectSheet(SharedCommonClass.EvmSheet2)
                        Dim EvmSht As NetOffice.ExcelApi.Worksheet = SharedCommonClass.MyBook.Sheets(SharedCommonClass.EvmSheet2)
                        With EvmSht

                            If IsDate(.Cells(2, 4).Value) Then
                                If SharedCommonClass.CalFirstDate.AddDays(wrk_Max) > CDate(.Cells(2, 4).Value) Then
                                Else
                                    .Cells(2, 4).ClearContents()
                                End If

                            End If

                        End With
                        EvmSht.Dispose()
                        SharedCommonClass.ProtectSheet(SharedCommonClass.EvmSheet2)
                    End If
                End If

            End If
        End With
        wbsSht.Dispose()

    End Sub

    Private Sub SetCalData()

        ' ReDim without Preserve drops the old flags; both arrays get CalTotalDays + 1 elements.
        ReDim SharedCommonClass.CalHolidayArray(SharedCommonClass.CalTotalDays)
        ReDim SharedCommonClass.CalDayNoArray(SharedCommonClass.CalTotalDays)

        Dim TrYear As Integer
        Dim TrMonth As Integer
        Dim CalTanaka As Date
        Dim calWork(0) As SharedCalendarDialogFunction.G_typAboutCalendar2
        Dim wkDayNo As Integer
        Dim RepDay As Integer
        Dim RepDayNo As Integer = 0
        Dim RepCount As Integer = 0
        Dim wrkInt As Integer

        SharedCommonClass.ReportWeek1 = 0
        Dim wbsSht As NetOffice.ExcelApi.Worksheet = SharedCommonClass.MyBook.Sheets(SharedCommonClass.WbsSheet)
        With wbsSht

            For TrTotal As Integer = 0 To SharedCommonClass.CalTotalDays
                CalTanaka = DateAdd("d", TrTotal, SharedCommonClass.CalFirstDate)
                wkDayNo = CalTanaka.Day
                SharedCommonClass.CalDayNoArray(TrTotal) = wkDayNo
                ' The month table is loaded on day 0 and whenever the day of the month returns to
                ' 1. Because it is indexed by day minus one, calWork must cover the whole month.
                If (TrTotal = 0) Or (SharedCommonClass.CalDayNoArray(TrTotal) = 1) Then
                    TrYear = CalTanaka.Year
                    TrMonth = CalTanaka.Month
                    SharedCalendarDialogFunction.GP_GetCalendarTable1(TrYear, TrMonth, calWork)
                End If
                ' Yields Weekday's 1 to 7 scale: a Saturday start (7) gives 8 Mod 7 = 1, Sunday,
                ' for index 1, and 0 stands for 7.
                wrkInt = (SharedCommonClass.CalFirstWeekDay + TrTotal) Mod 7
                If wrkInt = 0 Then
                    wrkInt = 7
                End If
                If (wrkInt = 1 Or wrkInt = 7) Then
                    SharedCommonClass.CalHolidayArray(TrTotal) = 1
                Else
                    SharedCommonClass.CalHolidayArray(TrTotal) = 0
                End If
                If (calWork(wkDayNo - 1).Syuku <> 0) Then
                    SharedCommonClass.CalHolidayArray(TrTotal) = 1
                End If

                RepDay = wrkInt
                ' ReportWeek1 becomes the first ReportDay that follows at least one working day.
                ' RepDayNo counts only earlier days, since it is incremented after this test.
                If (RepCount = 0 And RepDay = SharedCommonClass.ReportDay) Then
                    If (RepDayNo > 0) Then
                        RepCount = 1
                        SharedCommonClass.ReportWeek1 = TrTotal
                    End If
                End If

                If (SharedCommonClass.CalHolidayArray(TrTotal) = 0) Then
                    RepDayNo += 1
                End If
            Next

            ' With 21 days and ReportWeek1 3, 18 days remain: 2 weeks with remainder 4. One more
            ' week is added for the remainder and one for the leading days, so ReportWeeks is 4.
            wrkInt = SharedCommonClass.CalTotalDays + 1 - SharedCommonClass.ReportWeek1
            SharedCommonClass.ReportWeeks = wrkInt \ 7
            SharedCommonClass.ReportWeek2 = wrkInt Mod 7
            If (SharedCommonClass.ReportWeek2 > 0) Then
                SharedCommonClass.ReportWeeks += 1
            End If
            If (SharedCommonClass.ReportWeek1 > 0) Then
                SharedCommonClass.ReportWeeks += 1
            End If
            ' A zero remainder means the last period is a full week, stored as 7.
            If (SharedCommonClass.ReportWeek2 = 0) Then
                SharedCommonClass.ReportWeek2 = 7
            End If

        End With
        wbsSht.Dispose()

    End Sub

End Class
