Imports telriRex

Public Class PrintTests

    ''' <summary>
    ''' Two attendance rows for u001 on 2026-11-02 and 2026-11-03, with work hours 8 and 9.5. The
    ''' timecard and schedule tests both feed these through Class2.
    ''' </summary>
    Private Const KIMU As String = "[" &
        "{""id"":""1"",""user_id"":""u001"",""user_name"":""山田 太郎"",""s_date"":""2026-11-02"",""start_date"":""09:00"",""end_date"":""18:00"",""sagyou"":""8"",""kyukei"":""1"",""yotei_txt"":""A社 打合せ""}," &
        "{""id"":""2"",""user_id"":""u001"",""user_name"":""山田 太郎"",""s_date"":""2026-11-03"",""start_date"":""09:00"",""end_date"":""19:30"",""sagyou"":""9.5"",""kyukei"":""0.5"",""yotei_txt"":""設計書 作成""}]"

    <Fact>
    Public Sub Link_is_read_after_the_launchers_hand_over()
        ' Set_Link stores the link as the current domain's activation data, and
        ' GetQueryStringParameters reads it back. The link sets only typ, uid, yyyymm and svip, so
        ' the second and sixth positions are expected to stay Nothing.
        Launcher.Set_Link("http://localhost/telriRex.application?typ=2&uid=u001&yyyymm=2026-11&svip=127.0.0.1:18080")

        Assert.Equal(New String() {"2", Nothing, "u001", "2026-11", "127.0.0.1:18080", Nothing}, GetQueryStringParameters())

        ' "=" の無い組は読み飛ばす
        Launcher.Set_Link("http://localhost/telriRex.application?typ=1&uid&yyyymm=2026-11")
        ' svip was set by the previous link but is Nothing here, so each read uses only the link
        ' set last.
        Assert.Equal(New String() {"1", Nothing, Nothing, "2026-11", Nothing, Nothing}, GetQueryStringParameters())
    End Sub

    <Fact>
    Public Sub Truncate_cuts_decimal_places_exactly()
        ' Decimal input that already has exactly two places must come back unchanged. As a Double,
        ' 0.29 * 100 is 28.999999999999996, so truncating that product would give 0.28.
        Assert.Equal(0.29D, com_Truncate(0.29D, 2))
    End Sub

    <Fact>
    Public Sub Timecard_has_a_row_a_day_and_the_sums()
        ' Build sets the month and clears the lists before this runs. Get_JsonStr then appends
        ' both KIMU rows to DAT_JSON.
        Dim sh = Build("2026-11", Sub(path)
                                      Call New Class2().Get_JsonStr(KIMU)
                                      cls_excel.Build_Excel(path, Form.DAT_JSON)
                                  End Sub)

        Assert.Equal("タイムカード", sh.SheetName)
        Assert.Equal("2026-11 タイムカード", Text(sh, "A2"))
        Assert.Equal("u001", Text(sh, "B3"))
        ' Row 8 holds the second record, so records start at row 7, directly under the header row.
        Assert.Equal({"2026-11-03", "09:00", "19:30", "9.5", "0.5"}, {Text(sh, "A8"), Text(sh, "B8"), Text(sh, "C8"), Text(sh, "D8"), Text(sh, "E8")})
        ' The sum row follows the last record: two records in rows 7–8 put the sums in row 9 over
        ' D7:D8 and E7:E8. Text returns formulas as their text.
        Assert.Equal({"計", "SUM(D7:D8)", "SUM(E7:E8)"}, {Text(sh, "C9"), Text(sh, "D9"), Text(sh, "E9")})
    End Sub

    <Fact>
    Public Sub Timecard_of_an_empty_list_has_the_header_but_no_rows_or_sum()
        ' No Class2 call is made, so DAT_JSON stays empty after Build clears it.
        Dim sh = Build("2026-11", Sub(path) cls_excel.Build_Excel(path, Form.DAT_JSON))

        Assert.Equal("日付", Text(sh, "A6"))
        ' A result of 6 means no cell from row 7 down has a value, so an empty list gets no sum
        ' row.
        Assert.Equal(6, Last_Row(sh, 7))
    End Sub

    <Fact>
    Public Sub Schedule_list_has_the_worker_and_a_row_a_day()
        Dim sh = Build("2026-11", Sub(path)
                                      Call New Class2().Get_JsonYotei(KIMU)
                                      cls_excel.Build_Yotei(path, Form.DAT_JSON)
                                  End Sub)

        Assert.Equal("予定一覧", sh.SheetName)
        Assert.Equal("2026-11 予定一覧", Text(sh, "A2"))
        Assert.Equal({"作業者ID： u001", "作業者名： 山田 太郎"}, {Text(sh, "A3"), Text(sh, "A4")})
        Assert.Equal({"2026-11-02", "A社 打合せ"}, {Text(sh, "A7"), Text(sh, "B7")})
        ' Two records fill rows 7–8 and nothing follows, so this sheet has no sum row.
        Assert.Equal(8, Last_Row(sh, 7))
    End Sub

    <Fact>
    Public Sub Work_hour_totals_have_a_row_a_task_and_the_sum()
        Dim sh = Build("2026-11", Sub(path)
                                      Call New Class2().Get_JsonWorkTotal("[" &
                                          "{""id"":""1"",""pro_name"":""A社 システム"",""sagyou"":""12.5"",""user_id"":""u001"",""user_name"":""山田 太郎""}," &
                                          "{""id"":""2"",""pro_name"":""社内"",""sagyou"":""5"",""user_id"":""u001"",""user_name"":""山田 太郎""}]")
                                      cls_excel.Build_Worktotal(path, Form.DAT_JSON)
                                  End Sub)

        Assert.Equal("工数集計", sh.SheetName)
        ' The month comes from the same "2026-11" as the timecard, but this title writes it as
        ' 2026年11月.
        Assert.Equal("2026年11月 工数集計", Text(sh, "A2"))
        Assert.Equal("作業者名： 山田 太郎", Text(sh, "A4"))
        Assert.Equal({"A社 システム", "12.5", "社内", "5"}, {Text(sh, "A7"), Text(sh, "B7"), Text(sh, "A8"), Text(sh, "B8")})
        Assert.Equal({"計", "SUM(B7:B8)"}, {Text(sh, "A9"), Text(sh, "B9")})
    End Sub

    ''' <summary>
    ''' The three rows are out of date order on purpose: 11-03 comes first, then two rows for 11-02.
    ''' The task list keeps this order and the weekly report regroups it by day.
    ''' </summary>
    Private Const WORK As String = "[" &
        "{""id"":""3"",""user_id"":""u001"",""user_name"":""山田 太郎"",""s_date"":""2026-11-03"",""start_date"":""09:00"",""end_date"":""19:30"",""pro_name"":""A社 システム"",""main_name"":""設計"",""sagyou"":""9.5""}," &
        "{""id"":""1"",""user_id"":""u001"",""user_name"":""山田 太郎"",""s_date"":""2026-11-02"",""start_date"":""09:00"",""end_date"":""12:00"",""pro_name"":""A社 システム"",""main_name"":""打合せ"",""sagyou"":""3""}," &
        "{""id"":""2"",""user_id"":""u001"",""user_name"":""山田 太郎"",""s_date"":""2026-11-02"",""start_date"":""13:00"",""end_date"":""18:00"",""pro_name"":""社内"",""main_name"":""事務"",""sagyou"":""5""}]"

    <Fact>
    Public Sub Task_list_has_a_row_a_record_and_the_sum()
        Dim sh = Build("2026-11", Sub(path)
                                      Call New Class2().Get_JsonWork(WORK)
                                      cls_excel.Build_WorkList(path, Form.DAT_JSON)
                                  End Sub)

        Assert.Equal("作業一覧", sh.SheetName)
        Assert.Equal("2026年11月 作業一覧", Text(sh, "A2"))
        ' Row 7 holds the first input record (11-03), so the task list is not sorted by date.
        Assert.Equal({"2026-11-03", "09:00", "19:30", "A社 システム", "設計", "9.5"},
                     {Text(sh, "A7"), Text(sh, "B7"), Text(sh, "C7"), Text(sh, "D7"), Text(sh, "E7"), Text(sh, "F7")})
        ' Three records fill rows 7–9, so the sum lands in row 10.
        Assert.Equal({"計", "SUM(F7:F9)"}, {Text(sh, "E10"), Text(sh, "F10")})
    End Sub

    <Fact>
    Public Sub Weekly_report_groups_records_under_each_day_with_the_sum()
        Dim sh = Build("2026-11", Sub(path)
                                      ' The day list includes 2026-11-01, which has no work
                                      ' record.
                                      Call New Class2().Get_JsonWeek("{""day"":[""2026-11-01"",""2026-11-02"",""2026-11-03""],""data"":" & WORK & "}")
                                      cls_excel.Build_WeekRep(path, Form.DAT_JSON, Form.DAT_JSON_Day)
                                  End Sub)

        Assert.Equal("週報", sh.SheetName)
        Assert.Equal("2026-11-01 週報", Text(sh, "A2"))
        ' Records follow the day list, not the input order. 11-01 gets no row, 11-02's two records
        ' take rows 7–8 with the date only on the first, and 11-03 moves to row 9. A8 exists but
        ' is empty, so Text gives "" rather than Nothing.
        Assert.Equal({"2026-11-02", "打合せ", "", "事務", "2026-11-03", "設計"},
                     {Text(sh, "A7"), Text(sh, "E7"), Text(sh, "A8"), Text(sh, "E8"), Text(sh, "A9"), Text(sh, "E9")})
        Assert.Equal({"計", "SUM(F7:F9)"}, {Text(sh, "E10"), Text(sh, "F10")})
        ' Row 10 is the sum row, confirming that the empty day 11-01 added no row.
        Assert.Equal(10, Last_Row(sh, 7))
    End Sub

    <Fact>
    Public Sub Empty_schedule_sheet_holds_title_labels_and_header_only()
        ' Build_Test is given no list, so the sheet is built from the month alone.
        Dim sh = Build("2026-11", Sub(path) cls_excel.Build_Test(path))

        Assert.Equal("2026年11月 予定一覧", Text(sh, "A2"))
        ' The labels keep their colon and trailing space with nothing after them.
        Assert.Equal({"作業者ID： ", "作業者名： "}, {Text(sh, "A3"), Text(sh, "A4")})
        Assert.Equal({"日付", "予定", "備考"}, {Text(sh, "A6"), Text(sh, "B6"), Text(sh, "C6")})
        Assert.Equal(6, Last_Row(sh, 7))
    End Sub

End Class
